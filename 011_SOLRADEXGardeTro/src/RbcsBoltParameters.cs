/*
 * Keeps a local copy of one bolt's attributes, taken from a temporary bolt object in the steel
 * database. The constructor with parameters creates that bolt through a data editor, fills it with
 * registry defaults and reads its general, define and include attribute groups into fields, plus
 * the lists of grades and diameters. Afterwards the grade and diameter parameters' Change events
 * write single values back to that bolt, and BoltUpdate rereads it. BoltSave and BoltLoad copy the
 * fields to or from any bolt by id, and BoltAttributes flattens them into an ArrayList.
 * TerminateBoltParameters erases the temporary bolt.
 */
using System;
using System.Collections;
using Autodesk.SOLRADEX.Steel;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Root.Collections.Database;
using Autodesk.SOLRADEX.Steel.DbObjects;
using Autodesk.SOLRADEX.Geometry;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Common.DbObjects;
using SOLRADEX.GardeTro.RBCSParts;

namespace SOLRADEX.GardeTro
{
    public class RbcsBoltParameters
    {
        private string Description;
        private int Mark;
        private int IsSoft;
        private double Diameter;
        private string Grade;
        private int AutoLength;
        private double ExactLength;
        private int IsNut1;
        private int IsNut2;
        private int NumOfHeadWash;
        private int NumOfNutsWash;
        private double WasherThick;
        private double gripLen;
        private string BoltStandard;
        private string NutStandard;
        private string WasherStandard;
        private string ClamRangeStandard;
        /// <summary>
        /// Grade choices offered by the define group, filled once in a constructor; BoltUpdate and
        /// BoltLoad leave this and diameterList unchanged.
        /// </summary>
        private string[] gradeList;
        private double[] diameterList;
        /// <summary>
        /// Id of the temporary bolt object that the handlers and BoltUpdate open; it is 0 before a
        /// constructor assigns it and after TerminateBoltParameters.
        /// </summary>
        private int boltId;
        /// <summary>
        /// Index given by the caller and only exposed through Index; the parameterless constructor
        /// leaves it at 0.
        /// </summary>
        private int idx;
        private IRbctDotRcad rcad;
        /// <summary>
        /// The editor and data handles below are reused: each method that opens a bolt replaces
        /// boltEditor, data and attr with new ones.
        /// </summary>
        private IRbctDotDbEditService edSrc;
        private IRbCSDotDbEditor boltEditor;
        private IRbCSDotData data;
        private IRbCSDotAttribute attr;

        /// <summary>
        /// The parameters this instance listens to and that BoltUpdate writes into; both stay null
        /// when the parameterless constructor is used.
        /// </summary>
        internal RbcsParameter BoltGradeParam;
        internal RbcsParameter BoltDiameterParam;

        public RbcsBoltParameters(int Idx, RbcsParameter BoltGradeParam,
            RbcsParameter BoltDiameterParam)
        {
            idx = Idx;
            rcad = GardeTro.Rcad;
            edSrc = rcad.GetDbEditService();

            this.BoltGradeParam = BoltGradeParam;
            // The handlers open the bolt by boltId, which is only set further down, so the bolt
            // must exist before either parameter changes.
            this.BoltGradeParam.Change += new EventHandler(BoltGrade_TextValueChanged);

            this.BoltDiameterParam = BoltDiameterParam;
            this.BoltDiameterParam.Change += new EventHandler(BoltDiam_NumericValueChanged);

            // Create followed by Accept stores a new bolt object and returns its database id.
            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            boltEditor.Create();
            boltId = boltEditor.Accept();

            IRbcsDotTools tools = rcad.GetSteelTools();
            // Registry defaults are loaded by id, so this call must follow the first Accept.
            tools.loadDOFromRegistryDefaults(boltId);

            // The editor is pointed at the id again so that GetData returns the defaulted values
            // rather than the freshly created ones.
            boltEditor.SetId(boltId);
            data = (IRbCSDotData)boltEditor.GetData();

            // An index of -1 reads a single-valued parameter; the list parameters below are read
            // with element indexes 0 to count-1.
            attr = data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);

            Mark = attr.GetLongValue("RBCS_BOLT_P_MARK", -1);
            Diameter = attr.GetDoubleValue("RBCS_BOLT_P_DIAMETER", -1);
            Grade = attr.GetStringValue("RBCS_BOLT_P_GRADE", -1);
            AutoLength = attr.GetLongValue("RBCS_BOLT_P_AUTOLEN", -1);
            ExactLength = attr.GetDoubleValue("RBCS_BOLT_P_EXACTLEN", -1);
            Description = attr.GetStringValue("RBCS_BOLT_P_DESCR", -1);
            BoltStandard = attr.GetStringValue("RBCS_BOLT_P_BOLTSTAND", -1);
            NutStandard = attr.GetStringValue("RBCS_BOLT_P_NUTSTAND", -1);
            WasherStandard = attr.GetStringValue("RBCS_BOLT_P_WASHSTAND", -1);
            ClamRangeStandard = attr.GetStringValue("RBCS_BOLT_P_CLAMPSTAND", -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_DEFINE", -1);
            gripLen = attr.GetDoubleValue("RBCS_BOLT_P_DRILLLEN", -1);

            // GetParamNum gives the number of list entries; with a count of 0 the loop does not
            // run and gradeList stays empty.
            int ngr = attr.GetParamNum("RBCS_BOLT_MP_GRADELST");

            gradeList = new string[ngr];
            for (int i = 0; i < ngr; i++)
            {
                gradeList[i] = attr.GetStringValue("RBCS_BOLT_MP_GRADELST", i);
            }
            int ndia = attr.GetParamNum("RBCS_BOLT_MP_DIAMLST");
            diameterList = new double[ndia];
            for (int i = 0; i < ndia; i++)
            {
                diameterList[i] = attr.GetDoubleValue("RBCS_BOLT_MP_DIAMLST", i);
            }

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_INCLUDE", -1);
            IsNut1 = attr.GetLongValue("RBCS_BOLT_P_ISNUT1", -1);
            IsNut2 = attr.GetLongValue("RBCS_BOLT_P_ISNUT2", -1);
            NumOfHeadWash = attr.GetLongValue("RBCS_BOLT_P_HDWASHNUM", -1);
            NumOfNutsWash = attr.GetLongValue("RBCS_BOLT_P_NTWASHNUM", -1);
            WasherThick = attr.GetDoubleValue("RBCS_BOLT_P_WASHTHICK", -1);

            // The id returned by this second Accept replaces the one stored after the first, so
            // later calls open whatever bolt this call reports.
            boltId = boltEditor.Accept();
            boltEditor.Dispose();
        }
        /// <summary>
        /// Variant without parameters: it skips registry defaults and event wiring, reads the
        /// values of a newly created bolt before its first Accept, and then stores it.
        /// </summary>
        public RbcsBoltParameters()
        {
            rcad = GardeTro.Rcad;
            edSrc = rcad.GetDbEditService();
            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            boltEditor.Create();
            data = (IRbCSDotData)boltEditor.GetData();

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);

            Mark = attr.GetLongValue("RBCS_BOLT_P_MARK", -1);
            Diameter = attr.GetDoubleValue("RBCS_BOLT_P_DIAMETER", -1);
            Grade = attr.GetStringValue("RBCS_BOLT_P_GRADE", -1);
            AutoLength = attr.GetLongValue("RBCS_BOLT_P_AUTOLEN", -1);
            ExactLength = attr.GetDoubleValue("RBCS_BOLT_P_EXACTLEN", -1);
            Description = attr.GetStringValue("RBCS_BOLT_P_DESCR", -1);
            BoltStandard = attr.GetStringValue("RBCS_BOLT_P_BOLTSTAND", -1);
            NutStandard = attr.GetStringValue("RBCS_BOLT_P_NUTSTAND", -1);
            WasherStandard = attr.GetStringValue("RBCS_BOLT_P_WASHSTAND", -1);
            ClamRangeStandard = attr.GetStringValue("RBCS_BOLT_P_CLAMPSTAND", -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_DEFINE", -1);
            gripLen = attr.GetDoubleValue("RBCS_BOLT_P_DRILLLEN", -1);

            int ngr = attr.GetParamNum("RBCS_BOLT_MP_GRADELST");

            gradeList = new string[ngr];
            for (int i = 0; i < ngr; i++)
            {
                gradeList[i] = attr.GetStringValue("RBCS_BOLT_MP_GRADELST", i);
            }
            int ndia = attr.GetParamNum("RBCS_BOLT_MP_DIAMLST");
            diameterList = new double[ndia];
            for (int i = 0; i < ndia; i++)
            {
                diameterList[i] = attr.GetDoubleValue("RBCS_BOLT_MP_DIAMLST", i);
            }

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_INCLUDE", -1);
            IsNut1 = attr.GetLongValue("RBCS_BOLT_P_ISNUT1", -1);
            IsNut2 = attr.GetLongValue("RBCS_BOLT_P_ISNUT2", -1);
            NumOfHeadWash = attr.GetLongValue("RBCS_BOLT_P_HDWASHNUM", -1);
            NumOfNutsWash = attr.GetLongValue("RBCS_BOLT_P_NTWASHNUM", -1);
            WasherThick = attr.GetDoubleValue("RBCS_BOLT_P_WASHTHICK", -1);

            boltId = boltEditor.Accept();
            boltEditor.Dispose();
        }
        /// <summary>
        /// The finalizer does nothing, so the temporary bolt stays in the database until
        /// TerminateBoltParameters is called.
        /// </summary>
        ~RbcsBoltParameters()
        {
        }
        public void TerminateBoltParameters()
        {
            // The check together with resetting boltId to 0 makes a second call do nothing.
            if (boltId > 0)
            {
                boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
                boltEditor.SetId(boltId);
                boltEditor.Erase();
                boltEditor.Dispose();
                boltId = 0;
            }
        }
        #region Global Section

        public int BoltId
        {
            get { return boltId; }
        }

        public int Index
        {
            get { return idx; }
        }

        #endregion

        #region Define Parameters Section

        /// <summary>
        /// Read from the drill length parameter of the define group.
        /// </summary>
        public double GripLength
        {
            get { return gripLen; }
        }

        /// <summary>
        /// The array is returned as the same instance, so changes a caller makes to it also change
        /// this object's list.
        /// </summary>
        public double[] DiameterList
        {
            get { return diameterList; }
        }

        public string[] GradeList
        {
            get { return gradeList; }
        }

        /// <summary>
        /// set parameters for Bolt
        /// </summary>
        /// <param name="Bolt">out Bolt object</param>
        public void SetParametersToBolt(ref RbcsBolt Bolt)
        {
            // Copies the cached values into the caller's bolt; gripLen and IsSoft are not copied.
            Bolt.AutoLength = AutoLength;
            Bolt.Description = Description;
            Bolt.Mark = Mark;
            Bolt.Diameter = Diameter;
            Bolt.Grade = Grade;
            Bolt.ExactLength = ExactLength;
            Bolt.IsNut1 = IsNut1;
            Bolt.IsNut2 = IsNut2;
            Bolt.NumOfHeadWash = NumOfHeadWash;
            Bolt.NumOfNutsWash = NumOfNutsWash;
            Bolt.WasherThick = WasherThick;
            Bolt.BoltStandard = BoltStandard;
            Bolt.NutStandard = NutStandard;
            Bolt.WasherStandard = WasherStandard;
            Bolt.ClamRangeStandard = ClamRangeStandard;
        }

        #endregion

        #region Helper Methods Section

        /// <summary>
        /// Update all Bolt parameters 
        /// </summary>
        public void BoltUpdate()
        {
            // update Bolt parameters 
            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            // Reopens the temporary bolt and rereads every single value. It ends with Close
            // instead of Accept, so nothing is written back.
            boltEditor.SetId(boltId);
            data = (IRbCSDotData)boltEditor.GetData();

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);

            Mark = attr.GetLongValue("RBCS_BOLT_P_MARK", -1);
            Diameter = attr.GetDoubleValue("RBCS_BOLT_P_DIAMETER", -1);
            Grade = attr.GetStringValue("RBCS_BOLT_P_GRADE", -1);
            AutoLength = attr.GetLongValue("RBCS_BOLT_P_AUTOLEN", -1);
            ExactLength = attr.GetDoubleValue("RBCS_BOLT_P_EXACTLEN", -1);
            Description = attr.GetStringValue("RBCS_BOLT_P_DESCR", -1);
            BoltStandard = attr.GetStringValue("RBCS_BOLT_P_BOLTSTAND", -1);
            NutStandard = attr.GetStringValue("RBCS_BOLT_P_NUTSTAND", -1);
            WasherStandard = attr.GetStringValue("RBCS_BOLT_P_WASHSTAND", -1);
            ClamRangeStandard = attr.GetStringValue("RBCS_BOLT_P_CLAMPSTAND", -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_DEFINE", -1);
            gripLen = attr.GetDoubleValue("RBCS_BOLT_P_DRILLLEN", -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_INCLUDE", -1);
            IsNut1 = attr.GetLongValue("RBCS_BOLT_P_ISNUT1", -1);
            IsNut2 = attr.GetLongValue("RBCS_BOLT_P_ISNUT2", -1);
            NumOfHeadWash = attr.GetLongValue("RBCS_BOLT_P_HDWASHNUM", -1);
            NumOfNutsWash = attr.GetLongValue("RBCS_BOLT_P_NTWASHNUM", -1);
            WasherThick = attr.GetDoubleValue("RBCS_BOLT_P_WASHTHICK", -1);

            boltEditor.Close();
            boltEditor.Dispose();

            // Pushes the reread grade and diameter into the two parameters so they show what the
            // bolt holds.
            BoltGradeParam.TextValue = Grade;
            BoltDiameterParam.NumericValue = Diameter;

        }

        /// <summary>
        /// Handel Textchange event for Diameter parameter of the Bolt
        /// </summary>
        void BoltDiam_NumericValueChanged(object sender, EventArgs e)
        {
            // The sender is cast without a check, so only RbcsParameter instances may raise this
            // event.
            RbcsParameter param = (RbcsParameter)sender;
            // Only the diameter is written. Every other attribute of the temporary bolt keeps its
            // current value, and the Accept below stores the change.
            Diameter = param.NumericValue;

            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            boltEditor.SetId(boltId);
            data = (IRbCSDotData)boltEditor.GetData();

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);
            attr.SetDoubleValue("RBCS_BOLT_P_DIAMETER", Diameter, -1);

            // !!! accept without any updates
            boltEditor.Accept();
            boltEditor.Dispose();

        }
        /// <summary>
        /// Handel Textchange event for Grade parameter of the Bolt
        /// </summary>
        void BoltGrade_TextValueChanged(object sender, EventArgs e)
        {
            // Same sequence as the diameter handler, but for the grade string.
            RbcsParameter param = (RbcsParameter)sender;
            Grade = param.TextValue;

            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            boltEditor.SetId(boltId);
            data = (IRbCSDotData)boltEditor.GetData();

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);
            attr.SetStringValue("RBCS_BOLT_P_GRADE", Grade, -1);

            // !!! accept without any updates
            boltEditor.Accept();
            boltEditor.Dispose();
        }

        #endregion

        #region Memento Section

        /// <summary>
        ///  Save the Bolt parameters on the object
        /// </summary>
        public void BoltSave(int ID)
        {
            // The target is the bolt given by ID, which can be any bolt and not only the temporary
            // one. Every cached value except IsSoft is written, and Accept stores them.
            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            boltEditor.SetId(ID);
            data = (IRbCSDotData)boltEditor.GetData();

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);

            attr.SetLongValue("RBCS_BOLT_P_MARK", Mark, -1);
            attr.SetDoubleValue("RBCS_BOLT_P_DIAMETER", Diameter, -1);
            attr.SetStringValue("RBCS_BOLT_P_GRADE", Grade, -1);
            attr.SetLongValue("RBCS_BOLT_P_AUTOLEN", AutoLength, -1);
            attr.SetDoubleValue("RBCS_BOLT_P_EXACTLEN", ExactLength, -1);
            attr.SetStringValue("RBCS_BOLT_P_DESCR", Description, -1);
            attr.SetStringValue("RBCS_BOLT_P_BOLTSTAND", BoltStandard, -1);
            attr.SetStringValue("RBCS_BOLT_P_NUTSTAND", NutStandard, -1);
            attr.SetStringValue("RBCS_BOLT_P_WASHSTAND", WasherStandard, -1);
            attr.SetStringValue("RBCS_BOLT_P_CLAMPSTAND", ClamRangeStandard, -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_DEFINE", -1);
            // The GripLength property returns gripLen, so the value BoltLoad or BoltAttributes set
            // last is the one saved.
            attr.SetDoubleValue("RBCS_BOLT_P_DRILLLEN", GripLength, -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_INCLUDE", -1);
            attr.SetLongValue("RBCS_BOLT_P_ISNUT1", IsNut1, -1);
            attr.SetLongValue("RBCS_BOLT_P_ISNUT2", IsNut2, -1);
            attr.SetLongValue("RBCS_BOLT_P_HDWASHNUM", NumOfHeadWash, -1);
            attr.SetLongValue("RBCS_BOLT_P_NTWASHNUM", NumOfNutsWash, -1);
            attr.SetDoubleValue("RBCS_BOLT_P_WASHTHICK", WasherThick, -1);

            boltEditor.Accept();
            boltEditor.Dispose();
        }
        /// <summary>
        ///  Load the Bolt parameters from the object 
        /// </summary>
        /// <param name="ID">Id of the Bolt object</param>
        public void BoltLoad(int ID)
        {
            // Reads the same values as BoltUpdate, but from the bolt given by ID. It neither
            // changes the grade and diameter parameters nor the grade and diameter lists.
            boltEditor = edSrc.CreateSteelEditor(eRBCS_OBJ.RBCS_OBJ_BOLT, eRBCS_EDITOR.RBCS_EDITOR_DATA);
            boltEditor.SetId(ID);
            data = (IRbCSDotData)boltEditor.GetData();

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_GENERAL", -1);

            Mark = attr.GetLongValue("RBCS_BOLT_P_MARK", -1);
            Diameter = attr.GetDoubleValue("RBCS_BOLT_P_DIAMETER", -1);
            Grade = attr.GetStringValue("RBCS_BOLT_P_GRADE", -1);
            AutoLength = attr.GetLongValue("RBCS_BOLT_P_AUTOLEN", -1);
            ExactLength = attr.GetDoubleValue("RBCS_BOLT_P_EXACTLEN", -1);
            Description = attr.GetStringValue("RBCS_BOLT_P_DESCR", -1);
            BoltStandard = attr.GetStringValue("RBCS_BOLT_P_BOLTSTAND", -1);
            NutStandard = attr.GetStringValue("RBCS_BOLT_P_NUTSTAND", -1);
            WasherStandard = attr.GetStringValue("RBCS_BOLT_P_WASHSTAND", -1);
            ClamRangeStandard = attr.GetStringValue("RBCS_BOLT_P_CLAMPSTAND", -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_DEFINE", -1);
            gripLen = attr.GetDoubleValue("RBCS_BOLT_P_DRILLLEN", -1);

            attr = (IRbCSDotAttribute)data.GetAttribute("RBCS_BOLT_A_INCLUDE", -1);
            IsNut1 = attr.GetLongValue("RBCS_BOLT_P_ISNUT1", -1);
            IsNut2 = attr.GetLongValue("RBCS_BOLT_P_ISNUT2", -1);
            NumOfHeadWash = attr.GetLongValue("RBCS_BOLT_P_HDWASHNUM", -1);
            NumOfNutsWash = attr.GetLongValue("RBCS_BOLT_P_NTWASHNUM", -1);
            WasherThick = attr.GetDoubleValue("RBCS_BOLT_P_WASHTHICK", -1);

            // Close without Accept leaves the source bolt unchanged.
            boltEditor.Close();
            boltEditor.Dispose();
        }
        /// <summary>
        /// The order of the entries is fixed: index 0 Mark, 1 IsSoft, 2 Diameter, 3 Grade, 4
        /// AutoLength, 5 ExactLength, 6 Description, 7 to 10 the four standards, 11 grip length, 12
        /// and 13 the nut flags, 14 and 15 the washer counts, 16 WasherThick. Getter and setter
        /// share this order, so passing the getter's result to the setter restores every field.
        /// </summary>
        internal ArrayList BoltAttributes
        {
            set
            {
                // Each entry is unboxed to its exact type. A boxed int 16 at index 2 throws
                // InvalidCastException because a double is expected there, and a list with fewer
                // than 17 entries throws ArgumentOutOfRangeException.
                Mark = (int)value[0];
                IsSoft = (int)value[1];
                Diameter = (double)value[2];
                Grade = (string)value[3];
                AutoLength = (int)value[4];
                ExactLength = (double)value[5];
                Description = (string)value[6];
                BoltStandard = (string)value[7];
                NutStandard = (string)value[8];
                WasherStandard = (string)value[9];
                ClamRangeStandard = (string)value[10];
                gripLen = (double)value[11];
                IsNut1 = (int)value[12];
                IsNut2 = (int)value[13];
                NumOfHeadWash = (int)value[14];
                NumOfNutsWash = (int)value[15];
                WasherThick = (double)value[16];
            }

            get
            {
                ArrayList arr = new ArrayList();

                arr.Add(Mark);
                // IsSoft is only ever set here through the setter, so a fresh instance adds 0 at
                // index 1.
                arr.Add(IsSoft);
                arr.Add(Diameter);
                arr.Add(Grade);
                arr.Add(AutoLength);
                arr.Add(ExactLength);
                arr.Add(Description);
                arr.Add(BoltStandard);
                arr.Add(NutStandard);
                arr.Add(WasherStandard);
                arr.Add(ClamRangeStandard);
                arr.Add(GripLength);
                arr.Add(IsNut1);
                arr.Add(IsNut2);
                arr.Add(NumOfHeadWash);
                arr.Add(NumOfNutsWash);
                arr.Add(WasherThick);

                return arr;
            }
        }
        #endregion
    }
}
