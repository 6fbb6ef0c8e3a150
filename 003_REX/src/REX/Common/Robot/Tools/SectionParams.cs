using REX.Common.Geometry;

namespace REX.Common.Robot.Tools
{
	// Section parameters

	public class SectionParams
	{
	    /// <summary>
	    /// Dimens is created here so the readers can assign its fields without a null check.
	    /// </summary>
	    public SectionParams()
        {
            Dimens = new REXSectionDimens();
	    }
	    
	    public void Copy(SectionParams par)
	    {
	        type = par.type;
	        shapeType = par.shapeType;
	        name = par.name;
	        materialName = par.materialName;
	        familyName = par.familyName;
	        // The dimensions are copied into an object of this section's own, so later edits to
	        // one section's dimensions leave the other's as they are.
	        Dimens = new REXSectionDimens();
	        foreach (System.Reflection.FieldInfo field in typeof(REXSectionDimens).GetFields())
	            field.SetValue(Dimens, field.GetValue(par.Dimens));
	    }
	    
		public int type;
		public int shapeType;
		public string name = "";
		public string materialName = "";
		public string familyName = "";
		
		public REXSectionDimens Dimens;
	}
}
