/*
 * Binds the stiffened-connection contract to the generic Revit connection element base by fixing
 * its data, connection-data and extension types. The constructor only passes the connection on.
 */
using Autodesk.Revit.DB;

namespace ComponentModels
{
    internal abstract class RevitSteelConnectionElement : REX.Common.Revit.Steel.Connections.REXRvtConnectionElement<REX.DSteelConnB2CEP.Data, BoltLibrarySync.RevitConnectionData, ConnectionContracts.StiffenedConnection, ExtensionAccessor.SteelConnectionExtension> 
    {

        public RevitSteelConnectionElement(ConnectionContracts.StiffenedConnection conn) :
            base(conn)
        {

        }
    }
}
