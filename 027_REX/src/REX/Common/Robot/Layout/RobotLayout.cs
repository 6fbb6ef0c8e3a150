using System;
using RobotOM;

namespace REX.Common.Robot.Layout
{
    /// <summary>
    /// Contains the methods related to a Robot application user interface (UI).
    /// </summary>
    public class RobotLayout
    {

        /// <summary>
        /// Sets or gets the parameters regarding the dialog location from Results Pane.
        /// </summary>
        /// <param name="RobotApp">IRobotApplication</param>
        /// <param name="Location">System.Drawing.Point</param>
        /// <param name="Save">bool</param>
        public static void DialogLocation(RobotApplication RobotApp, ref System.Drawing.Point Location, bool Save)
        {
            // The dialog position is stored with the project structure itself, so it travels with
            // the saved model rather than with the user's settings.
            IRobotParamServer ExtParams = RobotApp.Project.Structure.ExtParams;
            RobotParamSchema Schema = null;
            string SchemaName = "www.autodesk.com/robot/params/location-rasspropdialog";

            //Creating the schema.
            if (!ExtParams.Schemas.Exist(SchemaName))
            {
                // On a read with no stored schema there is nothing to restore, so Location is left
                // exactly as the caller passed it.
                if (Save)
                {
                    Schema = ExtParams.Schemas.Create(SchemaName);
                    //adding parameters
                    RobotParamDef intParam = new RobotParamDef();
                    intParam.ValueType = IRobotParamValueType.I_PVT_INT;
                    intParam.Name = "LocationX";
                    Schema.Def.AddParam(intParam); // add the param
                    RobotParamDef strParam = new RobotParamDef();
                    strParam.ValueType = IRobotParamValueType.I_PVT_INT;
                    strParam.Name = "LocationY";
                    Schema.Def.AddParam(strParam); // add the param
                }
                else
                    //Dialog location nu are salvat nimic, deci nu exista parametrii, deci se poate termina procesul.
                    return;
            }

            // Reached when the schema already exists: Create with an existing name is relied on to
            // hand back that schema so its stored values can be read or overwritten.
            if (Schema == null)
                Schema = ExtParams.Schemas.Create(SchemaName);

            if (Save)
            {
                // Values are stored as text under fixed indices 0 and 1; reading uses the same
                // indices and names, so both sides must change together.
                Schema.SetParam(0, "LocationX", Location.X.ToString());
                Schema.SetParam(1, "LocationY", Location.Y.ToString());
            }
            else
            {
                string xLocationText;
                Schema.GetParam(0, "LocationX", out xLocationText);
                string yLocationText;
                Schema.GetParam(1, "LocationY", out yLocationText);

                // int.Parse throws if a stored value is missing or not an integer, so a damaged
                // entry surfaces as an exception to the caller.
                Location.X = int.Parse(xLocationText);
                Location.Y = int.Parse(yLocationText);
            }
        }

    }
}
