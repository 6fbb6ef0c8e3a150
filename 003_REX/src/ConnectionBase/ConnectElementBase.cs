/*
 * Shared base for connection parts: it holds the owning column connection and a material label,
 * and by default GetMaterial returns an empty string.
 */
using SteelConnections;


namespace ConnectionBase
{
    abstract class ConnectElementBase
    {
        protected string materialName;
        public SteelColumnConnection connection;

        public ConnectElementBase( SteelColumnConnection conn )
        {
            connection = conn;
        }

        public virtual string GetMaterial( bool aIsRevit )
        {
            return "";
        }
    }
}
