using Autodesk.Revit.DB;
using REX.Geometry;

namespace ComponentModels
{
    /// <summary>
    /// Binds the end-plate connection data and extension types to the model's connection element.
    /// </summary>
    internal abstract class RevitSteelConnectionElement : REX.Common.Revit.Steel.Connections.REXRvtConnectionElement<REX.DSteelConnB2CEP.Data, RevitConnectionData, ConnectionContracts.StiffenedConnection, ExtensionInterfaces.SteelConnectionExtension> 
    {

        public RevitSteelConnectionElement(ConnectionContracts.StiffenedConnection conn) :
            base(conn)
        {

        }
    }
}
