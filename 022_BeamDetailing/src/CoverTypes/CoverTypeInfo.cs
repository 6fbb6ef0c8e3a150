namespace CoverTypes
{
    /// <summary>
    /// A concrete cover type: its name (also its key and type name) and its cover distance.
    /// </summary>
    internal class CoverTypeInfo
    {
        private string name;

        public double Value;

        /// <summary>
        /// An empty cover type (no name, zero distance), as the design results return for an index
        /// that holds none.
        /// </summary>
        public CoverTypeInfo()
            : this("", 0.0)
        {
        }

        public CoverTypeInfo(string name, double value)
        {
            this.name = name ?? "";
            Value = value;
        }

        public double Cover
        {
            get { return Value; }
        }

        public double Distance
        {
            get { return Value; }
        }

        public double Thickness
        {
            get { return Value; }
        }

        public string GetName()
        {
            return name;
        }

        public void SetName(string value)
        {
            name = value ?? "";
        }

        public string GetTypeName()
        {
            return name;
        }

        public string GetKey()
        {
            return name;
        }
    }
}
