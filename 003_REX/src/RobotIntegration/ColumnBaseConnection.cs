/*
 * Moves a steel column base joint's settings between the host model's joint objects and the
 * extension's Data model, in both directions. LoadGlobal and AssignConnection read the active
 * design code and the current joint, and keep the joint as either a fixed or a pinned joint object
 * according to m_j_info.Type. After that, m_type decides which of the two objects every Set and
 * Read helper touches. SetConnection fills Data by calling the Read helpers in a fixed order and
 * then one code-specific reader; SetToRobot runs the matching Set helpers, commits the joint, and
 * then refreshes m_j_info. Several Set/Read pairs encode values reversibly (the sign of the washer
 * weld, doubled horizontal bolt spacing, shifted stiffener subtypes), so each Set and its Read
 * must be changed together. Host notifications arrive through OnCommand, where m_is_loaded
 * controls whether a refresh reloads the joint.
 */
using System.Collections.Generic;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Parameters;
using REX.Common.Steel.Connections;
using REX.Common.Robot.Layout;
using REX.Common.Robot.Tools;
using REX.DSteelConnColumnB;
using ColumnBaseJoint;

namespace RobotIntegration
{
    /// <summary>
    /// The factory for the column base connection.
    /// </summary>
    internal class ColumnBaseConnection : REXConnectionBaseFactory<Data, ColumnBaseExtension>
    {
        /// <summary>
        /// Type of connection.
        /// </summary>
        public enum JointKind
        {
            /// <summary>
            /// Pinned: SetConnection records it as Data.ColumnBaseType.PINNED, and the helpers then
            /// work on m_pinnedREX. It is also the value m_type holds before any joint is assigned,
            /// because an enum field starts at 0.
            /// </summary>
            Pinned = 0,
            /// <summary>
            /// Fixed: AssignConnection chooses it when the joint info type is
            /// JointT_Column_FixedColumnBase. The helpers then write only to m_fixedREX and leave
            /// m_pinnedREX as it is.
            /// </summary>
            Fixed = 1
        }

        /// <summary>
        /// Signature for ErrorReported handlers. The extension's ShowError is attached for the
        /// length of InitializeExtension, ApplyToRobot and RefreshConnection, and removed again at
        /// the end of each.
        /// </summary>
        public delegate void ErrorReportHandler(string returnString, REXErrorLevel err);

        /// <summary>
        /// Type of connection.
        /// </summary>
        private JointKind m_type;
        //vars
        private RobotOM.RobotApplication m_robApp;
        /// <summary>
        /// Fixed column base joint.
        /// </summary>
        private RobotOM.RJointFixedColumnBase m_fixedREX;
        /// <summary>
        /// Pinned column base joint.
        /// </summary>
        private RobotOM.RJointPinnedColumnBase m_pinnedREX;
        /// <summary>
        /// Active steel joint code, read in LoadGlobal. It picks which code-specific parameter
        /// reader and writer runs. It also changes several conversions, such as doubling the
        /// horizontal anchor spacing for the EURO2004 variants and sending trapezoid stiffeners as
        /// simple ones under EURO and CM66.
        /// </summary>
        private JointCodeNumber m_codeNumber;
        /// <summary>
        /// Name of active Code.
        /// </summary>
        private string m_codeName;
        /// <summary>
        /// Construction Joint Info.
        /// </summary>
        private RobotOM.RJointConnectionInfo m_j_info;
        /// <summary>
        /// Whether refresh notifications from the host are handled.
        /// </summary>
        private bool m_is_loaded;
        //Units
        public REXUnits.EnumUnits DefaultUnits = REXUnits.EnumUnits.SI;

        /// <summary>
        /// Takes the application from the extension and loads the active code and current joint
        /// right away. LoadGlobal's result is ignored, so construction succeeds even when no column
        /// base joint is available. In that case the joint objects stay null until a refresh or a
        /// selection call assigns one.
        /// </summary>
        public ColumnBaseConnection(REXExtension Extension)
            : base(Extension)
        {
            // The cast yields null for any other application type, and LoadGlobal on the next line
            // dereferences m_robApp at once.
            m_robApp = Extension.Robot.RobotApplication as RobotOM.RobotApplication;
            LoadGlobal();
        }

        /// <summary>
        /// Raised when a message should be shown.
        /// </summary>
        public event ErrorReportHandler ErrorReported;

        /// <summary>
        /// Passes a message to whichever handlers are attached at that moment. With no handler
        /// attached, the message is dropped without any other effect.
        /// </summary>
        public void ReportError(string returnString, REXErrorLevel err)
        {
            if (ErrorReported != null)
            {
                ErrorReported.Invoke(returnString, err);
            }
        }

        public RobotOM.RobotApplication GetApplication()
        {
            return m_robApp;
        }

        /// <summary>
        /// Meaningful only after AssignConnection has run. Before that it reads as Pinned, the enum
        /// default.
        /// </summary>
        public JointKind GetJointKind()
        {
            return m_type;
        }

        /// <summary>
        /// Holds the info from the last LoadGlobal, selection, detection or commit. It may be null,
        /// for example after Reset or when the host had no current joint.
        /// </summary>
        public RobotOM.RJointConnectionInfo GetConnectionInfo()
        {
            return m_j_info;
        }

        /// <summary>
        /// Returns the active code name that LoadGlobal read together with m_codeNumber.
        /// </summary>
        public string GetActiveCode2()
        {
            return m_codeName;
        }

        /// <summary>
        /// AssignConnection sets only the field that matches the joint type and never clears the
        /// other. So after a type change this may still hold an earlier pinned joint.
        /// </summary>
        public RobotOM.RJointPinnedColumnBase GetPinnedJoint()
        {
            return m_pinnedREX;
        }

        /// <summary>
        /// Like GetPinnedJoint, this may still refer to an earlier fixed joint when the current one
        /// is pinned. Check GetJointKind before using it.
        /// </summary>
        public RobotOM.RJointFixedColumnBase GetFixedJoint()
        {
            return m_fixedREX;
        }

        /// <summary>
        /// Chooses the profile by the joint info type, not by m_type. It returns null when the
        /// matching joint object is missing or the type is neither column base kind. m_j_info must
        /// be non-null. SetConnection passes the result to RobotDataManagers.ReadSectionData to
        /// fill the column section.
        /// </summary>
        public RobotOM.RJointProfile GetBaseProfile()
        {
            switch (m_j_info.Type)
            {
                case RobotOM.IRJointConnectionType.JointT_Column_PinnedColumnBase:
                    if (m_pinnedREX == null) return null;
                    return m_pinnedREX.Profile;
                case RobotOM.IRJointConnectionType.JointT_Column_FixedColumnBase:
                    if (m_fixedREX == null) return null;
                    return m_fixedREX.Profile;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Same selection rule as GetBaseProfile, but returns the wedge's profile. It also assumes
        /// the joint object always exposes a Wedge.
        /// </summary>
        public RobotOM.RJointProfile GetWedgeProfile()
        {
            switch (m_j_info.Type)
            {
                case RobotOM.IRJointConnectionType.JointT_Column_PinnedColumnBase:
                    if (m_pinnedREX == null) return null;
                    return m_pinnedREX.Wedge.Profile;
                case RobotOM.IRJointConnectionType.JointT_Column_FixedColumnBase:
                    if (m_fixedREX == null) return null;
                    return m_fixedREX.Wedge.Profile;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Attaches ShowError for the first load. LoadDB fills the material lists, then
        /// SetConnection copies the current joint into the data. The removal uses a new delegate
        /// instance, which works because C# delegates compare equal by target and method.
        /// </summary>
        public void InitializeExtension()
        {
            ErrorReported += new ErrorReportHandler(ThisMainExtension.ShowError);
            LoadDB();
            SetConnection();
            ErrorReported -= new ErrorReportHandler(ThisMainExtension.ShowError);
        }

        public void RefreshData()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;
        }

        /// <summary>
        /// Reached from OnRun. It writes the data to the host with need_msg true, so a changed
        /// no-name joint info is adopted and parameters are saved only when the joint already
        /// carries this extension's entry. Error messages reach ShowError only while this call
        /// runs.
        /// </summary>
        public void ApplyToRobot()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            ErrorReported += new ErrorReportHandler(ext.ShowError);
            SetToRobot(true);
            ErrorReported -= new ErrorReportHandler(ext.ShowError);
        }

        ///<summary>
        ///converter from Robot to connections type
        ///</summary>
        public Data.SectionShapeTypeParams.SectionShapeType MapSectionShape(int type)
        {
            // Maps a host shape code onto the three shapes this data model knows. Codes 10–30 and
            // 32–34 give I; 31, 35, 47, 91 and 92 give R; 36 and 93 give O. Every other code,
            // including any below 10, falls back to I. For example, 31 yields R while its
            // neighbours 30 and 32 yield I.
            switch (type)
            {
                case 10:
                case 11:
                case 12:
                case 13:
                case 14:
                case 15:
                case 16:
                case 17:
                case 18:
                case 19:
                case 20:
                case 21:
                case 22:
                case 23:
                case 24:
                case 25:
                case 26:
                case 27:
                case 28:
                case 29:
                case 30:
                case 32:
                case 33:
                case 34:
                    return Data.SectionShapeTypeParams.SectionShapeType.I;
                case 31:
                case 35:
                case 47:
                case 91:
                case 92:
                    return Data.SectionShapeTypeParams.SectionShapeType.R;
                case 36:
                case 93:
                    return Data.SectionShapeTypeParams.SectionShapeType.O;
                default:
                    return Data.SectionShapeTypeParams.SectionShapeType.I;
            }
        }

        /// <summary>
        /// Reloads the connection from the host.
        /// </summary>
        /// <returns></returns>
        public bool RefreshConnection()
        {
            // Re-reads the code and the current joint. It rebuilds the data only when that load
            // succeeded, and returns false without touching the data if no joint info exists or
            // the joint is not a column base.
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            ErrorReported += new ErrorReportHandler(ext.ShowError);
            bool res = LoadGlobal();
            if (res)
            {
                res = SetConnection();
            }
            ErrorReported -= new ErrorReportHandler(ext.ShowError);
            return res;
        }

        /// <summary>
        /// Loads available bolt classes, diameters and dimensions.
        /// </summary>
        public bool LoadBoltClasses()
        {
            ColumnBaseExtension Extension = (ColumnBaseExtension)ThisExtension;
            Data d = Extension.ThisData;

            // Fills the class names, diameter names and bolt dimensions from vector 0 of the joint
            // object that matches m_type. If that object is null, the lists keep their previous
            // contents, and the method reports success either way.
            if (m_type == JointKind.Pinned)
            {
                if (m_pinnedREX != null)
                {
                    Converter.Convert(m_pinnedREX.BoltsClassVector(0), ref d.Global.availableBoltsClasses);
                    Converter.Convert(m_pinnedREX.BoltsDimensionNamesVector(0), ref d.Global.availableBoltDiameters);
                    // Dimension values are converted using DefaultUnits and the extension; the two
                    // string lists above need no conversion.
                    Converter.Convert(m_pinnedREX.BoltsDimensionsVector(0), ref d.Global.availableDimensionsBolts, DefaultUnits, Extension);
                }
            }
            else if (m_fixedREX != null)
            {
                Converter.Convert(m_fixedREX.BoltsClassVector(0), ref d.Global.availableBoltsClasses);
                Converter.Convert(m_fixedREX.BoltsDimensionNamesVector(0), ref d.Global.availableBoltDiameters);
                Converter.Convert(m_fixedREX.BoltsDimensionsVector(0), ref d.Global.availableDimensionsBolts, DefaultUnits, Extension);
            }
            return true;
        }

        /// <summary>
        /// Changes available bolts according number of plate.
        /// </summary>
        /// <param name="platesNumber">Number of plate (0 - anchor bolts).</param>
        /// <returns></returns>
        public bool LoadAnchorBoltDiameters(int platesNumber)
        {
            ColumnBaseExtension Extension = (ColumnBaseExtension)ThisExtension;
            Data data = Extension.ThisData;

            // Zero reloads the anchor class and anchor diameter lists from vector 0, the same
            // source LoadBoltClasses uses for ordinary bolts. It also overwrites the shared
            // availableDimensionsBolts.
            if (platesNumber == 0)
            {
                if (m_type == JointKind.Pinned)
                {
                    if (m_pinnedREX != null)
                    {
                        Converter.Convert(m_pinnedREX.BoltsClassVector(0), ref data.Global.availableAnchorBoltsClasses);
                        Converter.Convert(m_pinnedREX.BoltsDimensionNamesVector(0), ref data.Global.availableAnchorBoltDiameters);
                        Converter.Convert(m_pinnedREX.BoltsDimensionsVector(0), ref data.Global.availableDimensionsBolts, DefaultUnits, Extension);
                    }
                }
                else
                {
                    if (m_fixedREX != null)
                    {
                        Converter.Convert(m_fixedREX.BoltsClassVector(0), ref data.Global.availableAnchorBoltsClasses);
                        Converter.Convert(m_fixedREX.BoltsDimensionNamesVector(0), ref data.Global.availableAnchorBoltDiameters);
                        Converter.Convert(m_fixedREX.BoltsDimensionsVector(0), ref data.Global.availableDimensionsBolts, DefaultUnits, Extension);
                    }
                }
            }
            else if (platesNumber > 0)
            {
                // A positive plate count reads only the dimension vector for that count and turns
                // its values into the anchor diameter list. A negative count changes nothing.
                RobotOM.IRobotValuesArray dims = null;

                if (m_type == JointKind.Pinned)
                {
                    if (m_pinnedREX != null)
                    {
                        dims = m_pinnedREX.BoltsDimensionsVector(platesNumber);
                    }
                }
                else if (JointKind.Fixed == m_type && m_fixedREX != null)
                {
                    dims = m_fixedREX.BoltsDimensionsVector(platesNumber);
                }

                // A null vector, or a count of zero, leaves the existing anchor diameter list in
                // place instead of emptying it.
                if (dims != null)
                {
                    int count = dims.Count;
                    if (count > 0)
                    {
                        data.Global.availableAnchorBoltDiameters = new string[count];
                        // The host vector is indexed from 1 and the array from 0. With count 3,
                        // Get(1), Get(2) and Get(3) land in slots 0, 1 and 2, each stored as its
                        // ToString text.
                        for (int i = 1; i <= count; i++)
                        {
                            data.Global.availableAnchorBoltDiameters.SetValue(dims.Get(i).ToString(), i - 1);
                        }
                    }
                }
            }
            // Returns true whatever happened above; callers cannot detect a missing joint object
            // from this result.
            return true;
        }

        /// <summary>
        /// Stiffness types data.
        /// </summary>
        /// <param name="bst">The data structure.</param>
        private void SetBaseStiffTypes(Data.BaseStiffTypesParams bst)
        {
            // Fixed joints map none, simple and complex one to one. Trapezoid depends on the code
            // and section, as below. An unlisted stiffType leaves the host StiffType unchanged.
            if (m_type == JointKind.Fixed)
            {
                switch (bst.stiffType)
                {
                    case Data.BaseStiffTypesParams.StiffTypes.none:
                        { m_fixedREX.StiffType = RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_NoStiff; }
                        break;
                    case Data.BaseStiffTypesParams.StiffTypes.simple:
                        { m_fixedREX.StiffType = RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_SimpleStiff; }
                        break;
                    case Data.BaseStiffTypesParams.StiffTypes.complex:
                        { m_fixedREX.StiffType = RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_ComplexStiff; }
                        break;
                    case Data.BaseStiffTypesParams.StiffTypes.trapezoid:
                        {
                            ColumnBaseExtension Extension = (ColumnBaseExtension)ThisExtension;
                            Data d = Extension.ThisData;

                            if (m_codeNumber == JointCodeNumber.EURO || m_codeNumber == JointCodeNumber.CM66 || d.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
                            {
                                m_fixedREX.StiffType = RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_SimpleStiff;
                            }
                            else
                            {
                                m_fixedREX.StiffType = RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_TrapezoidStiff;
                            }
                        }
                        break;
                }

                // Sets upper plate existence as 1/0. This must run before SetPlatesData, which
                // writes the upper plate dimensions only when this flag is above zero. Reversing
                // those two calls in SetToRobot would test the previous existence value.
                m_fixedREX.UpperPlate.Exist = bst.isUpperPlate ? 1 : 0;
            }
            else
            {
                // For pinned joints the completion choice sets the foot plate type: welds gives a
                // weld type, angles gives an angle type, and anything else gives FootPlate_None.
                if (bst.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.welds)
                    m_pinnedREX.FootPlate.Type = RobotOM.IRJointFootPlateType.FootPlate_TypeWeld;
                else if (bst.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.angles)
                    m_pinnedREX.FootPlate.Type = RobotOM.IRJointFootPlateType.FootPlate_TypeAngle;
                else
                    m_pinnedREX.FootPlate.Type = RobotOM.IRJointFootPlateType.FootPlate_None;

                // When stiffType is none, the completion stiffener choice is forced to none, so
                // the inner switch yields NoStiff. Otherwise any pinnComplStiffType other than
                // none takes priority over stiffType. A stiffType of complex with completion none
                // matches no inner case and keeps the host's StiffType.
                switch ((bst.stiffType != Data.BaseStiffTypesParams.StiffTypes.none) ? bst.pinnComplStiffType : Data.BaseStiffTypesParams.PinnComplStiffTypes.none)
                {
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.none:
                        switch (bst.stiffType)
                        {
                            case Data.BaseStiffTypesParams.StiffTypes.none: { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_NoStiff; } break;
                            case Data.BaseStiffTypesParams.StiffTypes.simple: { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_SimpleStiff; } break;
                            case Data.BaseStiffTypesParams.StiffTypes.trapezoid:
                                {
                                    ColumnBaseExtension Extension = (ColumnBaseExtension)ThisExtension;
                                    Data d = Extension.ThisData;

                                    // Same trapezoid fallback as for fixed joints: EURO, CM66 or
                                    // an R section send SimpleStiff, and other cases send
                                    // TrapezoidStiff.
                                    if (m_codeNumber == JointCodeNumber.EURO || m_codeNumber == JointCodeNumber.CM66 || d.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
                                    {
                                        m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_SimpleStiff;
                                    }
                                    else
                                    {
                                        m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_TrapezoidStiff;
                                    }
                                }
                                break;
                        }
                        break;
                    // The six completion variants map one to one. ReadBaseData maps each back and
                    // reports its stiffType as simple.
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.Ldiag:
                        { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_Ldiag; }
                        break;
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.LI:
                        { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_LI; }
                        break;
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.LRdiag:
                        { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_LRdiag; }
                        break;
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.LRI:
                        { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_LRI; }
                        break;
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.Rdiag:
                        { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_Rdiag; }
                        break;
                    case Data.BaseStiffTypesParams.PinnComplStiffTypes.RI:
                        { m_pinnedREX.StiffType = RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_RI; }
                        break;
                }
            }
        }

        /// <summary>
        /// Plates data.
        /// </summary>
        /// <param name="pd"></param>
        private void SetPlatesData(Data.PlatesParams pd)
        {
            // Every dimension goes through un.Interface with DefaultUnits, and ReadPlatesData
            // reverses each with un.Base. Material names are passed without change.
            REXUnits un = ThisExtension.Units;

            if (m_type == JointKind.Fixed)
            {
                // Base plate existence is sent as 1/0. Its dimensions and material are written
                // only when it exists, so otherwise the host keeps its earlier base plate values.
                m_fixedREX.Base.Exist = pd.isBasePlate ? 1 : 0;

                if (pd.isBasePlate)
                {
                    m_fixedREX.Base.Length = un.Interface(pd.Base.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_fixedREX.Base.Width = un.Interface(pd.Base.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_fixedREX.Base.Thick = un.Interface(pd.Base.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_fixedREX.SetMaterialName(RobotOM.IRJointColumnBElementType.EType_BasePlate, pd.Base.materialName);
                }
                // Fixed joints always get a welded foot plate. Pinned joints keep the foot plate
                // type that SetBaseStiffTypes chose from the completion.
                m_fixedREX.FootPlate.Type = RobotOM.IRJointFootPlateType.FootPlate_TypeWeld;
                m_fixedREX.FootPlate.Length = un.Interface(pd.Down.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.FootPlate.Width = un.Interface(pd.Down.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.FootPlate.Thick = un.Interface(pd.Down.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.FootPlate.Diameter = un.Interface(pd.Down.diameter_d0, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.SetMaterialName(RobotOM.IRJointColumnBElementType.EType_FootPlate, pd.Down.materialName);

                // Relies on SetBaseStiffTypes having already copied isUpperPlate into
                // UpperPlate.Exist during this same SetToRobot pass.
                if (m_fixedREX.UpperPlate.Exist > 0)
                {
                    m_fixedREX.UpperPlate.Length = un.Interface(pd.Up.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_fixedREX.UpperPlate.Width = un.Interface(pd.Up.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_fixedREX.UpperPlate.Thick = un.Interface(pd.Up.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_fixedREX.SetMaterialName(RobotOM.IRJointColumnBElementType.EType_UpperPlate, pd.Up.materialName);
                }
            }
            else
            {
                m_pinnedREX.Base.Exist = pd.isBasePlate ? 1 : 0;
                if (pd.isBasePlate)
                {
                    m_pinnedREX.Base.Length = un.Interface(pd.Base.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.Base.Width = un.Interface(pd.Base.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.Base.Thick = un.Interface(pd.Base.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.SetMaterialName(RobotOM.IRJointColumnBElementType.EType_BasePlate, pd.Base.materialName);
                }
                m_pinnedREX.FootPlate.Length = un.Interface(pd.Down.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.FootPlate.Width = un.Interface(pd.Down.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.FootPlate.Thick = un.Interface(pd.Down.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.FootPlate.Diameter = un.Interface(pd.Down.diameter_d0, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.SetMaterialName(RobotOM.IRJointColumnBElementType.EType_FootPlate, pd.Down.materialName);

                // The center anchor flag exists only on pinned joints and is sent as 1/0.
                // ReadPlatesData treats any value above zero as true.
                m_pinnedREX.FootPlate.CenterAnchor = pd.isCenterAnchor ? 1 : 0;
            }
        }

        /// <summary>
        /// Stiffeners.
        /// </summary>
        /// <param name="sp"></param>
        private void SetStiffenersData(Data.StiffenersParams sp)
        {
            REXUnits un = ThisExtension.Units;

            // Before writing, remaps the stiffener data in two cases: a trapezoid choice that
            // SetBaseStiffTypes may have downgraded, and a simple stiffener on an R section. Both
            // reach the host through SimpleStiff fields, with the subtype carrying the difference.
            bool isEuroOrCM66 = m_codeNumber == JointCodeNumber.EURO || m_codeNumber == JointCodeNumber.CM66;
            // Because && binds tighter than ||, the remap runs for every fixed joint. For pinned
            // joints it runs only when the code is neither EURO nor CM66 and no completion is
            // chosen (pinnCompl cast to 0).
            if ((m_type != JointKind.Pinned) || !isEuroOrCM66 && (int)ThisData.BaseStiffTypes.pinnCompl == 0)
            {
                ColumnBaseExtension Extension = (ColumnBaseExtension)ThisExtension;
                Data d = Extension.ThisData;

                // Only a trapezoid choice or an R section triggers the remap. Other cases write
                // the simple and trapezoid sets exactly as the data holds them.
                if (d.BaseStiffTypes.stiffType == Data.BaseStiffTypesParams.StiffTypes.trapezoid ||
                    d.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
                {
                    if (d.BaseStiffTypes.stiffType == Data.BaseStiffTypesParams.StiffTypes.trapezoid)
                    {
                        // The trapezoid values replace the simple ones because the host may
                        // receive the trapezoid through SimpleStiff. This overwrites whatever
                        // simple values sp held.
                        sp.simpleStiff.subType = sp.trapezoidStiff.subType;
                        sp.simpleStiff.length = sp.trapezoidStiff.length;
                        sp.simpleStiff.height = sp.trapezoidStiff.height;
                        sp.simpleStiff.width = sp.trapezoidStiff.width;
                        sp.simpleStiff.thick = sp.trapezoidStiff.thick;
                        sp.simpleStiff.cutVertical = sp.trapezoidStiff.cutVertical;
                        sp.simpleStiff.cutHorizontal = sp.trapezoidStiff.cutHorizontal;
                    }
                    // On R sections a trapezoid subtype moves up by one. A plain simple stiffener
                    // moves up by two, and only when it is Variant1; ReadStiffenersData reverses
                    // both shifts.
                    if (d.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
                    {
                        if (d.BaseStiffTypes.stiffType == Data.BaseStiffTypesParams.StiffTypes.trapezoid)
                        {
                            sp.simpleStiff.subType += 1;
                        }
                        else
                        {
                            // Other simple subtypes on an R section are sent unchanged, so only
                            // Variant1 is marked by this two-step raise.
                            if (sp.simpleStiff.subType == Data.StiffParams.SubTypes.Variant1)
                                sp.simpleStiff.subType += 2;
                        }
                    }
                    else sp.simpleStiff.subType += 1;
                }
            }

            // Fixed joints receive all three stiffener sets (complex, simple and trapezoid)
            // regardless of the chosen type. The StiffType set earlier decides which one applies.
            if (m_type == JointKind.Fixed)
            {
                m_fixedREX.ComplexStiff.Height = un.Interface(sp.complexStiff.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.ComplexStiff.Length = un.Interface(sp.complexStiff.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.ComplexStiff.ThickPlateHor = un.Interface(sp.complexStiff.thickPlateHor, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.ComplexStiff.ThickStiff = un.Interface(sp.complexStiff.thickStiff, DefaultUnits, 1.0, REXInterfaceType.WPF);

                m_fixedREX.SimpleStiff.Height = un.Interface(sp.simpleStiff.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.SimpleStiff.Length = un.Interface(sp.simpleStiff.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.SimpleStiff.Thick = un.Interface(sp.simpleStiff.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                // Host stiffener types sit one step above the data subtypes, and
                // ReadStiffenersData subtracts one. Combined with the remap, a trapezoid subtype S
                // on a non-R section becomes simple subtype S+1 and host type S+2.
                m_fixedREX.SimpleStiff.Type = (RobotOM.IRJointFootStiffType)(sp.simpleStiff.subType + 1);
                m_fixedREX.SimpleStiff.Width = un.Interface(sp.simpleStiff.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.SimpleStiff.CutHorizontal = un.Interface(sp.simpleStiff.cutHorizontal, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.SimpleStiff.CutVertical = un.Interface(sp.simpleStiff.cutVertical, DefaultUnits, 1.0, REXInterfaceType.WPF);

                m_fixedREX.TrapezoidStiff.Height = un.Interface(sp.trapezoidStiff.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.TrapezoidStiff.Length = un.Interface(sp.trapezoidStiff.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.TrapezoidStiff.Thick = un.Interface(sp.trapezoidStiff.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.TrapezoidStiff.Type = (RobotOM.IRJointFootStiffType)(sp.trapezoidStiff.subType + 1);
                m_fixedREX.TrapezoidStiff.Width = un.Interface(sp.trapezoidStiff.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.TrapezoidStiff.CutHorizontal = un.Interface(sp.trapezoidStiff.cutHorizontal, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.TrapezoidStiff.CutVertical = un.Interface(sp.trapezoidStiff.cutVertical, DefaultUnits, 1.0, REXInterfaceType.WPF);
            }
            else
            {
                // Pinned joints with welded completion send only the vertical and horizontal
                // completion stiffener plates.
                if (ThisData.BaseStiffTypes.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.welds)
                {
                    m_pinnedREX.StiffVert.Length = un.Interface(sp.pinnComplStiff.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.StiffVert.WidthSpacing = un.Interface(sp.pinnComplStiff.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.StiffVert.Thick = un.Interface(sp.pinnComplStiff.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.StiffHoriz.Thick = un.Interface(sp.pinnComplStiff.thickHoriz, DefaultUnits, 1.0, REXInterfaceType.WPF);
                }
                else if ((int)ThisData.BaseStiffTypes.pinnCompl == 0)
                {
                    // With no completion (pinnCompl 0), pinned joints get the simple and trapezoid
                    // sets just as fixed ones do. Angle completion writes no stiffener values at
                    // all.
                    m_pinnedREX.SimpleStiff.Height = un.Interface(sp.simpleStiff.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.SimpleStiff.Length = un.Interface(sp.simpleStiff.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.SimpleStiff.Thick = un.Interface(sp.simpleStiff.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.SimpleStiff.Type = (RobotOM.IRJointFootStiffType)(sp.simpleStiff.subType + 1);
                    m_pinnedREX.SimpleStiff.Width = un.Interface(sp.simpleStiff.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.SimpleStiff.CutHorizontal = un.Interface(sp.simpleStiff.cutHorizontal, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.SimpleStiff.CutVertical = un.Interface(sp.simpleStiff.cutVertical, DefaultUnits, 1.0, REXInterfaceType.WPF);

                    m_pinnedREX.TrapezoidStiff.Height = un.Interface(sp.trapezoidStiff.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.TrapezoidStiff.Length = un.Interface(sp.trapezoidStiff.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.TrapezoidStiff.Thick = un.Interface(sp.trapezoidStiff.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.TrapezoidStiff.Type = (RobotOM.IRJointFootStiffType)(sp.trapezoidStiff.subType + 1);
                    m_pinnedREX.TrapezoidStiff.Width = un.Interface(sp.trapezoidStiff.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.TrapezoidStiff.CutHorizontal = un.Interface(sp.trapezoidStiff.cutHorizontal, DefaultUnits, 1.0, REXInterfaceType.WPF);
                    m_pinnedREX.TrapezoidStiff.CutVertical = un.Interface(sp.trapezoidStiff.cutVertical, DefaultUnits, 1.0, REXInterfaceType.WPF);
                }
            }
        }

        /// <summary>
        /// Anchors.
        /// </summary>
        /// <param name="ap"></param>
        private void SetAnchorData(Data.AnchorParams ap)
        {
            REXUnits un = ThisExtension.Units;
            RobotOM.IRJointAnchorType anchorType;
            // Maps data anchor types to host types. Unlisted values fall back to RoundWeld, the
            // same host type as pin, and ReadAnchorData maps unknown host types back to pin.
            switch (ap.Type)
            {
                case Data.AnchorParams.AnchorType.pin: { anchorType = RobotOM.IRJointAnchorType.AnchorType_RoundWeld; } break;
                case Data.AnchorParams.AnchorType.plate: { anchorType = RobotOM.IRJointAnchorType.AnchorType_Anchor; } break;
                case Data.AnchorParams.AnchorType.rod: { anchorType = RobotOM.IRJointAnchorType.AnchorType_Rod; } break;
                case Data.AnchorParams.AnchorType.simple: { anchorType = RobotOM.IRJointAnchorType.AnchorType_None; } break;
                default: { anchorType = RobotOM.IRJointAnchorType.AnchorType_RoundWeld; } break;
            }

            if (m_type == JointKind.Fixed)
            {
                m_fixedREX.Anchor.Type = anchorType;
                m_fixedREX.Anchor.Tige.Length1 = un.Interface(ap.Tigle.L1, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.Tige.Length2 = un.Interface(ap.Tigle.L2, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.Tige.Length3 = un.Interface(ap.Tigle.L3, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.Tige.Length4 = un.Interface(ap.Tigle.L4, DefaultUnits, 1.0, REXInterfaceType.WPF);

                // Anchor plate existence follows the plate shape: rect and tube set it to 1 with
                // the matching host type, and anything else clears it. The dimensions and material
                // below are written in every case.
                switch (ap.AnchorPlate.type)
                {
                    case Data.AnchorPlateParams.AnchorPlateType.rect:
                        {
                            m_fixedREX.Anchor.AnchorPlate.Exist = 1;
                            m_fixedREX.Anchor.AnchorPlate.Type = RobotOM.IRJointAnchorPlateType.AnchorPlateType_Rect;
                        }
                        break;
                    case Data.AnchorPlateParams.AnchorPlateType.tube:
                        {
                            m_fixedREX.Anchor.AnchorPlate.Exist = 1;
                            m_fixedREX.Anchor.AnchorPlate.Type = RobotOM.IRJointAnchorPlateType.AnchorPlateType_Pipe;
                        }
                        break;
                    default:
                        {
                            m_fixedREX.Anchor.AnchorPlate.Exist = 0;
                        }
                        break;
                }

                m_fixedREX.Anchor.AnchorPlate.Length = un.Interface(ap.AnchorPlate.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.AnchorPlate.Width = un.Interface(ap.AnchorPlate.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.AnchorPlate.Thick = un.Interface(ap.AnchorPlate.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.AnchorPlate.Material = ap.AnchorPlate.materialName;
                m_fixedREX.Washer.Length = un.Interface(ap.Washer.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Washer.Width = un.Interface(ap.Washer.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Washer.Thick = un.Interface(ap.Washer.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);

                // The codes specify bolts differently: the EURO family and CM66 send a class name,
                // PN03200 sends a material name, and UNKNOWN sends neither.
                switch (m_codeNumber)
                {
                    case JointCodeNumber.CM66:
                    case JointCodeNumber.EURO:
                    case JointCodeNumber.EURO2004_POL:
                    case JointCodeNumber.EURO2004:
                    case JointCodeNumber.EURO2004_FRA:
                        m_fixedREX.Anchor.Bolts.ClassName = ap.Bolts.className;
                        break;
                    case JointCodeNumber.PN03200:
                        m_fixedREX.Anchor.Bolts.MaterialName = ap.Bolts.materialName;
                        break;
                    case JointCodeNumber.UNKNOWN: break;
                }

                m_fixedREX.Anchor.Bolts.DiameterName = ap.Bolts.diameterName;
                m_fixedREX.Anchor.Bolts.Cols = ap.Bolts.cols;
                m_fixedREX.Anchor.Bolts.Rows = ap.Bolts.rows;

                // For the EURO2004 variants the host stores twice the data's horizontal spacing,
                // and ReadAnchorData halves it again. A spacing that converts to 0.12 is stored as
                // 0.24 and reads back as 0.12.
                double spH = un.Interface(ap.Bolts.spacingH, DefaultUnits, 1.0, REXInterfaceType.WPF);
                if (m_codeNumber == JointCodeNumber.EURO2004_POL ||
                    m_codeNumber == JointCodeNumber.EURO2004_FRA ||
                    m_codeNumber == JointCodeNumber.EURO2004)
                {
                    spH *= 2.0;
                }
                m_fixedREX.Anchor.Bolts.SpacingH = spH;
                m_fixedREX.Anchor.Bolts.SpacingV = un.Interface(ap.Bolts.spacingV, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.Bolts.Distance = un.Interface(ap.Bolts.distance, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Anchor.Bolts.Friction = un.Interface(ap.Bolts.friction, DefaultUnits, 1.0, REXInterfaceType.WPF);
            }
            else
            {
                m_pinnedREX.Anchor.Type = anchorType;
                m_pinnedREX.Anchor.Tige.Length1 = un.Interface(ap.Tigle.L1, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.Tige.Length2 = un.Interface(ap.Tigle.L2, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.Tige.Length3 = un.Interface(ap.Tigle.L3, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.Tige.Length4 = un.Interface(ap.Tigle.L4, DefaultUnits, 1.0, REXInterfaceType.WPF);

                switch (ap.AnchorPlate.type)
                {
                    case Data.AnchorPlateParams.AnchorPlateType.rect:
                        {
                            m_pinnedREX.Anchor.AnchorPlate.Exist = 1;
                            m_pinnedREX.Anchor.AnchorPlate.Type = RobotOM.IRJointAnchorPlateType.AnchorPlateType_Rect;
                        }
                        break;
                    case Data.AnchorPlateParams.AnchorPlateType.tube:
                        {
                            m_pinnedREX.Anchor.AnchorPlate.Exist = 1;
                            m_pinnedREX.Anchor.AnchorPlate.Type = RobotOM.IRJointAnchorPlateType.AnchorPlateType_Pipe;
                        }
                        break;
                    default:
                        {
                            m_pinnedREX.Anchor.AnchorPlate.Exist = 0;
                        }
                        break;
                }

                m_pinnedREX.Anchor.AnchorPlate.Length = un.Interface(ap.AnchorPlate.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.AnchorPlate.Width = un.Interface(ap.AnchorPlate.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.AnchorPlate.Thick = un.Interface(ap.AnchorPlate.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.AnchorPlate.Material = ap.AnchorPlate.materialName;
                m_pinnedREX.Washer.Length = un.Interface(ap.Washer.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Washer.Width = un.Interface(ap.Washer.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Washer.Thick = un.Interface(ap.Washer.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);

                m_pinnedREX.Anchor.Bolts.DiameterName = ap.Bolts.diameterName;
                // Pinned joints under CM66 and EURO always get one column and two rows of anchor
                // bolts, ignoring ap.Bolts.cols and rows. The other listed codes pass the user's
                // counts through.
                switch (m_codeNumber)
                {
                    case JointCodeNumber.CM66:
                    case JointCodeNumber.EURO:
                        {
                            m_pinnedREX.Anchor.Bolts.ClassName = ap.Bolts.className;
                            m_pinnedREX.Anchor.Bolts.Cols = 1;
                            m_pinnedREX.Anchor.Bolts.Rows = 2;
                        }
                        break;
                    case JointCodeNumber.EURO2004_POL:
                    case JointCodeNumber.EURO2004:
                    case JointCodeNumber.EURO2004_FRA:
                        {
                            m_pinnedREX.Anchor.Bolts.ClassName = ap.Bolts.className;
                            m_pinnedREX.Anchor.Bolts.Cols = ap.Bolts.cols;
                            m_pinnedREX.Anchor.Bolts.Rows = ap.Bolts.rows;
                        }
                        break;
                    case JointCodeNumber.PN03200:
                        {
                            m_pinnedREX.Anchor.Bolts.MaterialName = ap.Bolts.materialName;
                            m_pinnedREX.Anchor.Bolts.Cols = ap.Bolts.cols;
                            m_pinnedREX.Anchor.Bolts.Rows = ap.Bolts.rows;
                        }
                        break;
                    case JointCodeNumber.UNKNOWN: break;
                }

                m_pinnedREX.Anchor.Bolts.SpacingH = un.Interface(ap.Bolts.spacingH, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.Bolts.SpacingV = un.Interface(ap.Bolts.spacingV, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.Bolts.Distance = un.Interface(ap.Bolts.distance, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Anchor.Bolts.Friction = un.Interface(ap.Bolts.friction, DefaultUnits, 1.0, REXInterfaceType.WPF);
                // FourCombined and any unlisted arrangement become Both. This matches
                // ReadAnchorData, which maps Both and unknown host values to FourCombined.
                switch (ap.Bolts.arrangement)
                {
                    case Data.FootBoltsParams.BoltsArrangement.TwoHorizontal: { m_pinnedREX.Anchor.Bolts.Arrangement = RobotOM.IRJointFootBoltsArrangement.FootBoltsArrangement_Horiz; } break;
                    case Data.FootBoltsParams.BoltsArrangement.TwoVertical: { m_pinnedREX.Anchor.Bolts.Arrangement = RobotOM.IRJointFootBoltsArrangement.FootBoltsArrangement_Vert; } break;
                    case Data.FootBoltsParams.BoltsArrangement.FourCombined:
                    default: { m_pinnedREX.Anchor.Bolts.Arrangement = RobotOM.IRJointFootBoltsArrangement.FootBoltsArrangement_Both; } break;
                }
            }
        }

        /// <summary>
        /// Bearing part.
        /// </summary>
        /// <param name="bp"></param>
        private void SetBearingData(Data.BearingParams bp)
        {
            // Only pinned joints with a completion (pinnCompl not 0) touch the bearing. Exist is 1
            // for welds and 0 for angles, but the dimensions are sent in both cases.
            if (m_type == JointKind.Pinned && (int)ThisData.BaseStiffTypes.pinnCompl != 0)
            {
                REXUnits un = ThisExtension.Units;
                m_pinnedREX.Bearing.Exist = ThisData.BaseStiffTypes.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.welds ? 1 : 0;
                m_pinnedREX.Bearing.Length = un.Interface(bp.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Bearing.Width = un.Interface(bp.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Bearing.Thick = un.Interface(bp.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.BearingPlate.Length = un.Interface(bp.Plate.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.BearingPlate.Width = un.Interface(bp.Plate.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.BearingPlate.Thick = un.Interface(bp.Plate.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.BearingPlate.ThickBearingBar = un.Interface(bp.limitBearingThick, DefaultUnits, 1.0, REXInterfaceType.WPF);
            }
        }

        /// <summary>
        /// Stop bar.
        /// </summary>
        /// <param name="wp"></param>
        private void SetWedgeData(Data.WedgeParams wp)
        {
            REXUnits un = ThisExtension.Units;
            // Starts as WedgeType_I. A profile wedge whose shape code is unlisted and whose
            // profType matches none of the three cases therefore still gets I.
            RobotOM.IRJointWedgeType type = RobotOM.IRJointWedgeType.WedgeType_I;

            switch (wp.type)
            {
                case Data.WedgeParams.Types.prof:
                    {
                        switch (wp.section.shapeType)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                            case 7:
                            case 8:
                            case 9:
                                {
                                    type = RobotOM.IRJointWedgeType.WedgeType_L;
                                }
                                break;
                            case 10:
                            case 11:
                            case 12:
                            case 13:
                            case 14:
                            case 15:
                            case 20:
                            case 21:
                            case 22:
                            case 23:
                            case 24:
                            case 25:
                            case 30:
                            case 50:
                            case 51:
                            case 52:
                            case 94:
                                {
                                    type = RobotOM.IRJointWedgeType.WedgeType_I;
                                }
                                break;
                            case 26:
                            case 27:
                            case 28:
                            case 29:
                            case 31:
                            case 32:
                            case 33:
                            case 34:
                            case 96:
                                {
                                    type = RobotOM.IRJointWedgeType.WedgeType_T;
                                }
                                break;
                            default:
                                {
                                    switch (wp.profType)
                                    {
                                        case Data.WedgeParams.ProfTypes.prof_I: { type = RobotOM.IRJointWedgeType.WedgeType_I; } break;
                                        case Data.WedgeParams.ProfTypes.prof_L: { type = RobotOM.IRJointWedgeType.WedgeType_L; } break;
                                        case Data.WedgeParams.ProfTypes.prof_T: { type = RobotOM.IRJointWedgeType.WedgeType_T; } break;
                                    }
                                }
                                break;
                        }
                    }
                    break;
                case Data.WedgeParams.Types.x:
                    type = RobotOM.IRJointWedgeType.WedgeType_X;
                    break;
                // The no type, and any type not listed above, give WedgeType_None.
                case Data.WedgeParams.Types.no:
                default:
                    type = RobotOM.IRJointWedgeType.WedgeType_None;
                    break;
            }

            if (m_type == JointKind.Fixed)
            {
                // Length, width and thickness are written for every wedge type, including none.
                // Only profile and X wedges also set a section or material.
                m_fixedREX.Wedge.Length = un.Interface(wp.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Wedge.Width = un.Interface(wp.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Wedge.Thick = un.Interface(wp.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Wedge.Type = type;

                // Profile wedges send the section name and material to Wedge.Profile. X wedges
                // send only the material, taken from the same section structure.
                switch (wp.type)
                {
                    case Data.WedgeParams.Types.no: break;
                    case Data.WedgeParams.Types.prof:
                        {
                            m_fixedREX.Wedge.Profile.Section = wp.section.name;
                            m_fixedREX.Wedge.Profile.Material = wp.section.materialName;
                        }
                        break;
                    case Data.WedgeParams.Types.x:
                        {
                            m_fixedREX.Wedge.XTypeMaterial = wp.section.materialName;
                        }
                        break;
                }
            }
            else
            {
                m_pinnedREX.Wedge.Length = un.Interface(wp.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Wedge.Width = un.Interface(wp.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Wedge.Thick = un.Interface(wp.thick, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Wedge.Type = type;

                switch (wp.type)
                {
                    case Data.WedgeParams.Types.no: break;
                    case Data.WedgeParams.Types.prof:
                        {
                            m_pinnedREX.Wedge.Profile.Section = wp.section.name;
                            m_pinnedREX.Wedge.Profile.Material = wp.section.materialName;
                        }
                        break;
                    case Data.WedgeParams.Types.x:
                        {
                            m_pinnedREX.Wedge.XTypeMaterial = wp.section.materialName;
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Welds.
        /// </summary>
        /// <param name="wp"></param>
        private void SetWeldsData(Data.WeldsParams wp)
        {
            REXUnits un = ThisExtension.Units;
            // The washer weld thickness also carries isPlatesWeld in its sign. When the weld is
            // off, the converted value is made negative; when it is on, any negative value is
            // clamped to 0. So 0.006 with isPlatesWeld false is stored as -0.006, which
            // ReadWeldsData turns back into 0.006 and false.
            double aPlates = un.Interface(wp.aPlates, DefaultUnits, 1.0, REXInterfaceType.WPF);
            if (!wp.isPlatesWeld)
            {
                if (aPlates > 0.0) aPlates *= -1.0;
            }
            else if (aPlates < 0.0) aPlates = 0.0;

            if (m_type == JointKind.Fixed)
            {
                m_fixedREX.Welds.FootPlate.Thick = un.Interface(wp.aPlate, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Welds.Wedge.Thick = un.Interface(wp.aWedge, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Welds.Stiff.Thick = un.Interface(wp.aStiff, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Welds.Washer.Thick = aPlates;
            }
            else
            {
                m_pinnedREX.Welds.FootPlate.Thick = un.Interface(wp.aPlate, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Welds.Wedge.Thick = un.Interface(wp.aWedge, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Welds.Stiff.Thick = un.Interface(wp.aStiff, DefaultUnits, 1.0, REXInterfaceType.WPF);
                // Only pinned joints get a bearing weld. The fixed branch writes the same welds
                // without it.
                m_pinnedREX.Welds.Bearing.Thick = un.Interface(wp.aBearn, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Welds.Washer.Thick = aPlates;
            }
        }

        /// <summary>
        /// Foot.
        /// </summary>
        /// <param name="fp"></param>
        private void SetFootData(Data.FootParams fp)
        {
            // Foundation dimensions and tg are converted like the plate sizes. The material name
            // is passed without change.
            REXUnits un = ThisExtension.Units;
            if (m_type == JointKind.Fixed)
            {
                m_fixedREX.Foundation.Height = un.Interface(fp.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Foundation.Length = un.Interface(fp.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Foundation.Width = un.Interface(fp.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Foundation.Tg = un.Interface(fp.tg, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_fixedREX.Foundation.Material = fp.materialName;
            }
            else
            {
                m_pinnedREX.Foundation.Height = un.Interface(fp.height, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Foundation.Length = un.Interface(fp.length, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Foundation.Width = un.Interface(fp.width, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Foundation.Tg = un.Interface(fp.tg, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Foundation.Material = fp.materialName;
            }
        }

        /// <summary>
        /// Angles for pin-joints.
        /// </summary>
        /// <param name="ap"></param>
        private void SetAnglesData(Data.AnglesParams ap)
        {
            REXUnits un = ThisExtension.Units;
            // Angles exist only for pinned joints, so fixed joints ignore this data. Only the
            // length goes through un.Interface; number, distance and spacing are sent as stored,
            // and ReadAnglesData reads them back the same way.
            if (m_type == JointKind.Pinned)
            {
                m_pinnedREX.Square.Length = un.Interface(ap.l, DefaultUnits, 1.0, REXInterfaceType.WPF);
                m_pinnedREX.Square.Profile.Section = ap.section.name;
                m_pinnedREX.Square.Profile.Material = ap.section.materialName;
                m_pinnedREX.Square.DiameterName = ap.diam;
                m_pinnedREX.Square.ClassName = ap.className;
                m_pinnedREX.Square.Number = ap.n;
                m_pinnedREX.Square.Distance = ap.a;
                m_pinnedREX.Square.Spacing = ap.e;
            }
        }

        /// <summary>
        /// Reverses SetBaseStiffTypes. Fixed joints report no completion and take isUpperPlate from
        /// UpperPlate.Exist. An unlisted host stiff type leaves stiffType unchanged.
        /// </summary>
        private void ReadBaseData(ref Data.BaseStiffTypesParams bst)
        {
            if (m_type == JointKind.Fixed)
            {
                switch (m_fixedREX.StiffType)
                {
                    case RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_NoStiff:
                        { bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.none; }
                        break;
                    case RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_SimpleStiff:
                        { bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple; }
                        break;
                    case RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_ComplexStiff:
                        { bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.complex; }
                        break;
                    case RobotOM.IRJointFixedColumnBaseStiffType.FixedColumnBase_TrapezoidStiff:
                        { bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.trapezoid; }
                        break;
                }

                bst.pinnCompl = Data.BaseStiffTypesParams.PinnCompls.none;
                bst.isUpperPlate = m_fixedREX.UpperPlate.Exist > 0 ? true : false;
            }
            else
            {
                // The foot plate type gives the completion: weld gives welds, angle gives angles,
                // and anything else gives none.
                if (RobotOM.IRJointFootPlateType.FootPlate_TypeWeld == m_pinnedREX.FootPlate.Type)
                    bst.pinnCompl = Data.BaseStiffTypesParams.PinnCompls.welds;
                else if (RobotOM.IRJointFootPlateType.FootPlate_TypeAngle == m_pinnedREX.FootPlate.Type)
                    bst.pinnCompl = Data.BaseStiffTypesParams.PinnCompls.angles;
                else bst.pinnCompl = Data.BaseStiffTypesParams.PinnCompls.none;

                // Each completion stiffener variant implies stiffType simple. Plain Simple and
                // Trapezoid set only stiffType, so pinnComplStiffType keeps whatever value the
                // data already had.
                switch (m_pinnedREX.StiffType)
                {
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_NoStiff:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.none;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.none;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_Ldiag:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.Ldiag;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_LI:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.LI;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_LRdiag:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.LRdiag;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_LRI:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.LRI;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_Rdiag:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.Rdiag;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_RI:
                        {
                            bst.pinnComplStiffType = Data.BaseStiffTypesParams.PinnComplStiffTypes.RI;
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_SimpleStiff:
                        {
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.simple;
                        }
                        break;
                    case RobotOM.IRJointPinnedColumnBaseStiffType.PinnedColumnBase_TrapezoidStiff:
                        {
                            bst.stiffType = Data.BaseStiffTypesParams.StiffTypes.trapezoid;
                        }
                        break;
                }
                // Pinned joints always report no upper plate, so a later SetBaseStiffTypes never
                // sees one for them.
                bst.isUpperPlate = false;
            }
        }

        private void ReadPlatesData(ref Data.PlatesParams pd)
        {
            REXUnits un = ThisExtension.Units;
            if (m_type == JointKind.Fixed)
            {
                // Base plate dimensions and material are read even when Exist is 0, so the data
                // keeps the host's last values alongside the off flag.
                pd.isBasePlate = m_fixedREX.Base.Exist > 0 ? true : false;

                pd.Base.length = un.Base(m_fixedREX.Base.Length, DefaultUnits, REXInterfaceType.WPF);
                pd.Base.width = un.Base(m_fixedREX.Base.Width, DefaultUnits, REXInterfaceType.WPF);
                pd.Base.thick = un.Base(m_fixedREX.Base.Thick, DefaultUnits, REXInterfaceType.WPF);
                pd.Base.materialName = m_fixedREX.GetMaterialName(RobotOM.IRJointColumnBElementType.EType_BasePlate);

                pd.Down.length = un.Base(m_fixedREX.FootPlate.Length, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.width = un.Base(m_fixedREX.FootPlate.Width, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.thick = un.Base(m_fixedREX.FootPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.diameter_d0 = un.Base(m_fixedREX.FootPlate.Diameter, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.materialName = m_fixedREX.GetMaterialName(RobotOM.IRJointColumnBElementType.EType_FootPlate);

                // Upper plate values are read only in the fixed branch; pinned joints leave pd.Up
                // as it was.
                pd.Up.length = un.Base(m_fixedREX.UpperPlate.Length, DefaultUnits, REXInterfaceType.WPF);
                pd.Up.width = un.Base(m_fixedREX.UpperPlate.Width, DefaultUnits, REXInterfaceType.WPF);
                pd.Up.thick = un.Base(m_fixedREX.UpperPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                pd.Up.materialName = m_fixedREX.GetMaterialName(RobotOM.IRJointColumnBElementType.EType_UpperPlate);
            }
            else
            {
                pd.isBasePlate = m_pinnedREX.Base.Exist > 0 ? true : false;

                pd.Base.length = un.Base(m_pinnedREX.Base.Length, DefaultUnits, REXInterfaceType.WPF);
                pd.Base.width = un.Base(m_pinnedREX.Base.Width, DefaultUnits, REXInterfaceType.WPF);
                pd.Base.thick = un.Base(m_pinnedREX.Base.Thick, DefaultUnits, REXInterfaceType.WPF);
                pd.Base.materialName = m_pinnedREX.GetMaterialName(RobotOM.IRJointColumnBElementType.EType_BasePlate);

                pd.Down.length = un.Base(m_pinnedREX.FootPlate.Length, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.width = un.Base(m_pinnedREX.FootPlate.Width, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.thick = un.Base(m_pinnedREX.FootPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.diameter_d0 = un.Base(m_pinnedREX.FootPlate.Diameter, DefaultUnits, REXInterfaceType.WPF);
                pd.Down.materialName = m_pinnedREX.GetMaterialName(RobotOM.IRJointColumnBElementType.EType_FootPlate);

                pd.isCenterAnchor = m_pinnedREX.FootPlate.CenterAnchor > 0 ? true : false;
            }
        }

        /// <summary>
        /// Must run after ReadBaseData and the section shape mapping, as SetConnection orders them.
        /// It branches on BaseStiffTypes and SectionShapeType and may itself change stiffType to
        /// trapezoid.
        /// </summary>
        private void ReadStiffenersData(ref Data.StiffenersParams sp)
        {
            REXUnits un = ThisExtension.Units;
            ColumnBaseExtension Extension = (ColumnBaseExtension)ThisExtension;
            Data d = Extension.ThisData;

            if (m_type == JointKind.Fixed)
            {
                sp.complexStiff.height = un.Base(m_fixedREX.ComplexStiff.Height, DefaultUnits, REXInterfaceType.WPF);
                sp.complexStiff.length = un.Base(m_fixedREX.ComplexStiff.Length, DefaultUnits, REXInterfaceType.WPF);
                sp.complexStiff.thickPlateHor = un.Base(m_fixedREX.ComplexStiff.ThickPlateHor, DefaultUnits, REXInterfaceType.WPF);
                sp.complexStiff.thickStiff = un.Base(m_fixedREX.ComplexStiff.ThickStiff, DefaultUnits, REXInterfaceType.WPF);

                sp.simpleStiff.height = un.Base(m_fixedREX.SimpleStiff.Height, DefaultUnits, REXInterfaceType.WPF);
                sp.simpleStiff.length = un.Base(m_fixedREX.SimpleStiff.Length, DefaultUnits, REXInterfaceType.WPF);
                sp.simpleStiff.thick = un.Base(m_fixedREX.SimpleStiff.Thick, DefaultUnits, REXInterfaceType.WPF);
                // Host types sit one above data subtypes, so subtracting one reverses the +1 that
                // SetStiffenersData applies when writing.
                int sstype = (int)m_fixedREX.SimpleStiff.Type;
                sstype--;
                sp.simpleStiff.subType = (Data.StiffParams.SubTypes)sstype;
                sp.simpleStiff.width = un.Base(m_fixedREX.SimpleStiff.Width, DefaultUnits, REXInterfaceType.WPF);
                sp.simpleStiff.cutHorizontal = un.Base(m_fixedREX.SimpleStiff.CutHorizontal, DefaultUnits, REXInterfaceType.WPF);
                sp.simpleStiff.cutVertical = un.Base(m_fixedREX.SimpleStiff.CutVertical, DefaultUnits, REXInterfaceType.WPF);

                sp.trapezoidStiff.height = un.Base(m_fixedREX.TrapezoidStiff.Height, DefaultUnits, REXInterfaceType.WPF);
                sp.trapezoidStiff.length = un.Base(m_fixedREX.TrapezoidStiff.Length, DefaultUnits, REXInterfaceType.WPF);
                sp.trapezoidStiff.thick = un.Base(m_fixedREX.TrapezoidStiff.Thick, DefaultUnits, REXInterfaceType.WPF);
                int tsType = (int)m_fixedREX.TrapezoidStiff.Type;
                tsType--;
                sp.trapezoidStiff.subType = (Data.StiffParams.SubTypes)tsType;
                sp.trapezoidStiff.width = un.Base(m_fixedREX.TrapezoidStiff.Width, DefaultUnits, REXInterfaceType.WPF);
                sp.trapezoidStiff.cutHorizontal = un.Base(m_fixedREX.TrapezoidStiff.CutHorizontal, DefaultUnits, REXInterfaceType.WPF);
                sp.trapezoidStiff.cutVertical = un.Base(m_fixedREX.TrapezoidStiff.CutVertical, DefaultUnits, REXInterfaceType.WPF);
            }
            else
            {
                // Pinned completion stiffeners start from the column dimensions: length h/2, width
                // b, and both thicknesses tw. For a column with h 0.3, the default length is 0.15.
                sp.pinnComplStiff.length = d.Column.Dimens.h / 2.0;
                sp.pinnComplStiff.width = d.Column.Dimens.b;
                sp.pinnComplStiff.thick = d.Column.Dimens.tw;
                sp.pinnComplStiff.thickHoriz = d.Column.Dimens.tw;

                // Host values replace these defaults only for welded completion with a stiffener
                // type other than none. In every other case the column-derived values remain.
                if (ThisData.BaseStiffTypes.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.welds && ThisData.BaseStiffTypes.stiffType != Data.BaseStiffTypesParams.StiffTypes.none)
                {
                    sp.pinnComplStiff.length = un.Base(m_pinnedREX.StiffVert.Length, DefaultUnits, REXInterfaceType.WPF);
                    sp.pinnComplStiff.width = un.Base(m_pinnedREX.StiffVert.WidthSpacing, DefaultUnits, REXInterfaceType.WPF);
                    sp.pinnComplStiff.thick = un.Base(m_pinnedREX.StiffVert.Thick, DefaultUnits, REXInterfaceType.WPF);
                    sp.pinnComplStiff.thickHoriz = un.Base(m_pinnedREX.StiffHoriz.Thick, DefaultUnits, REXInterfaceType.WPF);
                }
                else if ((int)ThisData.BaseStiffTypes.pinnCompl == 0)
                {
                    sp.simpleStiff.height = un.Base(m_pinnedREX.SimpleStiff.Height, DefaultUnits, REXInterfaceType.WPF);
                    sp.simpleStiff.length = un.Base(m_pinnedREX.SimpleStiff.Length, DefaultUnits, REXInterfaceType.WPF);
                    sp.simpleStiff.thick = un.Base(m_pinnedREX.SimpleStiff.Thick, DefaultUnits, REXInterfaceType.WPF);
                    int sstype = (int)m_pinnedREX.SimpleStiff.Type;
                    sstype--;
                    sp.simpleStiff.subType = (Data.StiffParams.SubTypes)sstype;
                    sp.simpleStiff.width = un.Base(m_pinnedREX.SimpleStiff.Width, DefaultUnits, REXInterfaceType.WPF);
                    sp.simpleStiff.cutHorizontal = un.Base(m_pinnedREX.SimpleStiff.CutHorizontal, DefaultUnits, REXInterfaceType.WPF);
                    sp.simpleStiff.cutVertical = un.Base(m_pinnedREX.SimpleStiff.CutVertical, DefaultUnits, REXInterfaceType.WPF);

                    sp.trapezoidStiff.height = un.Base(m_pinnedREX.TrapezoidStiff.Height, DefaultUnits, REXInterfaceType.WPF);
                    sp.trapezoidStiff.length = un.Base(m_pinnedREX.TrapezoidStiff.Length, DefaultUnits, REXInterfaceType.WPF);
                    sp.trapezoidStiff.thick = un.Base(m_pinnedREX.TrapezoidStiff.Thick, DefaultUnits, REXInterfaceType.WPF);
                    int tsType = (int)m_pinnedREX.TrapezoidStiff.Type;
                    tsType--;
                    sp.trapezoidStiff.subType = (Data.StiffParams.SubTypes)tsType;
                    sp.trapezoidStiff.width = un.Base(m_pinnedREX.TrapezoidStiff.Width, DefaultUnits, REXInterfaceType.WPF);
                    sp.trapezoidStiff.cutHorizontal = un.Base(m_pinnedREX.TrapezoidStiff.CutHorizontal, DefaultUnits, REXInterfaceType.WPF);
                    sp.trapezoidStiff.cutVertical = un.Base(m_pinnedREX.TrapezoidStiff.CutVertical, DefaultUnits, REXInterfaceType.WPF);
                }
            }

            // Pinned joints under EURO or CM66, or with any completion, keep the values as read.
            // The remap below covers exactly the cases SetStiffenersData remaps, now run in
            // reverse.
            bool isEuroOrCM66 = m_codeNumber == JointCodeNumber.EURO || m_codeNumber == JointCodeNumber.CM66;
            if (m_type == JointKind.Pinned && (isEuroOrCM66 || (int)ThisData.BaseStiffTypes.pinnCompl != 0))
            {
                return;
            }

            // A host SimpleStiff on a section other than O may stand for a trapezoid. That always
            // applies on R sections, and under EURO/CM66 when its subtype is above 0, which the
            // write-side shift produces.
            if (d.BaseStiffTypes.stiffType == Data.BaseStiffTypesParams.StiffTypes.simple
                && d.SectionShapeType.sectionShapeType != Data.SectionShapeTypeParams.SectionShapeType.O)
            {
                if (d.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R
                    || (isEuroOrCM66 ? (int)d.Stiffeners.simpleStiff.subType > 0 : false))
                {
                    // The simple values are copied into the trapezoid set first, so the trapezoid
                    // fields hold what the host stored as a simple stiffener.
                    sp.trapezoidStiff.subType = sp.simpleStiff.subType;
                    sp.trapezoidStiff.length = sp.simpleStiff.length;
                    sp.trapezoidStiff.height = sp.simpleStiff.height;
                    sp.trapezoidStiff.width = sp.simpleStiff.width;
                    sp.trapezoidStiff.thick = sp.simpleStiff.thick;
                    sp.trapezoidStiff.cutVertical = sp.simpleStiff.cutVertical;
                    sp.trapezoidStiff.cutHorizontal = sp.simpleStiff.cutHorizontal;

                    if (d.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
                    {
                        // On R sections, Variant1 and Variant2 mean a trapezoid was stored, so
                        // stiffType becomes trapezoid with its subtype one lower. Variant3 is
                        // lowered by two, matching the two-step raise that SetStiffenersData
                        // applies to Variant1.
                        if (sp.simpleStiff.subType == Data.StiffParams.SubTypes.Variant1 || sp.simpleStiff.subType == Data.StiffParams.SubTypes.Variant2)
                        {
                            d.BaseStiffTypes.stiffType = Data.BaseStiffTypesParams.StiffTypes.trapezoid;
                            sp.trapezoidStiff.subType -= 1;
                        }
                        else if (sp.simpleStiff.subType == Data.StiffParams.SubTypes.Variant3)
                        {
                            sp.simpleStiff.subType -= 2;
                        }
                    }
                    else
                    {
                        // For other sections (EURO/CM66 only, given the condition above), the
                        // stiffener is reported as trapezoid with the one-step shift removed. A
                        // host simple type read as subtype S+1 yields trapezoid subtype S.
                        d.BaseStiffTypes.stiffType = Data.BaseStiffTypesParams.StiffTypes.trapezoid;
                        sp.trapezoidStiff.subType -= 1;
                    }
                }
            }
        }

        private void ReadAnchorData(ref Data.AnchorParams ap)
        {
            REXUnits un = ThisExtension.Units;
            RobotOM.IRJointAnchorType anchorType;
            RobotOM.IRJointFootBoltsArrangement arr;
            RobotOM.IRJointAnchorPlateType apType;
            JointCodeNumber jointCode = m_codeNumber;

            if (m_type == JointKind.Fixed)
            {
                anchorType = m_fixedREX.Anchor.Type;
                ap.Tigle.L1 = un.Base(m_fixedREX.Anchor.Tige.Length1, DefaultUnits, REXInterfaceType.WPF);
                ap.Tigle.L2 = un.Base(m_fixedREX.Anchor.Tige.Length2, DefaultUnits, REXInterfaceType.WPF);
                ap.Tigle.L3 = un.Base(m_fixedREX.Anchor.Tige.Length3, DefaultUnits, REXInterfaceType.WPF);
                ap.Tigle.L4 = un.Base(m_fixedREX.Anchor.Tige.Length4, DefaultUnits, REXInterfaceType.WPF);

                // When no anchor plate exists, the data gets fixed default sizes instead of host
                // values, and the plate type is left as it was. An unlisted host plate type also
                // leaves the type unchanged.
                if (m_fixedREX.Anchor.AnchorPlate.Exist > 0)
                {
                    ap.AnchorPlate.exist = true;

                    apType = m_fixedREX.Anchor.AnchorPlate.Type;
                    switch (apType)
                    {
                        case RobotOM.IRJointAnchorPlateType.AnchorPlateType_Rect:
                            {
                                ap.AnchorPlate.type = Data.AnchorPlateParams.AnchorPlateType.rect;
                            }
                            break;
                        case RobotOM.IRJointAnchorPlateType.AnchorPlateType_Pipe:
                            {
                                ap.AnchorPlate.type = Data.AnchorPlateParams.AnchorPlateType.tube;
                            }
                            break;
                    }

                    ap.AnchorPlate.length = un.Base(m_fixedREX.Anchor.AnchorPlate.Length, DefaultUnits, REXInterfaceType.WPF);
                    ap.AnchorPlate.width = un.Base(m_fixedREX.Anchor.AnchorPlate.Width, DefaultUnits, REXInterfaceType.WPF);
                    ap.AnchorPlate.thick = un.Base(m_fixedREX.Anchor.AnchorPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                }
                else
                {
                    ap.AnchorPlate.exist = false;
                    ap.AnchorPlate.length = ap.AnchorPlate.width = 0.1;
                    ap.AnchorPlate.thick = 0.01;
                }

                // The anchor plate material is read whether or not the plate exists, matching
                // SetAnchorData, which always writes it.
                ap.AnchorPlate.materialName = m_fixedREX.Anchor.AnchorPlate.Material;
                ap.Washer.length = un.Base(m_fixedREX.Washer.Length, DefaultUnits, REXInterfaceType.WPF);
                ap.Washer.width = un.Base(m_fixedREX.Washer.Width, DefaultUnits, REXInterfaceType.WPF);
                ap.Washer.thick = un.Base(m_fixedREX.Washer.Thick, DefaultUnits, REXInterfaceType.WPF);
                switch (jointCode)
                {
                    case JointCodeNumber.CM66:
                    case JointCodeNumber.EURO:
                    case JointCodeNumber.EURO2004_POL:
                    case JointCodeNumber.EURO2004:
                    case JointCodeNumber.EURO2004_FRA:
                        ap.Bolts.className = m_fixedREX.Anchor.Bolts.ClassName;
                        break;
                    case JointCodeNumber.PN03200:
                        ap.Bolts.materialName = m_fixedREX.Anchor.Bolts.MaterialName;
                        break;
                    case JointCodeNumber.UNKNOWN: break;
                }
                ap.Bolts.diameterName = m_fixedREX.Anchor.Bolts.DiameterName;
                ap.Bolts.cols = m_fixedREX.Anchor.Bolts.Cols;
                ap.Bolts.rows = m_fixedREX.Anchor.Bolts.Rows;
                ap.Bolts.spacingH = un.Base(m_fixedREX.Anchor.Bolts.SpacingH, DefaultUnits, REXInterfaceType.WPF);
                // Halves the host spacing for the EURO2004 variants, reversing the doubling in
                // SetAnchorData.
                if (m_codeNumber == JointCodeNumber.EURO2004_POL ||
                    m_codeNumber == JointCodeNumber.EURO2004_FRA ||
                    m_codeNumber == JointCodeNumber.EURO2004)
                {
                    ap.Bolts.spacingH /= 2.0;
                }
                ap.Bolts.spacingV = un.Base(m_fixedREX.Anchor.Bolts.SpacingV, DefaultUnits, REXInterfaceType.WPF);
                // Diameter is copied without unit conversion, and area is converted with
                // Length_cm_N instead of DefaultUnits. SetAnchorData writes neither back.
                ap.Bolts.diameter = m_fixedREX.Anchor.Bolts.Diameter;
                ap.Bolts.distance = un.Base(m_fixedREX.Anchor.Bolts.Distance, DefaultUnits, REXInterfaceType.WPF);
                ap.Bolts.friction = un.Base(m_fixedREX.Anchor.Bolts.Friction, DefaultUnits, REXInterfaceType.WPF);
                ap.Bolts.area = un.Base(m_fixedREX.Anchor.Bolts.Area, REXUnits.EnumUnits.Length_cm_N, REXInterfaceType.WPF);
            }
            else
            {
                anchorType = m_pinnedREX.Anchor.Type;
                ap.Tigle.L1 = un.Base(m_pinnedREX.Anchor.Tige.Length1, DefaultUnits, REXInterfaceType.WPF);
                ap.Tigle.L2 = un.Base(m_pinnedREX.Anchor.Tige.Length2, DefaultUnits, REXInterfaceType.WPF);
                ap.Tigle.L3 = un.Base(m_pinnedREX.Anchor.Tige.Length3, DefaultUnits, REXInterfaceType.WPF);
                ap.Tigle.L4 = un.Base(m_pinnedREX.Anchor.Tige.Length4, DefaultUnits, REXInterfaceType.WPF);

                if (m_pinnedREX.Anchor.AnchorPlate.Exist > 0)
                {
                    ap.AnchorPlate.exist = true;
                    switch (m_pinnedREX.Anchor.AnchorPlate.Type)
                    {
                        case RobotOM.IRJointAnchorPlateType.AnchorPlateType_Rect:
                            {
                                ap.AnchorPlate.type = Data.AnchorPlateParams.AnchorPlateType.rect;
                            }
                            break;
                        case RobotOM.IRJointAnchorPlateType.AnchorPlateType_Pipe:
                            {
                                ap.AnchorPlate.type = Data.AnchorPlateParams.AnchorPlateType.tube;
                            }
                            break;
                    }

                    ap.AnchorPlate.length = un.Base(m_pinnedREX.Anchor.AnchorPlate.Length, DefaultUnits, REXInterfaceType.WPF);
                    ap.AnchorPlate.width = un.Base(m_pinnedREX.Anchor.AnchorPlate.Width, DefaultUnits, REXInterfaceType.WPF);
                    ap.AnchorPlate.thick = un.Base(m_pinnedREX.Anchor.AnchorPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                }
                else
                {
                    ap.AnchorPlate.exist = false;
                    ap.AnchorPlate.length = ap.AnchorPlate.width = 0.1;
                    ap.AnchorPlate.thick = 0.01;
                }

                ap.AnchorPlate.materialName = m_pinnedREX.Anchor.AnchorPlate.Material;
                ap.Washer.length = un.Base(m_pinnedREX.Washer.Length, DefaultUnits, REXInterfaceType.WPF);
                ap.Washer.width = un.Base(m_pinnedREX.Washer.Width, DefaultUnits, REXInterfaceType.WPF);
                ap.Washer.thick = un.Base(m_pinnedREX.Washer.Thick, DefaultUnits, REXInterfaceType.WPF);

                ap.Bolts.diameterName = m_pinnedREX.Anchor.Bolts.DiameterName;
                // Mirrors SetAnchorData: CM66 and EURO report one column and two rows whatever
                // counts the host holds.
                switch (m_codeNumber)
                {
                    case JointCodeNumber.CM66:
                    case JointCodeNumber.EURO:
                        {
                            ap.Bolts.className = m_pinnedREX.Anchor.Bolts.ClassName;
                            ap.Bolts.cols = 1;
                            ap.Bolts.rows = 2;
                        }
                        break;
                    case JointCodeNumber.EURO2004_POL:
                    case JointCodeNumber.EURO2004:
                    case JointCodeNumber.EURO2004_FRA:
                        {
                            ap.Bolts.className = m_pinnedREX.Anchor.Bolts.ClassName;
                            ap.Bolts.cols = m_pinnedREX.Anchor.Bolts.Cols;
                            ap.Bolts.rows = m_pinnedREX.Anchor.Bolts.Rows;
                        }
                        break;
                    case JointCodeNumber.PN03200:
                        {
                            ap.Bolts.materialName = m_pinnedREX.Anchor.Bolts.MaterialName;
                            ap.Bolts.cols = m_pinnedREX.Anchor.Bolts.Cols;
                            ap.Bolts.rows = m_pinnedREX.Anchor.Bolts.Rows;
                        }
                        break;
                    case JointCodeNumber.UNKNOWN: break;
                }

                ap.Bolts.spacingH = un.Base(m_pinnedREX.Anchor.Bolts.SpacingH, DefaultUnits, REXInterfaceType.WPF);
                ap.Bolts.spacingV = un.Base(m_pinnedREX.Anchor.Bolts.SpacingV, DefaultUnits, REXInterfaceType.WPF);
                ap.Bolts.diameter = m_pinnedREX.Anchor.Bolts.Diameter;
                ap.Bolts.distance = un.Base(m_pinnedREX.Anchor.Bolts.Distance, DefaultUnits, REXInterfaceType.WPF);
                ap.Bolts.friction = un.Base(m_pinnedREX.Anchor.Bolts.Friction, DefaultUnits, REXInterfaceType.WPF);
                ap.Bolts.area = un.Base(m_pinnedREX.Anchor.Bolts.Area, REXUnits.EnumUnits.Length_cm_N, REXInterfaceType.WPF);

                arr = m_pinnedREX.Anchor.Bolts.Arrangement;
                switch (arr)
                {
                    case RobotOM.IRJointFootBoltsArrangement.FootBoltsArrangement_Horiz: { ap.Bolts.arrangement = Data.FootBoltsParams.BoltsArrangement.TwoHorizontal; } break;
                    case RobotOM.IRJointFootBoltsArrangement.FootBoltsArrangement_Vert: { ap.Bolts.arrangement = Data.FootBoltsParams.BoltsArrangement.TwoVertical; } break;
                    case RobotOM.IRJointFootBoltsArrangement.FootBoltsArrangement_Both:
                    default: { ap.Bolts.arrangement = Data.FootBoltsParams.BoltsArrangement.FourCombined; } break;
                }
            }

            //converting
            switch (anchorType)
            {
                // The anchor type is converted last, from whichever joint's value was captured
                // above. Unlisted host types become pin.
                case RobotOM.IRJointAnchorType.AnchorType_Anchor: { ap.Type = Data.AnchorParams.AnchorType.plate; } break;
                case RobotOM.IRJointAnchorType.AnchorType_None: { ap.Type = Data.AnchorParams.AnchorType.simple; } break;
                case RobotOM.IRJointAnchorType.AnchorType_Rod: { ap.Type = Data.AnchorParams.AnchorType.rod; } break;
                case RobotOM.IRJointAnchorType.AnchorType_RoundWeld: { ap.Type = Data.AnchorParams.AnchorType.pin; } break;
                default: { ap.Type = Data.AnchorParams.AnchorType.pin; } break;
            }
        }

        private void ReadBearingData(ref Data.BearingParams bp)
        {
            // Reads bearing data only for pinned joints with an existing bearing. Both bearing
            // materials are taken from the foot plate material, so ReadPlatesData must have run
            // first.
            if (m_type == JointKind.Pinned && m_pinnedREX.Bearing.Exist > 0)
            {
                REXUnits un = ThisExtension.Units;
                bp.length = un.Base(m_pinnedREX.Bearing.Length, DefaultUnits, REXInterfaceType.WPF);
                bp.width = un.Base(m_pinnedREX.Bearing.Width, DefaultUnits, REXInterfaceType.WPF);
                bp.thick = un.Base(m_pinnedREX.Bearing.Thick, DefaultUnits, REXInterfaceType.WPF);
                bp.materialName = ThisData.Plates.Down.materialName;
                bp.Plate.length = un.Base(m_pinnedREX.BearingPlate.Length, DefaultUnits, REXInterfaceType.WPF);
                bp.Plate.width = un.Base(m_pinnedREX.BearingPlate.Width, DefaultUnits, REXInterfaceType.WPF);
                bp.Plate.thick = un.Base(m_pinnedREX.BearingPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                bp.Plate.materialName = ThisData.Plates.Down.materialName;
                bp.limitBearingThick = un.Base(m_pinnedREX.BearingPlate.ThickBearingBar, DefaultUnits, REXInterfaceType.WPF);
            }
        }

        private void ReadWedgeData(ref Data.WedgeParams wp)
        {
            REXUnits un = ThisExtension.Units;
            if (m_type == JointKind.Fixed)
            {
                wp.length = un.Base(m_fixedREX.Wedge.Length, DefaultUnits, REXInterfaceType.WPF);
                // The host has no separate wedge height here, so height takes the wedge width.
                wp.width = wp.height = un.Base(m_fixedREX.Wedge.Width, DefaultUnits, REXInterfaceType.WPF);
                wp.thick = un.Base(m_fixedREX.Wedge.Thick, DefaultUnits, REXInterfaceType.WPF);

                // None maps to no. The three profile types set profType plus type prof, with
                // section and material. X reads only the material. An unlisted host type leaves
                // wp.type unchanged.
                switch (m_fixedREX.Wedge.Type)
                {
                    case RobotOM.IRJointWedgeType.WedgeType_None:
                        {
                            wp.type = Data.WedgeParams.Types.no;
                        }
                        break;
                    case RobotOM.IRJointWedgeType.WedgeType_I:
                    case RobotOM.IRJointWedgeType.WedgeType_L:
                    case RobotOM.IRJointWedgeType.WedgeType_T:
                        {
                            switch (m_fixedREX.Wedge.Type)
                            {
                                case RobotOM.IRJointWedgeType.WedgeType_I: { wp.profType = Data.WedgeParams.ProfTypes.prof_I; } break;
                                case RobotOM.IRJointWedgeType.WedgeType_L: { wp.profType = Data.WedgeParams.ProfTypes.prof_L; } break;
                                case RobotOM.IRJointWedgeType.WedgeType_T: { wp.profType = Data.WedgeParams.ProfTypes.prof_T; } break;
                            }

                            wp.type = Data.WedgeParams.Types.prof;
                            wp.section.name = m_fixedREX.Wedge.Profile.Section;
                            wp.section.materialName = m_fixedREX.Wedge.Profile.Material;
                        }
                        break;
                    case RobotOM.IRJointWedgeType.WedgeType_X:
                        {
                            wp.type = Data.WedgeParams.Types.x;
                            wp.section.materialName = m_fixedREX.Wedge.XTypeMaterial;
                        }
                        break;
                }
            }
            else
            {
                wp.length = un.Base(m_pinnedREX.Wedge.Length, DefaultUnits, REXInterfaceType.WPF);
                wp.width = wp.height = un.Base(m_pinnedREX.Wedge.Width, DefaultUnits, REXInterfaceType.WPF);
                wp.thick = un.Base(m_pinnedREX.Wedge.Thick, DefaultUnits, REXInterfaceType.WPF);
                switch (m_pinnedREX.Wedge.Type)
                {
                    case RobotOM.IRJointWedgeType.WedgeType_None:
                        {
                            wp.type = Data.WedgeParams.Types.no;
                        }
                        break;
                    case RobotOM.IRJointWedgeType.WedgeType_I:
                    case RobotOM.IRJointWedgeType.WedgeType_L:
                    case RobotOM.IRJointWedgeType.WedgeType_T:
                        {
                            switch (m_pinnedREX.Wedge.Type)
                            {
                                case RobotOM.IRJointWedgeType.WedgeType_I: { wp.profType = Data.WedgeParams.ProfTypes.prof_I; } break;
                                case RobotOM.IRJointWedgeType.WedgeType_L: { wp.profType = Data.WedgeParams.ProfTypes.prof_L; } break;
                                case RobotOM.IRJointWedgeType.WedgeType_T: { wp.profType = Data.WedgeParams.ProfTypes.prof_T; } break;
                            }

                            wp.type = Data.WedgeParams.Types.prof;
                            wp.section.name = m_pinnedREX.Wedge.Profile.Section;
                            wp.section.materialName = m_pinnedREX.Wedge.Profile.Material;
                        }
                        break;
                    case RobotOM.IRJointWedgeType.WedgeType_X:
                        {
                            wp.type = Data.WedgeParams.Types.x;
                            wp.section.materialName = m_pinnedREX.Wedge.XTypeMaterial;
                        }
                        break;
                }
            }
        }

        private void ReadWeldsData(ref Data.WeldsParams wp)
        {
            REXUnits un = ThisExtension.Units;
            if (m_type == JointKind.Fixed)
            {
                wp.aPlate = un.Base(m_fixedREX.Welds.FootPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aWedge = un.Base(m_fixedREX.Welds.Wedge.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aStiff = un.Base(m_fixedREX.Welds.Stiff.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aPlates = un.Base(m_fixedREX.Welds.Washer.Thick, DefaultUnits, REXInterfaceType.WPF);
            }
            else
            {
                wp.aPlate = un.Base(m_pinnedREX.Welds.FootPlate.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aWedge = un.Base(m_pinnedREX.Welds.Wedge.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aStiff = un.Base(m_pinnedREX.Welds.Stiff.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aBearn = un.Base(m_pinnedREX.Welds.Bearing.Thick, DefaultUnits, REXInterfaceType.WPF);
                wp.aPlates = un.Base(m_pinnedREX.Welds.Washer.Thick, DefaultUnits, REXInterfaceType.WPF);
            }
            // Decodes the sign set by SetWeldsData. A positive value means the weld is on; zero or
            // negative means off, with a negative made positive. A stored 0 therefore reads back
            // as off, even if isPlatesWeld was true when it was written.
            if (wp.aPlates > 0.0) wp.isPlatesWeld = true;
            else
            {
                if (wp.aPlates < 0.0) wp.aPlates *= -1.0;
                wp.isPlatesWeld = false;
            }
        }

        private void ReadFootData(ref Data.FootParams fp)
        {
            REXUnits un = ThisExtension.Units;
            if (m_type == JointKind.Fixed)
            {
                fp.height = un.Base(m_fixedREX.Foundation.Height, DefaultUnits, REXInterfaceType.WPF);
                fp.length = un.Base(m_fixedREX.Foundation.Length, DefaultUnits, REXInterfaceType.WPF);
                fp.width = un.Base(m_fixedREX.Foundation.Width, DefaultUnits, REXInterfaceType.WPF);
                fp.tg = un.Base(m_fixedREX.Foundation.Tg, DefaultUnits, REXInterfaceType.WPF);
                fp.materialName = m_fixedREX.Foundation.Material;
            }
            else
            {
                fp.height = un.Base(m_pinnedREX.Foundation.Height, DefaultUnits, REXInterfaceType.WPF);
                fp.length = un.Base(m_pinnedREX.Foundation.Length, DefaultUnits, REXInterfaceType.WPF);
                fp.width = un.Base(m_pinnedREX.Foundation.Width, DefaultUnits, REXInterfaceType.WPF);
                fp.tg = un.Base(m_pinnedREX.Foundation.Tg, DefaultUnits, REXInterfaceType.WPF);
                fp.materialName = m_pinnedREX.Foundation.Material;
            }
        }

        private void ReadAnglesData(ref Data.AnglesParams ap)
        {
            REXUnits un = ThisExtension.Units;
            if (m_type == JointKind.Pinned)
            {
                // Empty or zero host values are replaced by defaults: length 0.15 (used without
                // unit conversion), section "CAE 100x10" and material "STEEL". The other fields
                // are copied as stored.
                ap.l = m_pinnedREX.Square.Length == 0.0 ? 0.15 : un.Base(m_pinnedREX.Square.Length, DefaultUnits, REXInterfaceType.WPF);
                ap.section.name = (m_pinnedREX.Square.Profile.Section == "") ? "CAE 100x10" : m_pinnedREX.Square.Profile.Section;
                ap.section.materialName = (m_pinnedREX.Square.Profile.Material == "") ? "STEEL" : m_pinnedREX.Square.Profile.Material;
                ap.diam = m_pinnedREX.Square.DiameterName;
                ap.className = m_pinnedREX.Square.ClassName;
                ap.n = m_pinnedREX.Square.Number;
                ap.a = m_pinnedREX.Square.Distance;
                ap.e = m_pinnedREX.Square.Spacing;
            }
        }

        private bool LoadGlobal()
        {
            // Both the code number and the code name come from the host's active steel joint code,
            // so they always describe the same code after this call.
            m_codeNumber = (JointCodeNumber)m_robApp.Project.Preferences.GetActiveCodeNumber(RobotOM.IRobotCodeType.IRobotCodeConnectionSteelJoint);
            m_codeName = m_robApp.Project.Preferences.GetActiveCode(RobotOM.IRobotCodeType.IRobotCodeConnectionSteelJoint);
            // Info and connection are both requested with index -1. A null info ends the load with
            // false and leaves the previously assigned joint objects untouched.
            m_j_info = m_robApp.Project.Connections.GetInfo(-1);
            if (null != m_j_info)
            {
                RobotOM.IRJointConnection rex = m_robApp.Project.Connections.Get(-1);
                return AssignConnection(rex);
            }
            return false;
        }

        /// <summary>
        /// Evaluates the connection and assigns the fixed or pinned column base variable.
        /// </summary>
        /// <param name="conn">The joint connection.</param>
        /// <returns></returns>
        private bool AssignConnection(RobotOM.IRJointConnection conn)
        {
            // Keeps the joint only when the info type is a column base and the object casts to the
            // matching class. m_type is set before the cast, so a failed cast still changes m_type
            // while the joint field stays null. SetConnection and SetToRobot check for exactly
            // that combination and return false.
            if (null == conn) return false;

            switch (m_j_info.Type)
            {
                case RobotOM.IRJointConnectionType.JointT_Column_PinnedColumnBase:
                    {
                        // The cast uses as, so a connection object of another class yields null
                        // here rather than an exception.
                        m_type = JointKind.Pinned;
                        m_pinnedREX = conn as RobotOM.RJointPinnedColumnBase;
                        if (null == m_pinnedREX) return false;
                    }
                    break;
                case RobotOM.IRJointConnectionType.JointT_Column_FixedColumnBase:
                    {
                        m_type = JointKind.Fixed;
                        m_fixedREX = conn as RobotOM.RJointFixedColumnBase;
                        if (null == m_fixedREX) return false;
                    }
                    break;
                default: return false;
            }
            return true;
        }

        /// <summary>
        /// Sets data to the UI form.
        /// </summary>
        private bool SetConnection()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            // Stored extension parameters are loaded from the host first, and only when the joint
            // already carries this extension's entry. This needs m_j_info to be non-null.
            if (HasExtensionParameters())
                ((REXParametersControl2<RobotOM.RobotApplication, int>)ThisExtension.Robot.Parameters).LoadFromHost(m_j_info.UniqueId);
            // The code is recorded before the null checks, so data.Global.code is updated even
            // when the method then returns false.
            data.Global.code = m_codeNumber;
            if (m_type == JointKind.Fixed && m_fixedREX == null) return false;
            if (m_type == JointKind.Pinned && m_pinnedREX == null) return false;

            switch (m_type)
            {
                case JointKind.Fixed: data.Global.columnBaseType = Data.ColumnBaseType.FIXED; break;
                case JointKind.Pinned: data.Global.columnBaseType = Data.ColumnBaseType.PINNED; break;
                default: break;
            }

            // The column section is read first because MapSectionShape and the stiffener readers
            // below depend on data.Column and the shape derived from it.
            RobotDataManagers.ReadSectionData(
                m_j_info.Node,
                GetBaseProfile(),
                ref data.Column,
                m_robApp,
                ThisExtension.Units,
                m_j_info.DefType
                );
            data.SectionShapeType.sectionShapeType = MapSectionShape(data.Column.shapeType);

            // The order matters. ReadStiffenersData needs BaseStiffTypes and may change stiffType,
            // and ReadBearingData copies the foot plate material that ReadPlatesData sets.
            ReadBaseData(ref data.BaseStiffTypes);
            ReadPlatesData(ref data.Plates);
            ReadStiffenersData(ref data.Stiffeners);
            ReadAnchorData(ref data.Anchors);
            ReadBearingData(ref data.Bearing);
            ReadWedgeData(ref data.Wedge);
            ReadWeldsData(ref data.Welds);
            ReadFootData(ref data.Foot);

            if (m_type == JointKind.Pinned)
            {
                // Bolt lists are reloaded here only for pinned joints. CreateConnectionOnSelection
                // and ReadConnectionFromSelection also call LoadBoltClasses before SetConnection,
                // for both kinds.
                LoadBoltClasses(); //bolts
                ReadAnglesData(ref data.Angles);
            }

            // Exactly one code-specific block is read. UNKNOWN, and any code not listed, read
            // none.
            switch (m_codeNumber)
            {
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_FRA: ReadEC3Params(); break;
                case JointCodeNumber.CM66:
                case JointCodeNumber.EURO: ReadCM66Params(); break;
                case JointCodeNumber.PN03200: ReadPN90Params(); break;
                case JointCodeNumber.UNKNOWN: break;
            }

            return true;
        }

        private bool SetToRobot(bool need_msg)
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            // Returns false only when the joint object for m_type is missing. All other paths
            // return true, including a null m_j_info, in which case nothing is committed.
            if (m_type == JointKind.Fixed && m_fixedREX == null) return false;
            if (m_type == JointKind.Pinned && m_pinnedREX == null) return false;

            //sets material of profile
            if (null != m_j_info && m_j_info.DefType == RobotOM.IRJointConnectionDefType.JointDefType_SectionProfile)
            {
                // The column material is written only for joints defined on a section profile;
                // joints defined on bars skip it.
                if (m_type == JointKind.Fixed)
                    m_fixedREX.Profile.Material = data.Column.materialName;
                else
                    m_pinnedREX.Profile.Material = data.Column.materialName;
            }

            // The same ordering rule as when reading: SetBaseStiffTypes sets UpperPlate.Exist
            // before SetPlatesData tests it, and the stiffener remap uses the data's stiffType and
            // section shape.
            SetBaseStiffTypes(data.BaseStiffTypes); //basePlate.Setup stiffness types
            SetPlatesData(data.Plates); //sets plates on base
            SetStiffenersData(data.Stiffeners); //sets stiffeners
            SetAnchorData(data.Anchors); //sets anchors type
            SetBearingData(data.Bearing); //sets Bearing part for pin-joint
            SetWedgeData(data.Wedge); //sets AuxialPart part
            SetWeldsData(data.Welds); //sets weld sections
            SetFootData(data.Foot); //sets foundation
            if (m_type == JointKind.Pinned)
            {
                SetAnglesData(data.Angles); //sets angles
            }
            switch (m_codeNumber)
            {
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_FRA: SetEC3Params(); break;
                case JointCodeNumber.CM66:
                case JointCodeNumber.EURO: SetCM66Params(); break;
                case JointCodeNumber.PN03200: SetPN90Params(); break;
                case JointCodeNumber.UNKNOWN: break;
            }
            if (null != m_j_info)
            {
                // With messages on, a change reported by the no-name joint helper replaces
                // m_j_info with that helper's joint info before the commit.
                if (need_msg && ext.Column.GetJointNoName().WasChanged)
                {
                    m_j_info = ext.Column.GetJointNoName().JointInfo;
                }
                // m_is_loaded is cleared while the joint is committed. A RASS:Refresh notification
                // raised during the commit is then skipped by OnCommand instead of reloading while
                // the write is still in progress.
                m_is_loaded = false;
                if (m_type == JointKind.Fixed)
                    m_fixedREX.SetToRobot(m_j_info);
                else
                    m_pinnedREX.SetToRobot(m_j_info);
                m_is_loaded = true;
                // After the commit, the interactive path saves parameters only when the joint
                // already has them and re-reads the info with -1. Execute's path re-reads the info
                // by number and saves parameters unconditionally.
                if (need_msg)
                {
                    if (HasExtensionParameters())
                        ((REXParametersControl2<RobotOM.RobotApplication, int>)ThisExtension.Robot.Parameters).SaveToHost(m_j_info.UniqueId);
                    m_j_info = m_robApp.Project.Connections.GetInfo(-1);
                }
                else
                {
                    m_j_info = m_robApp.Project.Connections.GetInfo(m_j_info.Number);
                    ((REXParametersControl2<RobotOM.RobotApplication, int>)ThisExtension.Robot.Parameters).SaveToHost(m_j_info.UniqueId);
                }
            }
            return true;
        }

        private bool ReadEC3Params()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            int isSway;
            // Host integer flags above zero mean a sway frame and cracked concrete. The column
            // length, grout and beta coefficients are copied without unit conversion.
            if (m_type == JointKind.Fixed)
            {
                isSway = m_fixedREX.IsSwayFrame;
                data.EC32Params.columnLength = m_fixedREX.ColumnLength;
                data.EC32Params.charactResist = m_fixedREX.Foundation.GroutLayer_fckg;
                data.EC32Params.frictionCoeff = m_fixedREX.Foundation.GroutLayer_cfd;
                data.EC32Params.betaCoeff = m_fixedREX.BetaCoeff;
            }
            else
            {
                isSway = m_pinnedREX.IsSwayFrame;
                data.EC32Params.columnLength = m_pinnedREX.ColumnLength;
                data.EC32Params.charactResist = m_pinnedREX.Foundation.GroutLayer_fckg;
                data.EC32Params.frictionCoeff = m_pinnedREX.Foundation.GroutLayer_cfd;
                data.EC32Params.betaCoeff = m_pinnedREX.BetaCoeff;
            }
            if (isSway > 0)
                data.EC32Params.frameType = Data.ParamsEC32.FrameTypes.sway;
            else
                data.EC32Params.frameType = Data.ParamsEC32.FrameTypes.noSway;

            int isCracked;
            if (m_type == JointKind.Fixed)
                isCracked = m_fixedREX.Foundation.IsCracked;
            else
                isCracked = m_pinnedREX.Foundation.IsCracked;
            if (isCracked > 0)
                data.EC32Params.concreteType = Data.ParamsEC32.ConcreteTypes.cracked;
            else
                data.EC32Params.concreteType = Data.ParamsEC32.ConcreteTypes.noCracked;

            return true;
        }

        private bool SetEC3Params()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            // Any frame type other than noSway is sent as sway (1), and only cracked is sent as 1
            // for concrete. The coefficients go back unconverted, matching ReadEC3Params.
            int isSway = data.EC32Params.frameType == Data.ParamsEC32.FrameTypes.noSway ? 0 : 1;
            if (m_type == JointKind.Fixed)
                m_fixedREX.IsSwayFrame = isSway;
            else
                m_pinnedREX.IsSwayFrame = isSway;

            int isCracked = data.EC32Params.concreteType == Data.ParamsEC32.ConcreteTypes.cracked ? 1 : 0;
            if (m_type == JointKind.Fixed)
            {
                m_fixedREX.Foundation.IsCracked = isCracked;
                m_fixedREX.ColumnLength = data.EC32Params.columnLength; //ColumnLength
                m_fixedREX.Foundation.GroutLayer_fckg = data.EC32Params.charactResist; //GroutLayerfck
                m_fixedREX.Foundation.GroutLayer_cfd = data.EC32Params.frictionCoeff; //GroutLayercfd
                m_fixedREX.BetaCoeff = data.EC32Params.betaCoeff; //Beta
            }
            else
            {
                m_pinnedREX.Foundation.IsCracked = isCracked;
                m_pinnedREX.ColumnLength = data.EC32Params.columnLength;
                m_pinnedREX.Foundation.GroutLayer_fckg = data.EC32Params.charactResist;
                m_pinnedREX.Foundation.GroutLayer_cfd = data.EC32Params.frictionCoeff;
                m_pinnedREX.BetaCoeff = data.EC32Params.betaCoeff;
            }

            return true;
        }

        private bool ReadCM66Params()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            RobotOM.RJointCoeffPunchingMethodType method;
            if (m_type == JointKind.Fixed)
                method = m_fixedREX.Foundation.CoeffPunchingMethod;
            else
                method = m_pinnedREX.Foundation.CoeffPunchingMethod;

            // CM66 maps to lescouarch and BAEL to B_A_E_L. Any other host method leaves
            // coeffPunchMethod unchanged. The manual coefficient below is read even in automatic
            // mode.
            switch (method)
            {
                case RobotOM.RJointCoeffPunchingMethodType.CM66:
                    data.CM66Params.coeffPunchMethod = Data.ParamsCM66.CoeffPunchMethods.lescouarch; break;
                case RobotOM.RJointCoeffPunchingMethodType.BAEL:
                    data.CM66Params.coeffPunchMethod = Data.ParamsCM66.CoeffPunchMethods.B_A_E_L; break;
            }

            if (m_type == JointKind.Fixed)
            {
                if (m_fixedREX.Foundation.IsCoeffSteelConcreteManual > 0)
                    data.CM66Params.steelConcrCoeffType = Data.ParamsCM66.SteelConcrCoeffType.manual;
                else
                    data.CM66Params.steelConcrCoeffType = Data.ParamsCM66.SteelConcrCoeffType.auto;
                data.CM66Params.manualSteelConcrCoeff = m_fixedREX.Foundation.CoeffSteelConcreteManual;
            }
            else
            {
                if (m_pinnedREX.Foundation.IsCoeffSteelConcreteManual > 0)
                    data.CM66Params.steelConcrCoeffType = Data.ParamsCM66.SteelConcrCoeffType.manual;
                else
                    data.CM66Params.steelConcrCoeffType = Data.ParamsCM66.SteelConcrCoeffType.auto;
                data.CM66Params.manualSteelConcrCoeff = m_pinnedREX.Foundation.CoeffSteelConcreteManual;
            }

            return true;
        }

        private bool SetCM66Params()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            // Any punching method other than B_A_E_L, including an unset one, is sent as the CM66
            // method.
            RobotOM.RJointCoeffPunchingMethodType method = data.CM66Params.coeffPunchMethod == Data.ParamsCM66.CoeffPunchMethods.B_A_E_L
                ? RobotOM.RJointCoeffPunchingMethodType.BAEL
                : RobotOM.RJointCoeffPunchingMethodType.CM66;
            if (m_type == JointKind.Fixed)
                m_fixedREX.Foundation.CoeffPunchingMethod = method;
            else
                m_pinnedREX.Foundation.CoeffPunchingMethod = method;

            if (m_type == JointKind.Fixed)
            {
                // The manual coefficient is written only in manual mode. In automatic mode the
                // host keeps its last manual value, which ReadCM66Params then reads back into
                // manualSteelConcrCoeff.
                if (data.CM66Params.steelConcrCoeffType == Data.ParamsCM66.SteelConcrCoeffType.manual)
                {
                    m_fixedREX.Foundation.IsCoeffSteelConcreteManual = 1;
                    m_fixedREX.Foundation.CoeffSteelConcreteManual = data.CM66Params.manualSteelConcrCoeff;
                }
                else
                {
                    m_fixedREX.Foundation.IsCoeffSteelConcreteManual = 0;
                }
            }
            else if (data.CM66Params.steelConcrCoeffType == Data.ParamsCM66.SteelConcrCoeffType.manual)
            {
                m_pinnedREX.Foundation.IsCoeffSteelConcreteManual = 1;
                m_pinnedREX.Foundation.CoeffSteelConcreteManual = data.CM66Params.manualSteelConcrCoeff;
            }
            else
            {
                m_pinnedREX.Foundation.IsCoeffSteelConcreteManual = 0;
            }

            return true;
        }

        private bool ReadPN90Params()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            int isMilled;
            // The calculation model exists only on fixed joints. The milled end comes from
            // IsEndFrez for fixed joints and MilledEnd for pinned ones, where a value above zero
            // means frez.
            if (m_type == JointKind.Fixed)
            {
                switch (m_fixedREX.ColumnBaseCalcModel)
                {
                    case RobotOM.IRJointColumnBaseCalcModelType.Model_Plastic: { data.PN90Params.calcModel = Data.ParamsPN90.CalcModels.plastic; } break;
                    case RobotOM.IRJointColumnBaseCalcModelType.Model_Elastic: { data.PN90Params.calcModel = Data.ParamsPN90.CalcModels.elastic; } break;
                }
                isMilled = m_fixedREX.IsEndFrez;
            }
            else
            {
                isMilled = m_pinnedREX.MilledEnd;
            }

            if (isMilled > 0)
                data.PN90Params.columnEndType = Data.ParamsPN90.ColumnEndTypes.frez;
            else
                data.PN90Params.columnEndType = Data.ParamsPN90.ColumnEndTypes.noFrez;

            return true;
        }

        private bool SetPN90Params()
        {
            ColumnBaseExtension ext = (ColumnBaseExtension)ThisExtension;
            Data data = ext.ThisData;

            int isMilled = data.PN90Params.columnEndType == Data.ParamsPN90.ColumnEndTypes.frez ? 1 : 0;
            if (m_type == JointKind.Fixed)
            {
                // A calcModel outside plastic and elastic leaves the host model as it was. Pinned
                // joints receive only the milled end flag.
                switch (data.PN90Params.calcModel)
                {
                    case Data.ParamsPN90.CalcModels.plastic: { m_fixedREX.ColumnBaseCalcModel = RobotOM.IRJointColumnBaseCalcModelType.Model_Plastic; } break;
                    case Data.ParamsPN90.CalcModels.elastic: { m_fixedREX.ColumnBaseCalcModel = RobotOM.IRJointColumnBaseCalcModelType.Model_Elastic; } break;
                }
                m_fixedREX.IsEndFrez = isMilled;
            }
            else
            {
                m_pinnedREX.MilledEnd = isMilled;
            }

            return true;
        }

        /// <summary>
        /// Places the dialog at its stored location.
        /// </summary>
        public void PositionDialog()
        {
            // DialogLocation updates the stored location through ref (not centered), then the main
            // form is moved to it. GetForm must return a Windows Forms Form for the cast to
            // succeed.
            RobotLayout.DialogLocation(GetApplication(), ref ThisData.Global.Location, false);
            ((System.Windows.Forms.Form)ThisMainExtension.GetForm()).Location = new System.Drawing.Point(ThisData.Global.Location.X, ThisData.Global.Location.Y);
        }

        /// <summary>
        /// Checks whether parameters of this extension are stored on the joint.
        /// </summary>
        private bool HasExtensionParameters()
        {
            List<int> ids = new List<int>();
            // Asks the parameter store which extensions have data on this joint's unique id, and
            // returns true if any of them is named DSteelConnColumnB. This needs m_j_info to be
            // non-null. SetConnection and SetToRobot use the result to decide whether to load or
            // save parameters.
            List<string> extensions = ((REXAbstractParameters<RobotOM.RobotApplication, int>)ThisExtension.Robot.Parameters).GetExtensionsIdFromElement(m_j_info.UniqueId, ref ids);
            foreach (string name in extensions)
            {
                if (name.CompareTo("DSteelConnColumnB") == 0)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Load data to connection app.
        /// </summary>
        public override void LoadDB()
        {
            Data d = ThisData;

            // Both material lists are refreshed from the host before the base LoadDB runs, so base
            // loading sees the current lists.
            RobotDataManagers.LoadSteelMaterials(ref d.Global.availableMaterials, m_robApp);
            RobotDataManagers.LoadConcreteMaterials(ref d.Global.availableConcrets, m_robApp);

            // The first steel material becomes the default component material. With an empty list,
            // the default is an empty name.
            if (d.Global.availableMaterials.Length > 0) d.Global.defComponentMaterialName = d.Global.availableMaterials[0];
            else d.Global.defComponentMaterialName = "";

            base.LoadDB();
        }

        public override object Execute()
        {
            // Non-interactive commit (need_msg false). It returns the joint number from the info
            // that SetToRobot refreshed, or null when the joint object is missing.
            if (!SetToRobot(false))
                return null;
            return m_j_info.Number;
        }

        public override bool CreateConnectionOnSelection()
        {
            // Requires SetSelection in element mode to have placed the chosen bar in m_j_info.
            // DetectConnectionType then picks the base node and type, a new connection of that
            // type is created, and the data is loaded from it.
            if (!DetectConnectionType())
                return false;
            RobotOM.IRJointConnection conn = m_robApp.Project.Connections.Create(m_j_info.Type);
            if (AssignConnection(conn))
            {
                LoadBoltClasses();
                return SetConnection();
            }
            return false;
        }

        public override object GetConnectionData()
        {
            // Builds a new Data from ThisData and converts only that new object with the content
            // converter, leaving ThisData in its context form.
            Data data = new Data(ThisData);
            data.ConvertContent2General(ThisMainExtension.ContentConverter);
            return data;
        }

        public override void SetApplication(object application)
        {
            m_robApp = application as RobotOM.RobotApplication;
        }

        public override bool SetConnectionData(object connectionData)
        {
            // Input that is not a Data object is rejected with false. Otherwise its parameters are
            // merged into ThisData and converted to the context form, the reverse of
            // GetConnectionData.
            Data data = connectionData as Data;
            if (data != null)
            {
                ThisData.ActualizeParameters(data);
                ThisData.ConvertContent2Context(ThisMainExtension.ContentConverter);
                return true;
            }
            return false;
        }

        public override void SetSelection(object[] elements, bool isElement)
        {
            // Creates joint info on first use. In element mode, the first element becomes the only
            // bar and the node is reset to 0 for DetectConnectionType to fill. Only elements[0] is
            // ever used, and it must be a boxed int.
            if (m_j_info == null)
                m_j_info = m_robApp.Project.Connections.CreateInfo();
            if (m_j_info == null)
                return;

            if (isElement)
            {
                m_j_info.Node = 0;
                m_j_info.Elements.Clear();
                m_j_info.Elements.AddOne((int)elements[0]);
                return;
            }
            // Outside element mode, the first element is taken as an existing joint number, which
            // ReadConnectionFromSelection then looks up.
            m_j_info.Number = (int)elements[0];
        }

        public override object[] GetConnectionElements()
        {
            object[] elements = new object[1];
            // Element collections are 1-based, so Get(1) is the first bar. Only that one is
            // returned.
            elements[0] = m_j_info.Elements.Get(1);
            return elements;
        }

        public override bool ReadConnectionFromSelection()
        {
            if (m_j_info == null)
                return false;
            // Expects m_j_info.Number to have been set by SetSelection. It re-fetches the info and
            // the connection by that number, and loads the data only if the connection is a column
            // base.
            m_j_info = m_robApp.Project.Connections.GetInfo(m_j_info.Number);
            if (m_j_info == null)
                return false;
            RobotOM.IRJointConnection conn = m_robApp.Project.Connections.Get(m_j_info.Number);
            if (AssignConnection(conn))
            {
                LoadBoltClasses();
                return SetConnection();
            }
            return false;
        }

        public override void RemoveConnection()
        {
            if (m_j_info == null)
                return;
            // Deletes the joint by the number in m_j_info. Without info nothing is deleted.
            m_robApp.Project.Connections.Delete(m_j_info.Number);
        }

        public override void Reset()
        {
            // With the info dropped, the next SetSelection creates a fresh one, and null-guarded
            // methods such as RemoveConnection do nothing.
            m_j_info = null;
        }

        /// <summary>
        /// Sets the bottom node of the selected column and chooses a fixed or pinned base from its support.
        /// </summary>
        private bool DetectConnectionType()
        {
            if (m_j_info == null)
                return false;

            RobotOM.RobotStructure structure = m_robApp.Project.Structure;
            int barNumber = m_j_info.Elements.Get(1);
            // Works only when the first element names an existing bar; otherwise detection returns
            // false without changing the info.
            if (structure.Bars.Exist(barNumber) != 0)
            {
                RobotOM.RobotBar bar = structure.Bars.Get(barNumber) as RobotOM.RobotBar;
                RobotOM.RobotNode startNode = structure.Nodes.Get(bar.StartNode) as RobotOM.RobotNode;
                RobotOM.RobotNode endNode = structure.Nodes.Get(bar.EndNode) as RobotOM.RobotNode;
                // The node with the smaller Z is taken as the base. If both ends share the same Z,
                // the end node is chosen.
                if (startNode.Z < endNode.Z)
                    m_j_info.Node = startNode.Number;
                else
                    m_j_info.Node = endNode.Number;

                RobotOM.IRobotDataObject node = structure.Nodes.Get(m_j_info.Node);
                // A base node without a support label, or whose label carries no node support
                // data, cannot be classified, and detection fails.
                if (node.HasLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT) == 0)
                    return false;
                RobotOM.IRobotLabel label = node.GetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT);
                RobotOM.IRobotNodeSupportData support = label.Data as RobotOM.IRobotNodeSupportData;
                if (support == null)
                    return false;

                bool fixedRX = support.IsFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_RX) != 0;
                bool fixedRY = support.IsFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_RY) != 0;
                bool fixedRZ = support.IsFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_RZ) != 0;
                bool fixedUX = support.IsFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_UX) != 0;
                bool fixedUY = support.IsFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_UY) != 0;
                bool fixedUZ = support.IsFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_UZ) != 0;
                // Only a support fixed in all six directions yields a fixed base; any free
                // direction gives pinned. For example, UX, UY and UZ fixed with RX free becomes
                // PinnedColumn.
                if (fixedRX && fixedRY && fixedRZ && fixedUX && fixedUY && fixedUZ)
                {
                    m_j_info.Type = RobotOM.IRJointConnectionType.JointT_Column_FixedColumnBase;
                    m_j_info.Name = "FixedColumn";
                }
                else
                {
                    m_j_info.Type = RobotOM.IRJointConnectionType.JointT_Column_PinnedColumnBase;
                    m_j_info.Name = "PinnedColumn";
                }
                // The number is reset to 0 and the definition type set to bars before
                // CreateConnectionOnSelection creates the connection from this info.
                m_j_info.Number = 0;
                m_j_info.DefType = RobotOM.IRJointConnectionDefType.JointDefType_Bars;
                return true;
            }
            return false;
        }

        public override void OnCreate()
        {
            InitializeExtension();
        }

        public override void OnRun()
        {
            ApplyToRobot();
        }

        public override void OnSetData()
        {
            RefreshData();
        }

        public override object OnCommand(ref REXCommand command)
        {
            // The UserInterface query answers true only for a WPF product with an empty run
            // context, false for WPF with a run context, and null for other product types.
            if (command.Command == REXCommandType.Query && command.CommandObject.GetType().Equals(typeof(string)) && (string)command.CommandObject == "UserInterface")
            {
                if (ThisApplication.Context2.Product.Type == REXInterfaceType.WPF)
                {
                    if (ThisMainExtension.ExtensionContext.Control.RunContext == "")
                        return true;
                    return false;
                }
                return null;
            }

            if (command.Command == REXCommandType.Notify)
            {
                string name = (string)command.CommandObject;
                // Refresh is handled only after OnSetDialogs or a finished commit has set
                // m_is_loaded. It then also reapplies the code layout, the dialogs and the dialog
                // position.
                if (m_is_loaded && name == "RASS:Refresh")
                {
                    RefreshConnection();
                    ThisMainExtension.ApplyCodeParamsLayout();
                    ThisMainExtension.SetAllDialogs();
                    PositionDialog();
                }
                else if (name == "RASS:UpdateParams")
                {
                    // UpdateParams reloads the joint whatever m_is_loaded holds, and refreshes the
                    // dialogs without repositioning them.
                    RefreshConnection();
                    ThisMainExtension.SetAllDialogs();
                }
                else if (name == "RASS:CodeChanged")
                {
                    RefreshConnection();
                    // After a code change, the code parameter dialogs are rebuilt for the six
                    // known codes. Any other code returns false at once and skips them.
                    switch (ThisData.Global.code)
                    {
                        case JointCodeNumber.PN03200:
                        case JointCodeNumber.CM66:
                        case JointCodeNumber.EURO:
                        case JointCodeNumber.EURO2004_POL:
                        case JointCodeNumber.EURO2004:
                        case JointCodeNumber.EURO2004_FRA:
                            ThisMainExtension.CreateCodeParams();
                            ThisMainExtension.UpdateTitleAndDialogs();
                            ThisMainExtension.ApplyCodeParamsData();
                            ThisMainExtension.ApplyCodeParamsLayout();
                            break;
                        default:
                            return false;
                    }
                }
                else if (name == "RASS:MaterialsChanged")
                {
                    // Only the material lists are reloaded, not the joint, before the dialogs are
                    // refreshed.
                    RobotDataManagers.LoadSteelMaterials(ref ThisData.Global.availableMaterials, GetApplication());
                    RobotDataManagers.LoadConcreteMaterials(ref ThisData.Global.availableConcrets, GetApplication());
                    ThisMainExtension.SetAllDialogs();
                }
                else if (name == "RASS:UnitsChanged")
                {
                    OnPreferencesChanged();
                }
                else if (name == "RASS:UpdateJointsNoName")
                {
                    ThisMainExtension.Column.GetJointNoName().UpdateJointsNoName();
                }
            }
            return false;
        }

        public override void OnCreateLayout()
        {
            // ORs extra option bits into the layout constants, keeping the bits already set, then
            // hides the print and calculation commands.
            ThisMainExtension.Layout.ConstOptions |= 32832L;
            ThisMainExtension.UI.HideCommand("ToolStripSeparatorBPrint");
            ThisMainExtension.UI.HideCommand("ToolStripMenuItemPrint");
            ThisMainExtension.UI.HideCommand("toolStripSeparator7");
            ThisMainExtension.UI.HideCommand("MenuItemPrint");
            ThisMainExtension.UI.HideCommand("MenuItemCalculations");
            ThisMainExtension.ExtensionContext.Control.RegionalSettingsSupport = false;
        }

        public override void OnSetDialogs()
        {
            PositionDialog();
            // Setting m_is_loaded here enables OnCommand's refresh handling once the dialogs
            // exist.
            m_is_loaded = true;
        }

        public override void LocateDialog(bool centered)
        {
            RobotLayout.DialogLocation(m_robApp, ref ThisData.Global.Location, centered);
        }

        public override JointCodeNumber GetCodeNumber()
        {
            // Returns the code stored in the data by SetConnection. If a RefreshConnection fails
            // at AssignConnection, this can differ from m_codeNumber, which LoadGlobal has already
            // updated.
            return ThisData.Global.code;
        }
    }
}
