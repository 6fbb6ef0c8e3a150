/*
 * Generic bases that tie Revit connection parts to their connection and to the factory that owns
 * the data. An element reaches the connection data and the Revit data through its connection's
 * Factory, so both resolve through the same factory. A connection supplies the solids that family
 * generation consumes.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using REX.Common.Steel.Connections;
using REX.Common.Geometry;

namespace REX.Common.Revit.Steel.Connections
{
    public abstract class REXRvtConnectionElement<T_Data, T_RevitData, T_Connection, T_Extension>
    {

        /// <summary>
        /// The owning connection. The Data, revitData and Connection properties all dereference it,
        /// so it must be non-null.
        /// </summary>
        protected REXRvtSteelConnection<T_Data, T_RevitData, T_Connection, T_Extension> _Connection;

        public T_Data Data
        {
            get
            {
                return _Connection.Factory.ThisData;
            }
        }
        public T_RevitData revitData
        {
            get
            {
                return _Connection.Factory.RevitData;
            }
        }

        public T_Connection Connection
        {
            get
            {
                // The cast goes through object because a generic parameter cannot be cast
                // directly. It throws InvalidCastException if the stored connection is not a
                // T_Connection.
                return (T_Connection)(object)_Connection;
            }
        }

        public abstract REXSolid GetSolid();

        public REXRvtConnectionElement(REXRvtSteelConnection<T_Data, T_RevitData, T_Connection, T_Extension> conn)
        {
            _Connection = conn;
        }

        /// <summary>
        /// The factory's SetMaterial calls this twice: with false it expects the material name, and
        /// with true the name of the instance parameter to set. The empty default makes SetMaterial
        /// find no material and do nothing.
        /// </summary>
        public virtual string GetMaterial(bool param)
        { 
            return "";
        }
    }

    public abstract class REXRvtSteelConnection<T_Data, T_RevitData, T_Connection, T_Extension> : REXSerializableObject
    {
        /// <summary>
        /// The data, Revit data and element access all read through this field.
        /// </summary>
        public REXConnectionBaseFactory_RVT<T_Data, T_RevitData, T_Connection, T_Extension> Factory;

        public T_Data Data
        {
            get 
            {
                return Factory.ThisData;
            }
        }

        public T_RevitData RevitData
        {
            get
            {
                return Factory.RevitData;
            }
        }

        public REXRvtSteelConnection(REXConnectionBaseFactory_RVT<T_Data, T_RevitData, T_Connection, T_Extension> fact)
        {
            Factory = fact;
        }

        /// <summary>
        /// The empty default means CreateConnection generates a family from no solids.
        /// </summary>
        public virtual List<REXSolid> GetSolidList()
        {
            return new List<REXSolid>();
        }
    }
}
