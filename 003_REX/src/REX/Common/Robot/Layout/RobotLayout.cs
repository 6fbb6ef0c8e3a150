/*
 * Stores and restores a point, such as a dialog position, as two integer parameters in a named
 * schema of the project structure's extended parameters. The one static method either writes both
 * coordinates or reads them back into the ref argument, depending on its flag. It creates the
 * schema with its two integer definitions the first time a save needs it.
 */
using RobotOM;
using System;
using System.Drawing;

namespace REX.Common.Robot.Layout
{
    
    // Robot layout management
	
	public class RobotLayout
	{
	
	    #region	Location management

	    private const string paramLocation = "www.autodesk.com/robot/params/location-rasspropdialog";
	    private const string paramLocationValX = "LocationX";
	    private const string paramLocationValY = "LocationY";
	    
	    public static void DialogLocation(RobotApplication RobotApp, ref Point Location, bool Save)
	    {
	        IRobotParamServer ParamServer = RobotApp.Project.Structure.ExtParams;
	        RobotParamSchema Schema = null;

	        if (!ParamServer.Schemas.Exist(paramLocation))
	        {
	            // With no schema yet, a load has nothing to read, so it returns and leaves
	            // Location as passed in.
	            if (!Save)
	                return;

	            Schema = ParamServer.Schemas.Create(paramLocation);
	            RobotParamDef ParamDefX = new RobotParamDefClass();
                ParamDefX.ValueType = IRobotParamValueType.I_PV_INT;
                ParamDefX.Name = paramLocationValX;
                Schema.Def.AddParam(ParamDefX);
                RobotParamDef ParamDefY = new RobotParamDefClass();
                ParamDefY.ValueType = IRobotParamValueType.I_PV_INT;
                ParamDefY.Name = paramLocationValY;
	            Schema.Def.AddParam(ParamDefY);
	        }

	        if (Schema == null)
	            Schema = ParamServer.Schemas.Create(paramLocation);

	        if (Save)
	        {
	            //save
                Schema.SetParam(0, paramLocationValX, Location.X.ToString());
                Schema.SetParam(1, paramLocationValY, Location.Y.ToString());
                return;
	        }

	        //load
	        string X;
	        Schema.GetParam(0, paramLocationValX, out X);
	        string Y;
	        Schema.GetParam(1, paramLocationValY, out Y);
	        // int.Parse throws if a stored value is not an integer string, so a load relies on
	        // both entries having been written by an earlier save.
	        Location.X = int.Parse(X);
	        Location.Y = int.Parse(Y);
	    }

	    #endregion Location management
	}
}
