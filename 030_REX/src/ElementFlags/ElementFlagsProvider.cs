namespace ElementFlags
{
    /// <summary>
    /// The fixed type and property values the formwork module writes into the elements it creates:
    /// the slab type of a slab or a foundation, the layer type of a wall and the property bits of a
    /// member. Elements made by synchronization carry no special properties and one layer.
    /// </summary>
    internal static class ElementFlagsProvider
    {
        /// <summary>
        /// Slab type of a plain floor slab.
        /// </summary>
        private const int SlabType = 0;

        /// <summary>
        /// Slab type of a foundation slab.
        /// </summary>
        private const int FoundationType = 1;

        /// <summary>
        /// Layer type of a wall: a single (structural) layer.
        /// </summary>
        private const int SingleLayer = 0;

        /// <summary>
        /// Property bits of a member: none set.
        /// </summary>
        private const int NoProperties = 0;

        public static int GetSlabType()
        {
            return SlabType;
        }

        public static int GetFoundationType()
        {
            return FoundationType;
        }

        public static int GetLayerFlags()
        {
            return SingleLayer;
        }

        public static int GetFlags()
        {
            return NoProperties;
        }
    }
}
