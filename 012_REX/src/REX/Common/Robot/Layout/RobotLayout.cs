/*
 * A dialog's screen position is written to or read from the Robot structure's extension
 * parameters, under one fixed schema key with LocationX and LocationY as real values. If the
 * schema does not exist on a read, Location is left unchanged.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.REX.Common;
using RobotOM;

namespace REX.Common.Robot.Layout
{
    /// <summary>
    /// Layout-related methods.
    /// </summary>
    public class RobotLayout
    {
        /// <summary>
        /// DialogLocation: write / read dialog window locatation
        /// </summary>
        /// <param name="RobotApp">robot application</param>
        /// <param name="Location">dialog location</param>
        /// <param name="Save">true for save </param>
        public static void DialogLocation(RobotApplication RobotApp, ref System.Drawing.Point Location, bool Save)
        {
            //Get parameters of extension location stored with Robot structure
            RobotParamServer s = RobotApp.Project.Structure.ExtParams;
            RobotParamSchema schema = null;
            string guid = "www.autodesk.com/robot/params/location-rasspropdialog";
            // On save, a missing schema is created with its two parameters. On read, there is
            // nothing stored, so the method returns.
            if (!s.Schemas.Exist(guid))
                if (Save)
                {
                    schema = s.Schemas.Create(guid);
                    RobotParamDef p;
                    p = new RobotParamDefClass();
                    p.ValueType = IRobotParamValueType.I_PVT_REAL;
                    p.Name = "LocationX";
                    // Parameters are defined in order, and SetParam and GetParam address them by
                    // index 0 and 1.
                    schema.Def.AddParam(p);
                    p = new RobotParamDefClass();
                    p.ValueType = IRobotParamValueType.I_PVT_REAL;
                    p.Name = "LocationY";
                    schema.Def.AddParam(p);
                }
                else
                    return; //nothing to read
            //set pointer
            if (schema == null)
                schema = s.Schemas.Create(guid);

            if (Save)
            {
                //save
                schema.SetParam(0, "LocationX", Location.X.ToString());
                schema.SetParam(1, "LocationY", Location.Y.ToString());
            }
            else
            {
                //read
                string x;
                schema.GetParam(0, "LocationX", out x);
                string y;
                schema.GetParam(1, "LocationY", out y);
                // Values are written with ToString and parsed back, so X = 120 is stored as "120"
                // and read back as 120.
                Location.X = Int32.Parse(x);
                Location.Y = Int32.Parse(y);
            }
        }
    }
}
