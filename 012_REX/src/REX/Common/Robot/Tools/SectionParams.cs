namespace REX.Common.Robot.Tools
{
    using REX.Common.Geometry;

    /// <summary>
    /// Plain holder for a section's identity, material and dimensions in REX base units.
    /// </summary>
    public class SectionParams
    {
        public int type;
        public int shapeType;
        public REXSectionDimens Dimens;
        public string name = "";
        public string materialName = "";
        public string familyName = "";

        public SectionParams()
        {
            this.Dimens = new REXSectionDimens();
        }

        public void Copy(SectionParams par)
        {
            this.type = par.type;
            this.shapeType = par.shapeType;
            this.name = par.name;
            this.materialName = par.materialName;
            this.familyName = par.familyName;
            // The dimensions are copied into an object of this section's own, so a later change to
            // one section's dimensions leaves the other's as they are.
            this.Dimens = new REXSectionDimens();
            foreach (System.Reflection.FieldInfo field in typeof(REXSectionDimens).GetFields())
                field.SetValue(this.Dimens, field.GetValue(par.Dimens));
        }
    }
}
