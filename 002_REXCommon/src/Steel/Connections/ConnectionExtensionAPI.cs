/*
 * Exposes a connection extension through the ISteelConnection interface alone. Each member
 * forwards unchanged to the extension, which in turn passes most calls to the factory for its
 * current context.
 */
using REX.Common.Steel.Connections;
using REX.API.Steel;

namespace REX.Common.Steel.Connections
{
    public class ConnectionExtensionAPI<T_Data, T_Extension> : ISteelConnection
    {
        /// <summary>
        /// The wrapped extension; every member dereferences it, so it must not be null.
        /// </summary>
        private ConnectionExtension<T_Data, T_Extension> Ext;

        public ConnectionExtensionAPI(ConnectionExtension<T_Data, T_Extension> ext)
        {
            Ext = ext;
        }

        public bool CreateConnectionOnSelection()
        {
            return Ext.CreateConnectionOnSelection();
        }

        public object Execute()
        {
            return Ext.Execute();
        }

        public object GetConnectionData()
        {
            return Ext.GetConnectionData();
        }

        public object[] GetConnectionElements()
        {
            return Ext.GetConnectionElements();
        }

        public bool ReadConnectionFromSelection()
        {
            return Ext.ReadConnectionFromSelection();
        }

        public void SetApplication(object app)
        {
            Ext.SetApplication(app);
        }

        /// <summary>
        /// The extension returns nothing here, so callers get no success flag from the factory.
        /// </summary>
        public void SetConnectionData(object data)
        {
            Ext.SetConnectionData(data);
        }

        /// <summary>
        /// Also recreates the extension's data with defaults and reloads databases, as the
        /// extension's SetContext does.
        /// </summary>
        public void SetContext(ESteelConnectionContext context)
        {
            Ext.SetContext(context);
        }

        public void SetSelection(object[] selection, bool elements)
        {
            Ext.SetSelection(selection, elements);
        }

        /// <summary>
        /// Resets the factory's connection and replaces the extension's data with defaults.
        /// </summary>
        public void Reset()
        {
            Ext.Reset();
        }

        public void RemoveConnection()
        {
            Ext.RemoveConnection();
        }

        public void SetContentConverter(REX.API.Steel.IContentConverter converter)
        {
            Ext.SetContentConverter(converter);
        }

        public void LoadDB(EContentType type, string dbName)
        {
            Ext.LoadDB(type, dbName);
        }
        public void ClearDB(EContentType type)
        {
            Ext.ClearDB(type);
        }
    }
}
