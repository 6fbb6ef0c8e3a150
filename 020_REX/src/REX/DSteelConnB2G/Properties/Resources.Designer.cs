namespace REX.DSteelConnB2G.Properties
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources()
        {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    global::System.Resources.ResourceManager temp1 = new global::System.Resources.ResourceManager("REX.DSteelConnB2G.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp1;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }
        
        internal static System.Drawing.Bitmap AngleBeamLeftBolts()
        {
            object obj = ResourceManager.GetObject("Angle_beam_left_Bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap AngleBeamLeftWelds()
        {
            object obj = ResourceManager.GetObject("Angle_beam_left_Welds", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap AngleBeamRightBolts()
        {
            object obj = ResourceManager.GetObject("Angle_beam_right_Bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap AngleBeamRightWelds()
        {
            object obj = ResourceManager.GetObject("Angle_beam_right_Welds", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap AngleGirderBolts()
        {
            object obj = ResourceManager.GetObject("Angle_girder_Bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap AngleGirderWelds()
        {
            object obj = ResourceManager.GetObject("Angle_girder_Welds", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap BoltsMainSeatL()
        {
            object obj = ResourceManager.GetObject("Bolts_Main_SeatL", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap BoltsSeatBeamLeft()
        {
            object obj = ResourceManager.GetObject("Bolts_Seat_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap BoltsSeatBeamRight()
        {
            object obj = ResourceManager.GetObject("Bolts_Seat_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboAngleLong()
        {
            object obj = ResourceManager.GetObject("Combo_Angle_Long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboAnglePosLongArmBeamLeft()
        {
            object obj = ResourceManager.GetObject("combo_angle_pos_long_arm_beam_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboAnglePosLongArmBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_angle_pos_long_arm_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboAnglePosShortArmBeamLeft()
        {
            object obj = ResourceManager.GetObject("combo_angle_pos_short_arm_beam_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboAnglePosShortArmBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_angle_pos_short_arm_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboAngleShort()
        {
            object obj = ResourceManager.GetObject("Combo_Angle_Short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboBoltsTableBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_bolts_table_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeAngleGirderBolts()
        {
            object obj = ResourceManager.GetObject("combo_flange_angle_girder_bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeAngleGirderWelds()
        {
            object obj = ResourceManager.GetObject("combo_flange_angle_girder_welds", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeAnglePosLongArmBeam()
        {
            object obj = ResourceManager.GetObject("combo_flange_angle_pos_long_arm_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeAnglePosShortArmBeam()
        {
            object obj = ResourceManager.GetObject("combo_flange_angle_pos_short_arm_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeGirderAngleBoltsBeam()
        {
            object obj = ResourceManager.GetObject("combo_flange_girder_angle_bolts_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeGirderAngleWeldsBeam()
        {
            object obj = ResourceManager.GetObject("combo_flange_girder_angle_welds_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeGirderPlateBoltsBeam()
        {
            object obj = ResourceManager.GetObject("combo_flange_girder_plate_bolts_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboFlangeGirderPlateWeldsBeam()
        {
            object obj = ResourceManager.GetObject("combo_flange_girder_plate_welds_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboGirderWebBoltsTableUp()
        {
            object obj = ResourceManager.GetObject("combo_girder_web_bolts_table_up", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboGirderWebTableUpPosLongBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_girder_web_table_up_pos_long_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboGirderWebTableUpPosShortBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_girder_web_table_up_pos_short_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboGirderWebWeldsTableUp()
        {
            object obj = ResourceManager.GetObject("combo_girder_web_welds_table_up", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboStiffLongBolts()
        {
            object obj = ResourceManager.GetObject("combo_stiff_long_bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboStiffLongWeld()
        {
            object obj = ResourceManager.GetObject("combo_stiff_long_weld", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboStiffShortBolts()
        {
            object obj = ResourceManager.GetObject("combo_stiff_short_bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboStiffShortWeld()
        {
            object obj = ResourceManager.GetObject("combo_stiff_short_weld", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboWebGirderPlateBoltsBeamLeft()
        {
            object obj = ResourceManager.GetObject("combo_web_girder_plate_bolts_beam_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboWebGirderPlateBoltsBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_web_girder_plate_bolts_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboWebGirderPlateWeldsBeamLeft()
        {
            object obj = ResourceManager.GetObject("combo_web_girder_plate_welds_beam_left", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboWebGirderPlateWeldsBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_web_girder_plate_welds_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ComboWeldsTableBeamRight()
        {
            object obj = ResourceManager.GetObject("combo_welds_table_beam_right", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpFlangeToAngles()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_Flange_to_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpFlangeToPlates()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_Flange_to_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToAngles()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLAnglesRAngles()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_angles_R_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLPlatesRPlates()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_plates_R_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsAnglesRSeats()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_angles_R_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsAnglesRSeatsAngles()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_angles_R_seats_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsPlatesRSeats()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_plates_R_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsPlatesRSeatsPlates()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_plates_R_seats_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsRSeats()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_R_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsRSeatsAngles()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_R_seats_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLSeatsRSeatsPlates()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_seats_R_seats_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLStiffLongRStiffLong()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_stiff_long_R_stiff_long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLStiffLongRStiffShort()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_stiff_long_R_stiff_short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLStiffShortRStiffLong()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_stiff_short_R_stiff_long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToLStiffShortRStiffShort()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_L_stiff_short_R_stiff_short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToPlates()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToSeats()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToSeatsAngles()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_seats_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToSeatsPlates()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_seats_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToStiffLong()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_stiff_long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomBmpToStiffShort()
        {
            object obj = ResourceManager.GetObject("Geom_BMP_to_stiff_short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToAngles()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLAnglesRAngles()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_angles_R_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLPlatesRPlates()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_plates_R_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsAnglesRSeats()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_angles_R_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsAnglesRSeatsAngles()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_angles_R_seats_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsPlatesRSeats()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_plates_R_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsPlatesRSeatsPlates()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_plates_R_seats_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsRSeats()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_R_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsRSeatsAngles()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_R_seats_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLSeatsRSeatsPlates()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_seats_R_seats_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLStiffLongRStiffLong()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_stiff_long_R_stiff_long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLStiffLongRStiffShort()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_stiff_long_R_stiff_short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLStiffShortRStiffLong()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_stiff_short_R_stiff_long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToLStiffShortRStiffShort()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_L_stiff_short_R_stiff_short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToPlates()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToSeats()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToSeatsAngles()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_seats_angles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToSeatsPlates()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_seats_plates", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToStiffLong()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_stiff_long", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GeomComboToStiffShort()
        {
            object obj = ResourceManager.GetObject("Geom_Combo_to_stiff_short", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBeamRightCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_BeamRight_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBoltsAngleBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Bolts_Angle_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBoltsAngleLongBeamCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Bolts_Angle_Long_Beam_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBoltsAngleShortBeamCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Bolts_Angle_Short_Beam_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBoltsMainAngle()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Bolts_Main_Angle", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBoltsMainAngleLongCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Bolts_Main_Angle_Long_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeBoltsMainAngleShortCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Bolts_Main_Angle_Short_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesLongBeamBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_LongBeam_Bolted_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesLongBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_LongBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesLongBeamWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_LongBeam_Welded_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesLongBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_LongBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesShortBeamBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_ShortBeam_Bolted_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesShortBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_ShortBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderBoltedAnglesShortBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Bolted_Angles_ShortBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderWeldedAnglesLongBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Welded_Angles_LongBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderWeldedAnglesLongBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Welded_Angles_LongBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderWeldedAnglesShortBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Welded_Angles_ShortBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangeGirderWeldedAnglesShortBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Girder_Welded_Angles_ShortBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlateBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plate_BoltedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlateBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plate_BoltedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlateWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plate_WeldedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlateWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plate_WeldedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlatesBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plates_BoltedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlatesBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plates_BoltedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderFlangePlatesWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Flange_Plates_WeldedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsAngleBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Angle_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsAngleBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Angle_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsAngleLongBeamCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Angle_Long_Beam_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsAngleShortBeamCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Angle_Short_Beam_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsMainAngle()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Main_Angle", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsMainAngleLongCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Main_Angle_Long_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsMainAngleShortCm66()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Main_Angle_Short_CM66", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsPlateBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Plate_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsPlateBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_Plate_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsStiffLongBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_StiffLong_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsStiffLongBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_StiffLong_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsStiffShortBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_StiffShort_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebBoltsStiffShortBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Bolts_StiffShort_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesLongBeamBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_LongBeam_Bolted_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesLongBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_LongBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesLongBeamWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_LongBeam_Welded_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesLongBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_LongBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesShortBeamBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_ShortBeam_Bolted_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesShortBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_ShortBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesShortBeamWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_ShortBeam_Welded_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderBoltedAnglesShortBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Bolted_Angles_ShortBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesLongBeamBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_LongBeam_Bolted_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesLongBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_LongBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesLongBeamWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_LongBeam_Welded_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesLongBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_LongBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesShortBeamBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_ShortBeam_Bolted_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesShortBeamBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_ShortBeam_Bolted_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesShortBeamWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_ShortBeam_Welded_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebGirderWeldedAnglesShortBeamWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Girder_Welded_Angles_ShortBeam_Welded_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlateBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plate_BoltedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlateBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plate_BoltedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlateWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plate_WeldedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlateWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plate_WeldedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlatesBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plates_BoltedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlatesBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plates_BoltedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlatesWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plates_WeldedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebPlatesWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Plates_WeldedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebProfilesBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Profiles_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebProfilesBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Profiles_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsAngleBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Angle_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsAngleBeamLeftBolted()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Angle_BeamLeft_Bolted", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsAngleBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Angle_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsAngleBeamRightBolted()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Angle_BeamRight_Bolted", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsBoltedAngleBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Bolted_Angle_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsBoltedAngleBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Bolted_Angle_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsButtPlateBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Butt_Plate_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsButtPlateBeamLeftBolted()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Butt_Plate_BeamLeft_Bolted", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsButtPlateBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Butt_Plate_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsButtPlateBeamRightBolted()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Butt_Plate_BeamRight_Bolted", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsFilletPlateBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Fillet_Plate_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsFilletPlateBeamLeftBolted()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Fillet_Plate_BeamLeft_Bolted", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsFilletPlateBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Fillet_Plate_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsFilletPlateBeamRightBolted()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Fillet_Plate_BeamRight_Bolted", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsSeatsBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Seats_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsSeatsBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_Seats_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsStiffLongBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_StiffLong_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsStiffLongBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_StiffLong_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsStiffShortBeamLeft()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_StiffShort_BeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebWeldsStiffShortBeamRight()
        {
            object obj = ResourceManager.GetObject("Girder_Web_Welds_StiffShort_BeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffLongBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffLong_BoltedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffLongBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffLong_BoltedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffLongWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffLong_WeldedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffLongWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffLong_WeldedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffShortBoltedBeamLeft()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffShort_BoltedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffShortBoltedBeamRight()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffShort_BoltedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffShortWeldedBeamLeft()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffShort_WeldedBeamLeft", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap GirderWebStiffShortWeldedBeamRight()
        {
            object obj = ResourceManager.GetObject("GirderWeb_StiffShort_WeldedBeamRight", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListAngle()
        {
            object obj = ResourceManager.GetObject("List_Angle", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListBolts()
        {
            object obj = ResourceManager.GetObject("List_Bolts", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListBoltsAngle()
        {
            object obj = ResourceManager.GetObject("List_BoltsAngle", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListBoltsAngle1()
        {
            object obj = ResourceManager.GetObject("List_BoltsAngle1", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListBoltsPlate()
        {
            object obj = ResourceManager.GetObject("List_BoltsPlate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListBoltsSeats()
        {
            object obj = ResourceManager.GetObject("List_BoltsSeats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListBoltsStiff()
        {
            object obj = ResourceManager.GetObject("List_BoltsStiff", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangeAngle()
        {
            object obj = ResourceManager.GetObject("List_FlangeAngle", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangeBoltsAngle()
        {
            object obj = ResourceManager.GetObject("List_FlangeBoltsAngle", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangeBoltsPlate()
        {
            object obj = ResourceManager.GetObject("List_FlangeBoltsPlate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangeGeom()
        {
            object obj = ResourceManager.GetObject("List_FlangeGeom", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangePlate()
        {
            object obj = ResourceManager.GetObject("List_FlangePlate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangeProfiles()
        {
            object obj = ResourceManager.GetObject("List_FlangeProfiles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListFlangeWeldsAnglePlate()
        {
            object obj = ResourceManager.GetObject("List_FlangeWeldsAnglePlate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListGeom()
        {
            object obj = ResourceManager.GetObject("List_Geom", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListPlate()
        {
            object obj = ResourceManager.GetObject("List_Plate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListProfiles()
        {
            object obj = ResourceManager.GetObject("List_Profiles", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListSeats()
        {
            object obj = ResourceManager.GetObject("List_Seats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListStiffs()
        {
            object obj = ResourceManager.GetObject("List_Stiffs", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListWelds()
        {
            object obj = ResourceManager.GetObject("List_Welds", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListWeldsAnglePlate()
        {
            object obj = ResourceManager.GetObject("List_WeldsAnglePlate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListWeldsSeats()
        {
            object obj = ResourceManager.GetObject("List_WeldsSeats", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ListZone()
        {
            object obj = ResourceManager.GetObject("List_Zone", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap NullResource()
        {
            object obj = ResourceManager.GetObject("NULL", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatUpBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_up_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatUpBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_up_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatUpWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_up_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsSeatUpWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("Seats_seat_up_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainBoltedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainBoltedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainBoltedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainBoltedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainWeldedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainWeldedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainWeldedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpBoltedMainWeldedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_bolted_main_welded_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainBoltedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainBoltedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainBoltedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainBoltedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_bolted_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainWeldedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainWeldedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_welded_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainWeldedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_welded_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsLeftUpWeldedMainWeldedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsLeft_Up_welded_main_welded_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainBoltedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_bolted_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainBoltedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_bolted_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainBoltedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_bolted_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainBoltedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_bolted_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainWeldedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_welded_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainWeldedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_welded_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainWeldedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_welded_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpBoltedMainWeldedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_bolted_main_welded_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainBoltedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_bolted_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainBoltedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_bolted_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainBoltedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_bolted_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainBoltedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_bolted_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainWeldedBeamDownBoltedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_welded_beam_Down_bolted_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainWeldedBeamDownBoltedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_welded_beam_Down_bolted_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainWeldedBeamDownWeldedMainBoltedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_welded_beam_Down_welded_main_bolted_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap SeatsRightUpWeldedMainWeldedBeamDownWeldedMainWeldedBeam()
        {
            object obj = ResourceManager.GetObject("SeatsRight_Up_welded_main_welded_beam_Down_welded_main_welded_beam", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarCalculate()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_calculate", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarClose()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_close", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarHelp()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_help", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarInfo()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_info", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarOpen()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_open", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarPrint()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_print", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarSave()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_save", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
        
        internal static System.Drawing.Bitmap ToolbarSaveAs()
        {
            object obj = ResourceManager.GetObject("TOOLBAR_save_as", resourceCulture);
            return ((System.Drawing.Bitmap)(obj));
        }
    }
}
