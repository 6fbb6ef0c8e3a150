/*
 * Holds every setting of a beam-to-column steel connection that is saved with the connection in
 * the model, grouped into nested serializable classes for global settings, column and beam
 * sections, brackets, bolts, plates, stiffeners, welds, three code-specific groups and stiffener
 * chamfers. Most nested classes name their members for the base serializer and read and write enum
 * or list members themselves in LoadSpecialMember/SaveSpecialMember. The rest override
 * OnLoad/OnSave and handle their parts in a fixed order. The top-level OnSave writes the groups in
 * one sequence, and OnLoad must read them back in that same sequence, using the loaded version to
 * skip members that older formats lack. ActualizeParameters takes most groups from another
 * instance. ConvertContent2General and ConvertContent2Context translate material and bolt names
 * between a context-specific form and a general content form, then fall back to the first allowed
 * entry for any name not found.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.REX.Common;
using REX.Common;
using REX.API;
using REX.API.Steel;
using REX.Common.Geometry;
using REX.Common.Robot.Tools;
using REX.Common.Steel.Connections;
using ExtensionAccessor;

namespace REX.DSteelConnB2CEP
{
    /// <summary>
    /// Объект с данными о соединении. Данные в этом объекте сохраняются вместе с соединением в модели.
    /// </summary>
    public class Data : REXConnectionData<Data>
    {
        public int GeomGroupsCount;

        /// <summary>
        /// Settings that apply to the whole connection. The copy constructor copies field by field,
        /// but availableMaterials is an array, so the copy and pattern share one array object. Only
        /// kneeType, isBolted, defComponentMaterialName, isDefComponentMaterialSet, isFromStructure
        /// and code are named for serialization; availableMaterials, CodeName, Location and Context
        /// are not in that list.
        /// </summary>
        public class GlobalParams : REXSerializableObject
        {
            /// <summary>
            /// Stored as its Int32 value, so beam2column is 0 and beam2column_continue is 1 on
            /// disk; changing these numbers would change the meaning of saved data.
            /// </summary>
            public enum Type
            {
                beam2column = 0,
                beam2column_continue = 1
            }

            /// <summary>
            /// OnSetDefaults sets beam2column_continue, and ActualizeParameters copies this value
            /// from the other instance.
            /// </summary>
            public Type kneeType;
            public bool isBolted;
            public string defComponentMaterialName;
            public bool isDefComponentMaterialSet;
            /// <summary>
            /// The list that ChekingUserDB checks component materials against; any material not
            /// found in it is replaced by its first entry, so the array must hold at least one name
            /// whenever a replacement is needed.
            /// </summary>
            public string[] availableMaterials;
            /// <summary>
            /// Unlike kneeType, this enum has an explicit default, so a new GlobalParams starts
            /// with EU3 until a load or an assignment changes it.
            /// </summary>
            public JointCodeNumber code = JointCodeNumber.EU3;
            public string CodeName = ""; // код норм в формате ContentManagers.AActiveConstants.StandardParameters.m_creatorName
            public System.Drawing.Point Location = new System.Drawing.Point(1, 1);
            public bool isFromStructure;
            public ESteelConnectionContext Context;


            public GlobalParams()
            { }

            public GlobalParams(GlobalParams pattern)
            {
                kneeType = pattern.kneeType;
                isBolted = pattern.isBolted;
                defComponentMaterialName = pattern.defComponentMaterialName;
                isDefComponentMaterialSet = pattern.isDefComponentMaterialSet;
                availableMaterials = pattern.availableMaterials;
                isFromStructure = pattern.isFromStructure;
                code = pattern.code;
                CodeName = pattern.CodeName;
                Location = new System.Drawing.Point(pattern.Location.X, pattern.Location.Y);
                Context = pattern.Context;
            }

            /// <summary>
            /// Enum members are stored as Int32, so reading casts the integer back. The cast
            /// accepts any integer, including one that matches no named value, and keeps it
            /// unchanged. Any other name returns false and is not handled here.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "kneeType":
                        kneeType = (Type)Data.ReadInt32();
                        return true;
                    case "code":
                        code = (JointCodeNumber)Data.ReadInt32();
                        return true;
                }
                return false;
            }
            /// <summary>
            /// Must treat the same names with the same 4-byte width as LoadSpecialMember. The data
            /// is read back in sequence, so a mismatch would shift every member read after it.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "kneeType":
                        Data.Write((int)kneeType);
                        return true;
                    case "code":
                        Data.Write((int)code);
                        return true;
                }
                return false;
            }
            /// <summary>
            /// No version gate applies to this list. Adding a name here would therefore also expect
            /// that member when reading data written by older versions; a new member needs a
            /// Version check like the ones in BoltsParams.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>();
                returnList.Add("kneeType");
                returnList.Add("isBolted");
                returnList.Add("defComponentMaterialName");
                returnList.Add("isDefComponentMaterialSet");
                returnList.Add("isFromStructure");
                returnList.Add("code");
                return returnList;
            }

        }

        /// <summary>
        /// A beam section and the beam angle. The copy constructor creates a new SectionParams and
        /// calls Copy on it instead of sharing pattern's section. The Section member goes through
        /// the static helpers at the end of Data, which write four section fields and then five
        /// dimensions in a fixed order.
        /// </summary>
        public class BeamParams : REXSerializableObject
        {
            public SectionParams Section;
            public double angle;

            public BeamParams()
            {
                Section = new SectionParams();
            }

            public BeamParams(BeamParams pattern)
            {
                Section = new SectionParams();
                Section.Copy(pattern.Section);
                angle = pattern.angle;
            }

            /// <summary>
            /// LoadSectionParams fills the fields of the existing Section object, passed by ref, so
            /// Section must not be null. Both constructors create it.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "Section":
                        LoadSectionParams(ref Section, ref Data, Version);
                        return true;
                }
                return false;
            }
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "Section":
                        SaveSectionParams(ref Section, ref Data, Version);
                        return true;
                }
                return false;
            }
            /// <summary>
            /// Neither name is version-gated. angle is plain data; Section is routed to the
            /// special-member handlers above.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>();
                returnList.Add("angle");
                returnList.Add("Section");
                return returnList;
            }
        }

        /// <summary>
        /// Bolt layout and the selected bolt class and diameter. diam and cls hold the names to
        /// choose from. diam_idx/cls_idx and diam_selected/cls_selected hold the current choice.
        /// diams holds the numeric diameter for each entry of diam, which
        /// ChekingUserDBusingBoltsClsDiams reads by the same index. The base constructor receives
        /// the two content keys that the conversion methods use to index ContentList.
        /// </summary>
        public class BoltsParams : REXSerializableContent
        {
            public const string contentCls = "cls";
            public const string contentDiam = "diam";

            /// <summary>
            /// Index into diam of the chosen diameter; kept in step with diam_selected by
            /// ChekingUserDBusingBoltsClsDiams.
            /// </summary>
            public int diam_idx;
            public string[] diam;
            public double diameter;
            public string diam_selected = "";
            public List<double> diams = new List<double>();
            public int cls_idx;
            public string[] cls;
            public string cls_selected;
            public int rows;
            public int cols;
            public double dist_h1;
            public bool symmetry;
            public List<double> horSpac;
            public List<double> verSpac;
            public List<double> quantityH;
            public bool equalSpac;
            public bool equalHorSpac;
            public bool boltsNumSymmetry;
            public AddBoltsParams Additional;

            /// <summary>
            /// Database name passed with the diameter in ConvertContent2General. It is saved only
            /// from format version 3 onward.
            /// </summary>
            public string DBName;

            public BoltsParams()
                : base(new string[] { contentDiam, contentCls })
            {
                diam = new string[1];
                cls = new string[1];
                horSpac = new List<double>();
                verSpac = new List<double>();
                quantityH = new List<double>();
                Additional = new AddBoltsParams();
            }

            /// <summary>
            /// Value fields are copied, but diam, cls, diams, horSpac, verSpac and quantityH are
            /// assigned by reference, so the new object and pattern share those arrays and lists
            /// until one of them is replaced. Additional is the one nested object copied into a new
            /// instance.
            /// </summary>
            public BoltsParams(BoltsParams pattern): 
                base(pattern)
            {
                diam_idx = pattern.diam_idx;
                diam = pattern.diam;
                diameter = pattern.diameter;
                diam_selected = pattern.diam_selected;
                diams = pattern.diams;
                cls_idx = pattern.cls_idx;
                cls = pattern.cls;
                cls_selected = pattern.cls_selected;
                rows = pattern.rows;
                cols = pattern.cols;
                dist_h1 = pattern.dist_h1;
                symmetry = pattern.symmetry;
                horSpac = pattern.horSpac;
                verSpac = pattern.verSpac;
                quantityH = pattern.quantityH;
                equalSpac = pattern.equalSpac;
                equalHorSpac = pattern.equalHorSpac;
                boltsNumSymmetry = pattern.boltsNumSymmetry;
                Additional = new AddBoltsParams(pattern.Additional);
                DBName = pattern.DBName;
            }

            /// <summary>
            /// Clears DBName before the base load. DBName is listed only for Version &gt; 2, so
            /// data saved at version 1 or 2 leaves it empty rather than keeping a value this object
            /// held before.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                DBName = "";
                return base.OnLoad(ref Data, Version);
            }

            /// <summary>
            /// Members added in later formats are gated by Version. diams is included from version
            /// 2 and DBName from version 3. Data saved at version 1 therefore leaves diams
            /// unchanged, for example still the empty list from the field initializer.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>();
                returnList.Add("diam_idx");
                returnList.Add("diameter");
                returnList.Add("diam_selected");
                returnList.Add("cls_idx");
                returnList.Add("cls_selected");
                returnList.Add("rows");
                returnList.Add("cols");
                returnList.Add("dist_h1");
                returnList.Add("symmetry");
                returnList.Add("horSpac");
                returnList.Add("verSpac");
                returnList.Add("quantityH");
                returnList.Add("equalSpac");
                returnList.Add("equalHorSpac");
                returnList.Add("boltsNumSymmetry");
                if (Version > 1)
                    returnList.Add("diams");
                if (Version > 2)
                    returnList.Add("DBName");
                return returnList;
            }

            /// <summary>
            /// Each of the four List&lt;double&gt; members is assigned from LoadDblList's result.
            /// This replaces the reference held here, so a copy made earlier that shared the old
            /// list does not see the loaded values. Other names return false and are not handled
            /// here.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "diams":
                        diams = LoadDblList(ref Data);
                        return true;
                    case "horSpac":
                        horSpac = LoadDblList(ref Data);
                        return true;
                    case "verSpac":
                        verSpac = LoadDblList(ref Data);
                        return true;
                    case "quantityH":
                        quantityH = LoadDblList(ref Data);
                        return true;
                    default:
                        break;
                }
                return false;
            }

            /// <summary>
            /// Handles exactly the same four list names as LoadSpecialMember, through SaveDblList,
            /// so each list is read back in the layout it was written in.
            /// </summary>
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "diams":
                        SaveDblList(diams, ref Data);
                        return true;
                    case "horSpac":
                        SaveDblList(horSpac, ref Data);
                        return true;
                    case "verSpac":
                        SaveDblList(verSpac, ref Data);
                        return true;
                    case "quantityH":
                        SaveDblList(quantityH, ref Data);
                        return true;
                    default:
                        break;
                }
                return false;
            }
        }

        /// <summary>
        /// Extra bolt values with no enum or list members, so no special handlers are needed.
        /// OnSetDefaults sets category 'A', mi 0.5 and ks 1.
        /// </summary>
        public class AddBoltsParams : REXSerializableObject
        {
            public char category;
            public double mi;
            public double ks;

            public AddBoltsParams()
            { }

            public AddBoltsParams(AddBoltsParams pattern)
            {
                category = pattern.category;
                mi = pattern.mi;
                ks = pattern.ks;
            }

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>() { "category", "mi", "ks" };
                return returnList;
            }
        }

        /// <summary>
        /// Parameters for one design code. Every member is gated on Version &gt; 2, so for version
        /// 1 or 2 the list is empty: the group reads and writes nothing and keeps its current field
        /// values. The two enums are stored as Int32 through the special handlers below.
        /// </summary>
        public class ParamEC32 : REXSerializableObject
        {
            public string ShearCtg = "";
            public double Mi;
            public double Ks;

            public GlobalAnalysisType GlobAnalType;
            public JointFrameType FrameType;

            public double Gamma0;
            public double Gamma1;
            public double Gamma2;
            public double Gamma3;

            public double Length;
            public double LengthCalc;

            public ParamEC32()
            { }

            public ParamEC32(ParamEC32 pattern)
            {
                ShearCtg = pattern.ShearCtg;
                Mi = pattern.Mi;
                Ks = pattern.Ks;
                GlobAnalType = pattern.GlobAnalType;
                FrameType = pattern.FrameType;

                Gamma0 = pattern.Gamma0;
                Gamma1 = pattern.Gamma1;
                Gamma2 = pattern.Gamma2;
                Gamma3 = pattern.Gamma3;

                Length = pattern.Length;
                LengthCalc = pattern.LengthCalc;
            }

            /// <summary>
            /// The whole list sits under one Version &gt; 2 check, so all eleven members appear
            /// together or not at all.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>();
                if (Version > 2)
                {
                    returnList.Add("ShearCtg");
                    returnList.Add("Mi");
                    returnList.Add("Ks");
                    returnList.Add("GlobAnalType");
                    returnList.Add("FrameType");

                    returnList.Add("Gamma0");
                    returnList.Add("Gamma1");
                    returnList.Add("Gamma2");
                    returnList.Add("Gamma3");

                    returnList.Add("Length");
                    returnList.Add("LengthCalc");
                }
                return returnList;
            }

            /// <summary>
            /// No member of this enum has an explicit number in its declaration order except as
            /// written: elastic 0, elastic_plastic 1, plastic 2 are the stored integers.
            /// </summary>
            public enum GlobalAnalysisType
            {
                elastic = 0,
                elastic_plastic = 1,
                plastic = 2
            }

            public enum JointFrameType
            {
                braced = 0,
                sway = 1
            }

            /// <summary>
            /// Reads GlobAnalType and FrameType as Int32 and casts them back; other names return
            /// false.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "GlobAnalType":
                        GlobAnalType = (GlobalAnalysisType)Data.ReadInt32();
                        return true;
                    case "FrameType":
                        FrameType = (JointFrameType)Data.ReadInt32();
                        return true;
                }
                return false;
            }
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "GlobAnalType":
                        Data.Write((int)GlobAnalType);
                        return true;
                    case "FrameType":
                        Data.Write((int)FrameType);
                        return true;
                }
                return false;
            }
        }


        /// <summary>
        /// Parameters for another design code, also gated entirely on Version &gt; 2. None of its
        /// members needs special treatment, so both special handlers return false for every name.
        /// </summary>
        public class ParamPN90 : REXSerializableObject
        {
            public string category = "";
            public bool variableLoads;
            public bool omegaAutoTxt;

            public double coeff_friction;
            public double coeff_alfa;

            public double coeff_omegaTM1;
            public double coeff_omegaTM2;
            public double coeff_omegaTM3;
            public double coeff_omegaTM4;
            public double coeff_omegaRM1;
            public double coeff_omegaRM2;
            public double coeff_omegaRM3;
            public double coeff_omegaRM4;
            public double coeff_omegaTN1;
            public double coeff_omegaTN2;
            public double coeff_omegaTN3;
            public double coeff_omegaRN1;
            public double coeff_omegaRN2;
            public double coeff_omegaRN3;

            public ParamPN90()
            { }

            public ParamPN90(ParamPN90 pattern)
            {
                category = pattern.category;

                variableLoads = pattern.variableLoads;
                omegaAutoTxt = pattern.omegaAutoTxt;

                coeff_friction = pattern.coeff_friction;
                coeff_alfa = pattern.coeff_alfa;

                coeff_omegaTM1 = pattern.coeff_omegaTM1;
                coeff_omegaTM2 = pattern.coeff_omegaTM2;
                coeff_omegaTM3 = pattern.coeff_omegaTM3;
                coeff_omegaTM4 = pattern.coeff_omegaTM4;
                coeff_omegaRM1 = pattern.coeff_omegaRM1;
                coeff_omegaRM2 = pattern.coeff_omegaRM2;
                coeff_omegaRM3 = pattern.coeff_omegaRM3;
                coeff_omegaRM4 = pattern.coeff_omegaRM4;
                coeff_omegaTN1 = pattern.coeff_omegaTN1;
                coeff_omegaTN2 = pattern.coeff_omegaTN2;
                coeff_omegaTN3 = pattern.coeff_omegaTN3;
                coeff_omegaRN1 = pattern.coeff_omegaRN1;
                coeff_omegaRN2 = pattern.coeff_omegaRN2;
                coeff_omegaRN3 = pattern.coeff_omegaRN3;
            }

            /// <summary>
            /// Seventeen members in all: a string, two flags, two coefficients and fourteen omega
            /// coefficients, all added only when Version &gt; 2.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>();
                if (Version > 2)
                {
                    returnList.Add("category");

                    returnList.Add("variableLoads");
                    returnList.Add("omegaAutoTxt");

                    returnList.Add("coeff_friction");
                    returnList.Add("coeff_alfa");

                    returnList.Add("coeff_omegaTM1");
                    returnList.Add("coeff_omegaTM2");
                    returnList.Add("coeff_omegaTM3");
                    returnList.Add("coeff_omegaTM4");
                    returnList.Add("coeff_omegaRM1");
                    returnList.Add("coeff_omegaRM2");
                    returnList.Add("coeff_omegaRM3");
                    returnList.Add("coeff_omegaRM4");
                    returnList.Add("coeff_omegaTN1");
                    returnList.Add("coeff_omegaTN2");
                    returnList.Add("coeff_omegaTN3");
                    returnList.Add("coeff_omegaRN1");
                    returnList.Add("coeff_omegaRN2");
                    returnList.Add("coeff_omegaRN3");
                }
                return returnList;
            }

            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                return false;
            }
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                return false;
            }
        }

        /// <summary>
        /// Parameters for a third design code, gated on Version &gt; 2 like the other code groups.
        /// Its enums have no explicit values, so bolts_plastic and CTICM are stored as 0, and
        /// bolts_elastic and NF_CM66 as 1. Reordering the enum members would change the meaning of
        /// saved data.
        /// </summary>
        public class ParamCM66 : REXSerializableObject
        {
            public AnalisysBolts analBolts;
            public AnalisysWebColumn analWebColumn;
            public double coeff_friction;
            public enum AnalisysBolts
            {
                bolts_plastic,
                bolts_elastic
            }
            public enum AnalisysWebColumn
            {
                CTICM,
                NF_CM66
            }

            public ParamCM66()
            { }

            public ParamCM66(ParamCM66 pattern)
            {
                analBolts = pattern.analBolts;
                analWebColumn = pattern.analWebColumn;
                coeff_friction = pattern.coeff_friction;
            }

            protected override List<string> GetMembersStringList(long Version)
            {
                List<string> returnList = new List<string>();
                if (Version > 2)
                {
                    returnList.Add("analBolts");
                    returnList.Add("analWebColumn");
                    returnList.Add("coeff_friction");
                }
                return returnList;
            }

            /// <summary>
            /// Only the two enum members are read here, as Int32; coeff_friction is a plain double
            /// and is not handled here.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "analBolts":
                        analBolts = (AnalisysBolts)Data.ReadInt32();
                        return true;
                    case "analWebColumn":
                        analWebColumn = (AnalisysWebColumn)Data.ReadInt32();
                        return true;
                }
                return false;
            }
            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "analBolts":
                        Data.Write((int)analBolts);
                        return true;
                    case "analWebColumn":
                        Data.Write((int)analWebColumn);
                        return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Settings for one bracket; Data holds an upper and a lower instance. type is stored as
        /// Int32, with none 0, vstiff 1 and bracket 2 in declaration order. materialName is turned
        /// into Content and back by the top-level conversion methods, and ChekingUserDB replaces it
        /// when it is not an allowed material.
        /// </summary>
        public class BracketParams : REXSerializableContent
        {
            public enum Type
            {
                none,
                vstiff, //пластина
                bracket
            }

            public Type type;
            public double height;
            public double length; //длина консольного фланца равна расстоянию от торца до начала уголка в плоскости главных осей балки
            public double angle; //угол между консольным фланцем и основной балкой
            public string materialName;
            public double web;
            public double flange;
            public double width;

            
            public BracketParams() { }

            /// <summary>
            /// Passes pattern to the content base constructor and then copies each field by value.
            /// </summary>
            public BracketParams(BracketParams pattern):
                base(pattern)
            {
                type = pattern.type;
                materialName = pattern.materialName;
                height = pattern.height;
                width = pattern.width;
                length = pattern.length;
                angle = pattern.angle;
                web = pattern.web;
                flange = pattern.flange;
            }

            /// <summary>
            /// The order here puts width before length, which differs from the field order; the
            /// list decides the member order used for serialization.
            /// </summary>
            protected override List<string> GetMembersStringList(long Version)
            {
                return new List<string>(new string[]
                    {
                        "type",
                        "materialName",
                        "height",
                        "width",
                        "length",
                        "angle",
                        "web",
                        "flange"
                    });
            }

            /// <summary>
            /// Only type is special; it is read as Int32 and cast, and every other name returns
            /// false.
            /// </summary>
            protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
            {
                switch (member)
                {
                    case "type":
                        type = (Type)Data.ReadInt32();
                        return true;
                    default:
                        break;
                }
                return false;
            }

            protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
            {
                switch (member)
                {
                    case "type":
                        Data.Write((int)type);
                        return true;
                    default:
                        break;
                }
                return false;
            }
        }

        /// <summary>
        /// Three stiffener groups, loaded and saved by explicit OnLoad/OnSave in the order HorClmn,
        /// VerBeam, AddClmnWeb, with no version check. The parameterless constructor also creates
        /// AddClmnWeb's Diagonal, Plate and Plate.Dimens, because AdditionalOnColumn and PlateOnWeb
        /// load into those objects while their own parameterless constructors leave them null.
        /// </summary>
        public class StiffenersParams : REXSerializableObject
        {
            /// <summary>
            /// Horizontal stiffener settings with a separate upper and lower thickness, an
            /// existence flag and a material; all members are plain, so no special handlers are
            /// overridden.
            /// </summary>
            public class HorizontalOnColumn : REXSerializableContent
            {
                //публичные
                public double upThick;
                public double downThick;
                public bool exist;
                public string materialName;


                public HorizontalOnColumn()
                { }

                public HorizontalOnColumn(HorizontalOnColumn pattern):
                    base(pattern)
                {
                    upThick = pattern.upThick;
                    downThick = pattern.downThick;
                    exist = pattern.exist;
                    materialName = pattern.materialName;
                }

                protected override List<string> GetMembersStringList(long Version)
                {
                    return new List<string>(new string[]
                        {
                            "upThick",
                            "downThick",
                            "exist",
                            "materialName"
                        });
                }
            }
            /// <summary>
            /// Same members and same serialized order as HorizontalOnColumn, kept as a separate
            /// type. ChekingUserDB and both conversion methods handle its material separately.
            /// </summary>
            public class VerticalOnBeam : REXSerializableContent
            {
                //публичные
                public double upThick;
                public double downThick;
                public bool exist;
                public string materialName;


                public VerticalOnBeam()
                { }

                public VerticalOnBeam(VerticalOnBeam pattern):
                    base(pattern)
                {
                    upThick = pattern.upThick;
                    downThick = pattern.downThick;
                    exist = pattern.exist;
                    materialName = pattern.materialName;
                }

                protected override List<string> GetMembersStringList(long Version)
                {
                    return new List<string>(new string[]
                        {
                            "upThick",
                            "downThick",
                            "exist",
                            "materialName"
                        });
                }
            }
            /// <summary>
            /// Additional web reinforcement of the column: type chooses none, plate or diagonal,
            /// and both a Diagonal and a Plate object are kept and serialized whatever type holds.
            /// </summary>
            public class AdditionalOnColumn : REXSerializableContent
            {
                public class DiagonalOnWeb : REXSerializableContent
                {
                    /// <summary>
                    /// Stored as Int32: left 0, right 1, dbl 2. OnSetDefaults chooses right.
                    /// </summary>
                    public enum Type
                    {
                        left,
                        right,
                        dbl
                    };
                    public double thick;
                    public Type type;
                    public string materialName;

                    public DiagonalOnWeb()
                    { }

                    public DiagonalOnWeb(DiagonalOnWeb pattern):
                        base(pattern)
                    {
                        thick = pattern.thick;
                        type = pattern.type;
                        materialName = pattern.materialName;
                    }

                    protected override List<string> GetMembersStringList(long Version)
                    {
                        return new List<string>(new string[]
                        {
                            "thick",
                            "type",
                            "materialName"
                        });
                    }

                    /// <summary>
                    /// type is read as Int32 and cast; thick and materialName return false and are
                    /// not handled here.
                    /// </summary>
                    protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
                    {
                        switch (member)
                        {
                            case "type":
                                type = (Type)Data.ReadInt32();
                                return true;
                            default:
                                break;
                        }
                        return false;
                    }

                    protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
                    {
                        switch (member)
                        {
                            case "type":
                                Data.Write((int)type);
                                return true;
                            default:
                                break;
                        }
                        return false;
                    }
                }
                /// <summary>
                /// Web plate dimensions with a flag for both sides. Dimens is handled by
                /// PlateDimens' own OnLoad/OnSave, so it must exist before loading. The copy
                /// constructor builds a new PlateDimens from pattern's.
                /// </summary>
                public class PlateOnWeb : REXSerializableObject
                {
                    public PlateDimens Dimens;
                    public bool bilateral;

                    public PlateOnWeb()
                    { }

                    public PlateOnWeb(PlateOnWeb pattern)
                    {
                        Dimens = new PlateDimens(pattern.Dimens);
                        bilateral = pattern.bilateral;
                    }

                    protected override List<string> GetMembersStringList(long Version)
                    {
                        return new List<string>(new string[]
                        {
                            "Dimens",
                            "bilateral"
                        });
                    }

                    /// <summary>
                    /// Dimens.OnLoad fills the existing PlateDimens, which StiffenersParams'
                    /// constructor creates; a PlateOnWeb built with the parameterless constructor
                    /// has Dimens null at this point.
                    /// </summary>
                    protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
                    {
                        switch (member)
                        {
                            case "Dimens":
                                Dimens.OnLoad(ref Data, Version);
                                return true;
                        }
                        return false;
                    }
                    protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
                    {
                        switch (member)
                        {
                            case "Dimens":
                                Dimens.OnSave(ref Data, Version);
                                return true;
                        }
                        return false;
                    }
                }

                //перечисление
                public enum Type
                {
                    none,
                    plate,
                    diagonal
                }

                //поля
                public Type type;
                public DiagonalOnWeb Diagonal;
                public PlateOnWeb Plate;

                //методы
                public AdditionalOnColumn()
                { }

                /// <summary>
                /// Builds new Diagonal and Plate objects from pattern's, so pattern must have both
                /// set.
                /// </summary>
                public AdditionalOnColumn(AdditionalOnColumn pattern):
                    base(pattern)
                {
                    type = pattern.type;
                    Diagonal = new DiagonalOnWeb(pattern.Diagonal);
                    Plate = new PlateOnWeb(pattern.Plate);
                }

                //сериализация

                public override bool OnLoad(ref BinaryReader Data, long Version)
                {
                    // Uses no member-name list: the layout is type as Int32, then the Diagonal
                    // block, then the Plate block, the same order OnSave writes. There is no
                    // version gate, so this layout is the same for every format version.
                    type = (Type)Data.ReadInt32();
                    Diagonal.OnLoad(ref Data, Version);
                    Plate.OnLoad(ref Data, Version);
                    return true;
                }

                /// <summary>
                /// Writes in the order OnLoad reads: type, Diagonal, Plate. Both nested objects
                /// must be non-null.
                /// </summary>
                public override bool OnSave(ref BinaryWriter Data, long Version)
                {
                    Data.Write((int)type);
                    Diagonal.OnSave(ref Data, Version);
                    Plate.OnSave(ref Data, Version);
                    return true;
                }
            }

            public HorizontalOnColumn HorClmn;
            public VerticalOnBeam VerBeam;
            public AdditionalOnColumn AddClmnWeb;

            /// <summary>
            /// Creating every nested object here lets the OnLoad chain below fill existing objects
            /// without null checks.
            /// </summary>
            public StiffenersParams()
            {
                HorClmn = new HorizontalOnColumn();
                VerBeam = new VerticalOnBeam();
                AddClmnWeb = new AdditionalOnColumn();
                AddClmnWeb.Diagonal = new AdditionalOnColumn.DiagonalOnWeb();
                AddClmnWeb.Plate = new AdditionalOnColumn.PlateOnWeb();
                AddClmnWeb.Plate.Dimens = new PlateDimens();
            }

            /// <summary>
            /// Each group is rebuilt through its own copy constructor, so AdditionalOnColumn's copy
            /// also creates new Diagonal and Plate objects.
            /// </summary>
            public StiffenersParams(StiffenersParams pattern)
            {
                HorClmn = new HorizontalOnColumn(pattern.HorClmn);
                VerBeam = new VerticalOnBeam(pattern.VerBeam);
                AddClmnWeb = new AdditionalOnColumn(pattern.AddClmnWeb);
            }

            //сериализация
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                // Order must match OnSave: HorClmn, VerBeam, AddClmnWeb. There is no version check
                // at this level.
                HorClmn.OnLoad(ref Data, Version);
                VerBeam.OnLoad(ref Data, Version);
                AddClmnWeb.OnLoad(ref Data, Version);
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                HorClmn.OnSave(ref Data, Version);
                VerBeam.OnSave(ref Data, Version);
                AddClmnWeb.OnSave(ref Data, Version);
                return true;
            }
        }

        /// <summary>
        /// Dimensions of one plate: an existence flag, two sizes, a thickness and a material. Front
        /// and column plates, the web plate of AddClmnWeb and both tension plates each use one.
        /// materialName starts as an empty string.
        /// </summary>
        public class PlateDimens : REXSerializableContent
        {
            //данные
            public bool exist;
            public double dimX;
            public double dimY;
            public double thick;
            public string materialName = "";

            public PlateDimens()
            { }

            /// <summary>
            /// Passes pattern to the content base constructor, then copies the five values.
            /// </summary>
            public PlateDimens(PlateDimens pattern):
                base(pattern)
            {
                materialName = pattern.materialName;
                exist = pattern.exist;
                dimX = pattern.dimX;
                dimY = pattern.dimY;
                thick = pattern.thick;
            }

            //длинные имена членов класса, третья библиотека сериализации
            protected override List<string> GetMembersStringList(long Version)
            {
                return new List<string>(new string[]
                {
                    "materialName",
                    "exist",
                    "dimX",
                    "dimY",
                    "thick"
                });
            }
        }

        /// <summary>
        /// Weld sizes. OnLoad reads BracketUp and BracketLow at every version, but Plate, flange,
        /// web and stiff only for Version &gt; 1. OnSave always writes all six parts. Data calls it
        /// with VersionCurrent, which is above 1.
        /// </summary>
        public class WeldsParams : REXSerializableObject
        {
            /// <summary>
            /// Flange and web weld values for one bracket; BracketUp and BracketLow each hold one
            /// instance.
            /// </summary>
            public class BracketWelds : REXSerializableObject
            {
                public double flange; //пользовательский параметр
                public double web; //пользовательский параметр


                public BracketWelds()
                { }

                public BracketWelds(BracketWelds pattern)
                {
                    flange = pattern.flange;
                    web = pattern.web;
                }

                protected override List<string> GetMembersStringList(long Version)
                {
                    return new List<string>(new string[] { "flange", "web" });
                }
            }
            /// <summary>
            /// Horizontal and vertical weld values for the plate welds; serialized through the
            /// member-name list.
            /// </summary>
            public class PlateWelds : REXSerializableObject
            {
                public double hor; //пользовательский параметр
                public double ver; //пользовательский параметр


                public PlateWelds()
                { }

                public PlateWelds(PlateWelds pattern)
                {
                    hor = pattern.hor;
                    ver = pattern.ver;
                }

                protected override List<string> GetMembersStringList(long Version)
                {
                    return new List<string>(new string[] { "hor", "ver" });
                }
            }


            public BracketWelds BracketUp;
            public BracketWelds BracketLow;
            public PlateWelds Plate;
            public double flange;
            public double web;
            public double stiff;


            public WeldsParams()
            {
                BracketUp = new BracketWelds();
                BracketLow = new BracketWelds();
                Plate = new PlateWelds();
            }

            public WeldsParams(WeldsParams pattern)
            {
                BracketUp = new BracketWelds(pattern.BracketUp);
                BracketLow = new BracketWelds(pattern.BracketLow);
                Plate = new PlateWelds(pattern.Plate);
                flange = pattern.flange;
                web = pattern.web;
                stiff = pattern.stiff;
            }

            /// <summary>
            /// For data at version 1 only the two bracket blocks exist. After loading, Plate,
            /// flange, web and stiff keep whatever values the object already held, and nothing more
            /// is read from the stream.
            /// </summary>
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                BracketUp.OnLoad(ref Data, Version);
                BracketLow.OnLoad(ref Data, Version);
                if (Version > 1)
                {
                    Plate.OnLoad(ref Data, Version);
                    flange = Data.ReadDouble();
                    web = Data.ReadDouble();
                    stiff = Data.ReadDouble();
                }
                return true;
            }

            /// <summary>
            /// Writes all six parts with no version check. The matching OnLoad reads the last four
            /// only when Version &gt; 1, which holds for every version this object saves with.
            /// </summary>
            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                BracketUp.OnSave(ref Data, Version);
                BracketLow.OnSave(ref Data, Version);
                Plate.OnSave(ref Data, Version);
                Data.Write(flange);
                Data.Write(web);
                Data.Write(stiff);
                return true;
            }
        }

        /// <summary>
        /// Chamfer sizes of stiffeners and ribs, plus a flag for the rib chamfer. OnLoad and OnSave
        /// handle three doubles and a bool in a fixed order. Data reads this block only when the
        /// loaded version is above 3.
        /// </summary>
        public class StiffenerDetailsParams : REXSerializableObject
        {
            public double stiffChamf;

            public double ribColumnChamf;

            public double ribBeamChamf;

            public bool isRibChamfStraight;

            //методы
            public StiffenerDetailsParams()
            { }

            /// <summary>
            /// Field-by-field copy. Data's copy constructor calls it only when pattern has a
            /// StiffenerDetails object.
            /// </summary>
            public StiffenerDetailsParams(StiffenerDetailsParams pattern)
            {
                stiffChamf = pattern.stiffChamf;
                ribColumnChamf = pattern.ribColumnChamf;
                ribBeamChamf = pattern.ribBeamChamf;
                isRibChamfStraight = pattern.isRibChamfStraight;
            }

            //сериализация
            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                // Reads exactly what OnSave writes: stiffChamf, ribColumnChamf, ribBeamChamf as
                // 8-byte doubles, then isRibChamfStraight as one byte.
                stiffChamf = Data.ReadDouble();
                ribColumnChamf = Data.ReadDouble();
                ribBeamChamf = Data.ReadDouble();
                isRibChamfStraight = Data.ReadBoolean();
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {

                Data.Write(stiffChamf);
                Data.Write(ribColumnChamf);
                Data.Write(ribBeamChamf);
                Data.Write(isRibChamfStraight);
                return true;
            }
        }

        /// <summary>
        /// The front plate and the plates above and below on the column, saved by explicit
        /// OnLoad/OnSave in the order Front, ColumnUp, ColumnDown with no version check.
        /// </summary>
        public class PlatesParams : REXSerializableObject
        {
            /// <summary>
            /// Wraps a single PlateDimens. Loading and saving return Dimens' own result, so on disk
            /// it is exactly a PlateDimens block.
            /// </summary>
            public class PlateParams : REXSerializableObject
            {
                public PlateDimens Dimens;

                public PlateParams()
                {
                    Dimens = new PlateDimens();
                }

                public PlateParams(PlateParams pattern)
                {
                    Dimens = new PlateDimens(pattern.Dimens);
                }

                public override bool OnLoad(ref BinaryReader Data, long Version)
                {
                    return Dimens.OnLoad(ref Data, Version);
                }

                public override bool OnSave(ref BinaryWriter Data, long Version)
                {
                    return Dimens.OnSave(ref Data, Version);
                }
            }

            /// <summary>
            /// The front plate: its dimensions plus two positions and a flag for automatic plate
            /// height. Params is sent to PlateParams through the special handlers, and the other
            /// three members are plain.
            /// </summary>
            public class FrontPlate : REXSerializableObject
            {
                public PlateParams Params;
                public double posUp;
                public double posDown;
                public bool autoPlateHeight;


                public FrontPlate()
                {
                    Params = new PlateParams();
                }

                public FrontPlate(FrontPlate pattern)
                {
                    Params = new PlateParams(pattern.Params);
                    posUp = pattern.posUp;
                    posDown = pattern.posDown;
                    autoPlateHeight = pattern.autoPlateHeight;
                }

                protected override List<string> GetMembersStringList(long Version)
                {
                    return new List<string>(new string[] {"Params", "posUp", "posDown", "autoPlateHeight"});
                }

                /// <summary>
                /// Params.OnLoad fills the PlateParams object made in the constructor and does not
                /// replace it.
                /// </summary>
                protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
                {
                    switch (member)
                    {
                        case "Params":
                            Params.OnLoad(ref Data, Version);
                            return true;
                    }
                    return false;
                }
                protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
                {
                    switch (member)
                    {
                        case "Params":
                            Params.OnSave(ref Data, Version);
                            return true;
                    }
                    return false;
                }
            }
            /// <summary>
            /// A column plate with a position and an existence flag; Params is handled through the
            /// special handlers like FrontPlate's. Data keeps an upper and a lower instance, and
            /// OnSetDefaults sets exist to true for both.
            /// </summary>
            public class ColumnPlate : REXSerializableObject
            {
                public PlateParams Params;
                public double pos;
                public bool exist;


                public ColumnPlate()
                {
                    Params = new PlateParams();
                }

                public ColumnPlate(ColumnPlate pattern)
                {
                    Params = new PlateParams(pattern.Params);
                    pos = pattern.pos;
                    exist = pattern.exist;
                }

                protected override List<string> GetMembersStringList(long Version)
                {
                    return new List<string>(new string[] { "Params", "pos", "exist" });
                }

                protected override bool LoadSpecialMember(string member, ref BinaryReader Data, long Version)
                {
                    switch (member)
                    {
                        case "Params":
                            Params.OnLoad(ref Data, Version);
                            return true;
                    }
                    return false;
                }
                protected override bool SaveSpecialMember(string member, ref BinaryWriter Data, long Version)
                {
                    switch (member)
                    {
                        case "Params":
                            Params.OnSave(ref Data, Version);
                            return true;
                    }
                    return false;
                }
            }


            public FrontPlate Front;
            public ColumnPlate ColumnUp;
            public ColumnPlate ColumnDown;

            public PlatesParams()
            {
                Front = new FrontPlate();
                ColumnUp = new ColumnPlate();
                ColumnDown = new ColumnPlate();
            }

            public PlatesParams(PlatesParams pattern)
            {
                Front = new FrontPlate(pattern.Front);
                ColumnUp = new ColumnPlate(pattern.ColumnUp);
                ColumnDown = new ColumnPlate(pattern.ColumnDown);
            }

            //сериализация

            public override bool OnLoad(ref BinaryReader Data, long Version)
            {
                // Order must match OnSave: Front, ColumnUp, ColumnDown.
                Front.OnLoad(ref Data, Version);
                ColumnUp.OnLoad(ref Data, Version);
                ColumnDown.OnLoad(ref Data, Version);
                return true;
            }

            public override bool OnSave(ref BinaryWriter Data, long Version)
            {
                Front.OnSave(ref Data, Version);
                ColumnUp.OnSave(ref Data, Version);
                ColumnDown.OnSave(ref Data, Version);
                return true;
            }
        }

        public Data(REXExtension Ext)
            : base(Ext)
        {
            // Version 4 is the format written on save; the loaders read members added later only
            // when the loaded version is above 1, 2 or 3, so files from earlier versions still load,
            // and any new member must be gated behind a higher number.
            VersionCurrent = 4;
            SerializeContext = ESerializeContext.Connection | ESerializeContext.Additional;
            // ThisExtension must be a SteelConnectionExtension, or this cast throws
            // InvalidCastException. The context it returns is later passed to every content
            // conversion.
            SourceContext = ((SteelConnectionExtension)ThisExtension).GetCurrentContext();

            // Every group is created here because the load methods fill existing objects and do
            // not create them.
            Global = new GlobalParams();
            Column = new SectionParams();
            Beam = new BeamParams();
            BracketUpper = new BracketParams();
            BracketLower = new BracketParams();
            Bolts = new BoltsParams();
            Plates = new PlatesParams();
            Stiffeners = new StiffenersParams();
            TensionPlateUpper = new PlateDimens();
            TensionPlateLower = new PlateDimens();
            Welds = new WeldsParams();
            EC32Params = new ParamEC32();
            PN90Params = new ParamPN90();
            CM66Params = new ParamCM66();
            StiffenerDetails = new StiffenerDetailsParams();
        }

        /// <summary>
        /// Builds a new object for each group from pattern's, so later changes to most groups of
        /// one Data do not reach the other. BoltsParams' copy still shares its arrays and lists
        /// with pattern. Column is copied through SectionParams.Copy into a new instance.
        /// </summary>
        public Data(Data pattern)
            : base(pattern.ThisExtension)
        {
            VersionCurrent = pattern.VersionCurrent;
            SerializeContext = pattern.SerializeContext;
            SourceContext = pattern.SourceContext;
            Global = new GlobalParams(pattern.Global);
            Column = new SectionParams();
            Column.Copy(pattern.Column);
            Beam = new BeamParams(pattern.Beam);
            BracketUpper = new BracketParams(pattern.BracketUpper);
            BracketLower = new BracketParams(pattern.BracketLower);
            Bolts = new BoltsParams(pattern.Bolts);
            Plates = new PlatesParams(pattern.Plates);
            Stiffeners = new StiffenersParams(pattern.Stiffeners);
            TensionPlateUpper = new PlateDimens(pattern.TensionPlateUpper);
            TensionPlateLower = new PlateDimens(pattern.TensionPlateLower);
            Welds = new WeldsParams(pattern.Welds);
            EC32Params = new ParamEC32(pattern.EC32Params);
            PN90Params = new ParamPN90(pattern.PN90Params);
            CM66Params = new ParamCM66(pattern.CM66Params);
            // StiffenerDetails is the one group checked for null here; a null in pattern gives a
            // new instance with all chamfers 0 and the flag false.
            StiffenerDetails = pattern.StiffenerDetails != null ? new StiffenerDetailsParams(pattern.StiffenerDetails) : new StiffenerDetailsParams();
        }

        /// <summary>
        /// OnSave writes these groups in the order they are declared here, and OnLoad reads them in
        /// the same order. The exception is StiffenerDetails, which OnLoad reads only for versions
        /// above 3.
        /// </summary>
        public GlobalParams Global;
        public SectionParams Column;
        public BeamParams Beam;
        public BracketParams BracketUpper;
        public BracketParams BracketLower;
        public BoltsParams Bolts;
        public PlatesParams Plates;
        public StiffenersParams Stiffeners;
        public PlateDimens TensionPlateUpper;
        public PlateDimens TensionPlateLower;
        public WeldsParams Welds;
        public ParamEC32 EC32Params;
        public ParamPN90 PN90Params;
        public ParamCM66 CM66Params;
        public StiffenerDetailsParams StiffenerDetails;

        /// <summary>
        /// Sets a starting value on every group. The string s fills the names of sections,
        /// materials, bolt diameters and bolt classes. Section dimensions are replaced with new
        /// REXSectionDimens objects, and all bracket sizes and plate positions start at zero.
        /// </summary>
        protected override void OnSetDefaults(REXUnitsSystemType UnitsSystem)
        {
            string s = "default";
            //изменил для присоединения ригеля к колонне
            Global.kneeType = GlobalParams.Type.beam2column_continue;
            Global.isBolted = true;
            // ChekingUserDB replaces any material not in this array with its first entry.
            Global.availableMaterials = new string[] { "aaa", "bbb", "ccc" };
            Global.defComponentMaterialName = "STEEL";
            
            Column.type = 0;
            Column.name = s;
            Column.materialName = s;
            Column.familyName = s;
            Column.Dimens = new REXSectionDimens();

            Beam.Section.type = 0;
            Beam.Section.name = s;
            Beam.Section.materialName = s;
            Beam.Section.familyName = s;
            Beam.Section.Dimens = new REXSectionDimens();
            Beam.angle = 0;

            BracketUpper.type = BracketParams.Type.none;
            BracketUpper.height = 0;
            BracketUpper.length = 0;
            BracketUpper.angle = 0;
            BracketUpper.materialName = s;
            // Only the lower bracket is switched on by default; the upper one gets type none.
            BracketLower.type = BracketParams.Type.bracket;
            BracketLower.height = 0;
            BracketLower.length = 0;
            BracketLower.angle = 0;
            BracketLower.materialName = s;

            Bolts.diam_idx = 0;
            Bolts.diam = new string[] { s };
            Bolts.cls_idx = 0;
            Bolts.cls = new string[] { s };
            // Six rows and two columns. verSpac gets five equal spacings, one fewer than rows, and
            // horSpac one spacing, one fewer than cols. quantityH gets one entry per row, 2 each,
            // so 6 × 2 = 12 bolts in all. diams is not filled here.
            Bolts.rows = 6;
            Bolts.cols = 2;
            //первый стобец вдоль колонны
            //первый парамерт - внешняя горизонтальная кромка от верха фланца
            Bolts.dist_h1 = 50e-3;
            Bolts.symmetry = false;
            //расстояние между рядами по горизонтали
            Bolts.horSpac.Add(100e-3);
            //расстояние между рядами по вертикали
            for (int i = 1; i <= 5; i++) 
                Bolts.verSpac.Add(100e-3);
            //кол-во болтов в ряду
            for (int i = 1; i <= 6; i++) 
                Bolts.quantityH.Add(2);
            Bolts.equalSpac = false;

            // Additional bolt values: category 'A', mi 0.5, ks 1.
            Bolts.Additional.category = 'A';
            Bolts.Additional.mi = 0.5;
            Bolts.Additional.ks = 1;

            // Plate materials are copied from Column.materialName, which was set to s above, so
            // these lines must stay after the column defaults.
            Plates.Front.Params.Dimens.materialName = Column.materialName;
            Plates.Front.posUp = 0;
            Plates.Front.posDown = 0;

            Plates.ColumnUp.Params.Dimens.materialName = Column.materialName;
            Plates.ColumnUp.pos = 0;
            Plates.ColumnUp.exist = true;
            Plates.ColumnDown.Params.Dimens.materialName = Column.materialName;
            Plates.ColumnDown.pos = 0;
            Plates.ColumnDown.exist = true;

            // HorClmn exists by default and VerBeam does not. The additional web stiffener gets
            // type none, though its plate and diagonal still receive materials and settings.
            Stiffeners.HorClmn.materialName =s;
            Stiffeners.HorClmn.exist = true;
            Stiffeners.VerBeam.materialName = s;
            Stiffeners.VerBeam.exist = false;

            Stiffeners.AddClmnWeb.Plate.Dimens.materialName = s;
            Stiffeners.AddClmnWeb.Plate.bilateral = true;
            Stiffeners.AddClmnWeb.Diagonal.materialName = s;
            Stiffeners.AddClmnWeb.Diagonal.type = StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right;
            Stiffeners.AddClmnWeb.type = StiffenersParams.AdditionalOnColumn.Type.none;
            
            // Every weld value, for both brackets, the plate welds and the flange, web and
            // stiffener welds, starts at the same 1e-3.
            Welds.BracketUp.flange = 1e-3;
            Welds.BracketUp.web = 1e-3;
            Welds.BracketLow.flange = 1e-3;
            Welds.BracketLow.web = 1e-3;
            Welds.flange = 1e-3;
            Welds.Plate.hor = 1e-3;
            Welds.Plate.ver = 1e-3;
            Welds.stiff = 1e-3;
            Welds.web = 1e-3;
            
            // All chamfers start at zero with the straight rib chamfer flag set.
            StiffenerDetails.stiffChamf = 0;
            StiffenerDetails.ribColumnChamf = 0;
            StiffenerDetails.ribBeamChamf = 0;
            StiffenerDetails.isRibChamfStraight = true;

            if (UnitsSystem == REXUnitsSystemType.Imperial)
            { }
        }

        /// <summary>
        /// StiffenerDetails is written last in the connection block (from version 4).
        /// </summary>
        protected override bool OnSave(ref BinaryWriter Data)
        {
            // Column uses the static SaveSectionParams because its type is SectionParams, not one
            // of the nested serializable classes. The order below is the order OnLoad reads.
            if (IfSerializeConnection())
            {
                // Every group is written with VersionCurrent, so members gated behind any version
                // up to 4 are always included.
                Global.OnSave(ref Data, VersionCurrent);
                SaveSectionParams(ref Column, ref Data, VersionCurrent);
                Beam.OnSave(ref Data, VersionCurrent);
                BracketUpper.OnSave(ref Data, VersionCurrent);
                BracketLower.OnSave(ref Data, VersionCurrent);
                Bolts.OnSave(ref Data, VersionCurrent);
                Plates.OnSave(ref Data, VersionCurrent);
                Stiffeners.OnSave(ref Data, VersionCurrent);
                TensionPlateUpper.OnSave(ref Data, VersionCurrent);
                TensionPlateLower.OnSave(ref Data, VersionCurrent);
                Welds.OnSave(ref Data, VersionCurrent);
                EC32Params.OnSave(ref Data, VersionCurrent);
                PN90Params.OnSave(ref Data, VersionCurrent);
                CM66Params.OnSave(ref Data, VersionCurrent);
                StiffenerDetails.OnSave(ref Data, VersionCurrent);
            }

            // The additional parameters are written after the whole connection block when that
            // part of the context is enabled and the object exists; OnLoad reads them back at the
            // same point.
            if (IfSerializeAdditional() && AdditionalParameters != null)
            {
                AdditionalParameters.OnSave(ref Data, VersionCurrent);
            }
            return true;
        }

        protected override bool OnLoad(ref BinaryReader Data)
        {
            // Each group receives VersionLoaded, so its own version gates decide which members are
            // read. For example, Bolts reads diams only from version 2 on, and the three code
            // groups read nothing before version 3.
            if (IfSerializeConnection())
            {
                Global.OnLoad(ref Data, VersionLoaded);
                LoadSectionParams(ref Column, ref Data, VersionLoaded);
                Beam.OnLoad(ref Data, VersionLoaded);
                BracketUpper.OnLoad(ref Data, VersionLoaded);
                BracketLower.OnLoad(ref Data, VersionLoaded);
                Bolts.OnLoad(ref Data, VersionLoaded);
                Plates.OnLoad(ref Data, VersionLoaded);
                Stiffeners.OnLoad(ref Data, VersionLoaded);
                TensionPlateUpper.OnLoad(ref Data, VersionLoaded);
                TensionPlateLower.OnLoad(ref Data, VersionLoaded);
                Welds.OnLoad(ref Data, VersionLoaded);
                EC32Params.OnLoad(ref Data, VersionLoaded);
                PN90Params.OnLoad(ref Data, VersionLoaded);
                CM66Params.OnLoad(ref Data, VersionLoaded);
                // Data from versions up to 3 has no StiffenerDetails block. The object then keeps
                // the chamfer values it already held, and the additional parameters are read
                // straight after CM66Params.
                if (VersionLoaded > 3)
                    StiffenerDetails.OnLoad(ref Data, VersionLoaded);
            }

            if (IfSerializeAdditional() && AdditionalParameters != null)
            {
                AdditionalParameters.OnLoad(ref Data, VersionLoaded);
            }
            return true;
        }

        /// <summary>
        /// Takes kneeType, isFromStructure and isBolted from d but leaves the other global settings
        /// and the column and beam sections unchanged. Most groups are taken over by reference, so
        /// afterwards this object and d share those group objects.
        /// </summary>
        public override void ActualizeParameters(Data d)
        {
            Global.kneeType = d.Global.kneeType;
            Global.isFromStructure = d.Global.isFromStructure;
            Global.isBolted = d.Global.isBolted;

            // The bolt name lists of this object are saved before Bolts is replaced. Because Bolts
            // then refers to the same object as d.Bolts, putting them back below also changes
            // d.Bolts.
            string[] cls = Bolts.cls;
            string[] diam = Bolts.diam;
            List<double> diams = Bolts.diams;
            Bolts = d.Bolts;
            Bolts.cls = cls;
            Bolts.diam = diam;
            Bolts.diams = diams;
            // Finds the selected class and diameter again in the lists just put back, and falls
            // back to their first entries when a selection is not among them.
            ChekingUserDBusingBoltsClsDiams();

            BracketLower = d.BracketLower;
            BracketUpper = d.BracketUpper;
            Plates = d.Plates;
            PN90Params = d.PN90Params;
            CM66Params = d.CM66Params;
            EC32Params = d.EC32Params;
            TensionPlateLower = d.TensionPlateLower;
            TensionPlateUpper = d.TensionPlateUpper;
            Welds = d.Welds;
            Stiffeners = d.Stiffeners;
            StiffenerDetails = d.StiffenerDetails;
        }

        /// <summary>
        /// Two connections fit when the beam angle and the b, h, tf and tw sizes of beam and column
        /// each differ by at most eps; r is not compared. Example: beam b of 0.2 against 0.200008
        /// differs by 8e-6 ≤ 1e-5 and fits, while 0.20002 differs by 2e-5 and fails.
        /// </summary>
        public override bool IfGeometryFit(Data d)
        {
            double eps = 1e-5;
            if (Math.Abs(d.Beam.angle - Beam.angle) > eps) return false;
            if (Math.Abs(d.Beam.Section.Dimens.b - Beam.Section.Dimens.b) > eps) return false;
            if (Math.Abs(d.Beam.Section.Dimens.h - Beam.Section.Dimens.h) > eps) return false;
            if (Math.Abs(d.Beam.Section.Dimens.tf - Beam.Section.Dimens.tf) > eps) return false;
            if (Math.Abs(d.Beam.Section.Dimens.tw - Beam.Section.Dimens.tw) > eps) return false;

            if (Math.Abs(d.Column.Dimens.b - Column.Dimens.b) > eps) return false;
            if (Math.Abs(d.Column.Dimens.h - Column.Dimens.h) > eps) return false;
            if (Math.Abs(d.Column.Dimens.tf - Column.Dimens.tf) > eps) return false;
            if (Math.Abs(d.Column.Dimens.tw - Column.Dimens.tw) > eps) return false;

            return true;
        }

        public override void ConvertContent2Context(IContentConverter ContentConverter)
        {
            // dbName is passed by reference to every conversion. The value it holds after the
            // diameter conversion goes to LoadDB for diameters, and the value after the class
            // conversion goes to LoadDB for classes.
            string dbName = null;
            // With a null converter nothing changes, including the check against the allowed
            // materials.
            if (ContentConverter != null)
            {
                SteelConnectionExtension extension = (SteelConnectionExtension)ThisExtension;
                // Each material name is rebuilt from the general content stored with the
                // component, in the context the constructor read from the extension.
                Plates.ColumnDown.Params.Dimens.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Plates.ColumnDown.Params.Dimens.Content, ref dbName);
                Plates.ColumnUp.Params.Dimens.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Plates.ColumnUp.Params.Dimens.Content, ref dbName);
                Plates.Front.Params.Dimens.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Plates.Front.Params.Dimens.Content, ref dbName);
                BracketLower.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, BracketLower.Content, ref dbName);
                BracketUpper.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, BracketUpper.Content, ref dbName);
                Stiffeners.AddClmnWeb.Diagonal.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Stiffeners.AddClmnWeb.Diagonal.Content, ref dbName);
                Stiffeners.AddClmnWeb.Plate.Dimens.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Stiffeners.AddClmnWeb.Plate.Dimens.Content, ref dbName);
                Stiffeners.HorClmn.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Stiffeners.HorClmn.Content, ref dbName);
                Stiffeners.VerBeam.materialName = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Material, Stiffeners.VerBeam.Content, ref dbName);
                // The bolt diameter and class come from ContentList under the two keys given to
                // BoltsParams' base constructor. Each one is converted before its database is
                // loaded.
                Bolts.diam_selected = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Diameter, Bolts.ContentList[BoltsParams.contentDiam], ref dbName);
                extension.LoadDB(EContentType.Diameter, dbName);
                Bolts.cls_selected = ContentConverter.ConvertGeneralToContext(SourceContext, EContentType.Class, Bolts.ContentList[BoltsParams.contentCls], ref dbName);
                extension.LoadDB(EContentType.Class, dbName);
                // Runs last, so it checks the names produced by the conversions above and replaces
                // any that are not among the available materials or bolt entries.
                ChekingUserDB();
            }
        }

        /// <summary>
        /// The inverse of ConvertContent2Context: each context name is turned into general content
        /// stored on the component. It covers the same nine materials and the bolt diameter and
        /// class, and does nothing when the converter is null.
        /// </summary>
        public override void ConvertContent2General(IContentConverter ContentConverter)
        {
            if (ContentConverter != null)
            {
                Plates.ColumnDown.Params.Dimens.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Plates.ColumnDown.Params.Dimens.materialName, "");
                Plates.ColumnUp.Params.Dimens.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Plates.ColumnUp.Params.Dimens.materialName, "");
                Plates.Front.Params.Dimens.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Plates.Front.Params.Dimens.materialName, "");
                BracketLower.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, BracketLower.materialName, "");
                BracketUpper.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, BracketUpper.materialName, "");
                Stiffeners.AddClmnWeb.Diagonal.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Stiffeners.AddClmnWeb.Diagonal.materialName, "");
                Stiffeners.AddClmnWeb.Plate.Dimens.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Stiffeners.AddClmnWeb.Plate.Dimens.materialName, "");
                Stiffeners.HorClmn.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Stiffeners.HorClmn.materialName, "");
                Stiffeners.VerBeam.Content = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Material, Stiffeners.VerBeam.materialName, "");
                // Only the diameter conversion is given a database name, Bolts.DBName; the
                // materials and the bolt class get an empty string.
                Bolts.ContentList[BoltsParams.contentDiam] = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Diameter, Bolts.diam_selected, Bolts.DBName);
                Bolts.ContentList[BoltsParams.contentCls] = ContentConverter.ConvertContextToGeneral(SourceContext, EContentType.Class, Bolts.cls_selected, "");
                
            }
        }

        /// <summary>
        /// Replaces each of nine component materials that is not in Global.availableMaterials with
        /// its first entry. List.Contains compares strings exactly, so "STEEL" and "steel" count as
        /// different names. The array must not be null, or the List constructor throws; it must be
        /// non-empty whenever any material is missing, or indexing [0] throws. The bolt check runs
        /// at the end.
        /// </summary>
        private void ChekingUserDB()
        {
            List<string> availMat = new List<string>(Global.availableMaterials);
            if (!availMat.Contains(Plates.ColumnDown.Params.Dimens.materialName))
            {
                Plates.ColumnDown.Params.Dimens.materialName = availMat[0];
            }
            if (!availMat.Contains(Plates.ColumnUp.Params.Dimens.materialName))
            {
                Plates.ColumnUp.Params.Dimens.materialName = availMat[0];
            }
            if (!availMat.Contains(Plates.Front.Params.Dimens.materialName))
            {
                Plates.Front.Params.Dimens.materialName = availMat[0];
            }
            if (!availMat.Contains(BracketLower.materialName))
            {
                BracketLower.materialName = availMat[0];
            }
            if (!availMat.Contains(BracketUpper.materialName))
            {
                BracketUpper.materialName = availMat[0];
            }
            if (!availMat.Contains(Stiffeners.AddClmnWeb.Diagonal.materialName))
            {
                Stiffeners.AddClmnWeb.Diagonal.materialName = availMat[0];
            }
            if (!availMat.Contains(Stiffeners.AddClmnWeb.Plate.Dimens.materialName))
            {
                Stiffeners.AddClmnWeb.Plate.Dimens.materialName = availMat[0];
            }
            if (!availMat.Contains(Stiffeners.HorClmn.materialName))
            {
                Stiffeners.HorClmn.materialName = availMat[0];
            }
            if (!availMat.Contains(Stiffeners.VerBeam.materialName))
            {
                Stiffeners.VerBeam.materialName = availMat[0];
            }
            ChekingUserDBusingBoltsClsDiams();
        }

        /// <summary>
        /// Finds cls_selected in cls and diam_selected in diam and syncs the index and, for
        /// diameters, the numeric diameter from diams. The loops do not stop at the first match, so
        /// with duplicates the last match wins; for example, a selection equal to entries 1 and 3
        /// sets index 3. When nothing matches, index 0 is used. cls and diam must be non-empty, and
        /// diams must have an entry at each index of diam that is used.
        /// </summary>
        private void ChekingUserDBusingBoltsClsDiams()
        {
            bool boolBolts = false;
            for (int i = 0; i < Bolts.cls.Length; i++)
            {
                if (Bolts.cls_selected == Bolts.cls[i])
                {
                    Bolts.cls_idx = i;
                    boolBolts = true;
                }
            }
            // A class not in the list falls back to entry 0, and cls_selected is overwritten to
            // match it.
            if (!boolBolts)
            {
                Bolts.cls_idx = 0;
                Bolts.cls_selected = Bolts.cls[0];
            }
            boolBolts = false;
            for (int i = 0; i < Bolts.diam.Length; i++)
            {
                if (Bolts.diam_selected == Bolts.diam[i])
                {
                    Bolts.diam_idx = i;
                    // diams is read with the same index as diam, so the two must be in the same
                    // order.
                    Bolts.diameter = Bolts.diams[i];
                    boolBolts = true;
                }
            }
            // Falls back to the first diameter; diams[0] must exist as well as diam[0].
            if (!boolBolts)
            {
                Bolts.diam_idx = 0;
                Bolts.diameter = Bolts.diams[0];
                Bolts.diam_selected = Bolts.diam[0];
            }
        }

        /// <summary>
        /// Сохранение простого сосредоточенного сечения
        /// </summary>
        /// <param name="sectParams">Сохраняемый объект типа RSections.SectionParams</param>
        /// <param name="Data">Ссылка на поток писателя файла</param>
        public static void SaveSectionParams(ref SectionParams sectParams, ref BinaryWriter Data, long Version)
        {
            // BinaryWriter.Write(string) writes a length prefix and then the characters, and
            // throws ArgumentNullException on null, so the three names must be set before saving.
            // The order must match LoadSectionParams.
            Data.Write(sectParams.familyName);	// Семейство сечения
            Data.Write(sectParams.name);		// Имя сечения
            Data.Write(sectParams.materialName);			// Материал сечения
            Data.Write(sectParams.type);		// Тип сечения
            // The five dimensions follow the four section fields, and Dimens is passed by ref into
            // SaveSectionDim.
            SaveSectionDim(ref sectParams.Dimens, ref Data, Version);
        }
        /// <summary>
        /// Загрузка простого сосредоточенного сечения
        /// </summary>
        /// <param name="sectParams">Загружаемый объект типа RSections.SectionParams</param>
        /// <param name="Data">Ссылка на поток читателя файла</param>
        public static void LoadSectionParams(ref SectionParams sectParams, ref BinaryReader Data, long Version)
        {
            // Reads in the order SaveSectionParams writes and fills the existing sectParams
            // object, so it must not be null. Its Dimens object is filled in the same way and must
            // exist too.
            sectParams.familyName = Data.ReadString();	// Семейство сечения
            sectParams.name = Data.ReadString();		// Имя сечения
            sectParams.materialName = Data.ReadString();		// Материал сечения
            sectParams.type = Data.ReadInt32();			// Тип сечения
            LoadSectionDim(ref sectParams.Dimens, ref Data, Version);
        }

        public static void SaveSectionDim(ref REXSectionDimens sectParams, ref BinaryWriter Data, long Version)
        {
            // Five 8-byte doubles, 40 bytes in all, in the order b, h, r, tf, tw; LoadSectionDim
            // reads them in that same order. The Version parameter does not change this layout.
            Data.Write(sectParams.b);	// Ширина
            Data.Write(sectParams.h);		// Высота
            Data.Write(sectParams.r);	// Радиус
            Data.Write(sectParams.tf);			// Толщина полки
            Data.Write(sectParams.tw);		// Толщина стенки
        }
        public static void LoadSectionDim(ref REXSectionDimens sectParams, ref BinaryReader Data, long Version)
        {
            // Reads the five doubles in the order SaveSectionDim writes them, into the existing
            // dimensions object.
            sectParams.b = Data.ReadDouble();	// Ширина
            sectParams.h = Data.ReadDouble();		// Высота
            sectParams.r = Data.ReadDouble();	// Радиус
            sectParams.tf = Data.ReadDouble();			// Толщина полки
            sectParams.tw = Data.ReadDouble();		// Толщина стенки
        }
    }
}
