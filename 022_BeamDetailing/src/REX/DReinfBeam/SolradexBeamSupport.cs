/*
 * Converts support connection flags to drawn support kinds and back, element by element; a null
 * array gives an empty one. The two directions are not exact inverses: Neither and Free both
 * become NULL, which maps back to Free, and a flag value with several bits set keeps only its
 * highest-priority kind.
 */
namespace REX.DReinfBeam
{
    /// <summary>
    /// Converts between the support connection flags kept in the geometry data and the support
    /// kinds shown on the detailing-host geometry page.
    /// </summary>
    public static class SolradexBeamSupport
    {
        public static eBeamSupport[] GetSupportTypeFromConnectionType(TypeSupportConnect[] connections)
        {
            // A null input gives an empty array, not null.
            if (connections == null)
                return new eBeamSupport[0];
            eBeamSupport[] result = new eBeamSupport[connections.Length];
            for (int i = 0; i < connections.Length; i++)
                result[i] = GetSupportType(connections[i]);
            return result;
        }

        public static TypeSupportConnect[] GetConnectionTypeFromSupportType(eBeamSupport[] supports)
        {
            if (supports == null)
                return new TypeSupportConnect[0];
            TypeSupportConnect[] result = new TypeSupportConnect[supports.Length];
            for (int i = 0; i < supports.Length; i++)
                result[i] = GetConnectionType(supports[i]);
            return result;
        }

        private static eBeamSupport GetSupportType(TypeSupportConnect connection)
        {
            // Tests run from CENTER_JOINT down, so the first set bit wins: a value of 6
            // (DOWN_JOINT and DOWN_INCLUDE) yields ConnectedBoth.
            if ((connection & TypeSupportConnect.CENTER_JOINT) != 0)
                return eBeamSupport.Beam;
            if ((connection & TypeSupportConnect.DOWN_INCLUDE) != 0)
                return eBeamSupport.ConnectedBoth;
            if ((connection & TypeSupportConnect.DOWN_JOINT) != 0)
                return eBeamSupport.Connected;
            if ((connection & TypeSupportConnect.DOWN_SEPERATE) != 0)
                return eBeamSupport.NotConnected;
            // NULL, and any value with none of the four bits set, becomes Free.
            return eBeamSupport.Free;
        }

        private static TypeSupportConnect GetConnectionType(eBeamSupport support)
        {
            switch (support)
            {
                case eBeamSupport.Beam: return TypeSupportConnect.CENTER_JOINT;
                case eBeamSupport.ConnectedBoth: return TypeSupportConnect.DOWN_INCLUDE;
                case eBeamSupport.Connected: return TypeSupportConnect.DOWN_JOINT;
                case eBeamSupport.NotConnected: return TypeSupportConnect.DOWN_SEPERATE;
                // Neither, Free and any unlisted kind become NULL.
                default: return TypeSupportConnect.NULL;
            }
        }
    }
}
