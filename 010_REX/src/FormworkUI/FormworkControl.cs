using REX.Common;

namespace FormworkUI
{
    /// <summary>
    /// Page L1 in the detailing host: the geometry of the column whose formwork is drawn there.
    /// Unlike the BIM host's page, the section and the column height are entered here, because
    /// the drawing gives no model element to read them from.
    /// </summary>
    internal class FormworkControl : ColumnSectionGeometry.SectionGeometryControl
    {
        public FormworkControl(REXExtension Ext)
            : base(Ext)
        {
            Name = "FormworkControl";
        }

        protected override bool SectionEditable
        {
            get { return true; }
        }
    }
}
