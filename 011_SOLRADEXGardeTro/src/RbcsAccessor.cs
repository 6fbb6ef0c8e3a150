/*
 * Drives a steel connection dialog over one or more connection structures kept in str_Collection.
 * Index 0 is the primary structure, and Modify and ConMCopy add clones so that one set of form
 * controls edits several connections. SetControl binds each control to a parameter index through a
 * handler and fills its combo box, and SetExtraControls later hooks the clones' parameters to the
 * same handlers. Create and Modify load values while GardeTro.HideParameterEvents is true, then
 * pass the collection to the template. Generate builds and saves every structure and stores the
 * primary's values as per-name defaults, which SetDefaultParams reads back on the next Create.
 */
using System;
using System.Windows.Forms;
using SOLRADEX.GardeTro.RBCSParts;
using SOLRADEX.GardeTro.Resources.Strings;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;
using ComboStates;
using ComboData;

namespace SOLRADEX.GardeTro
{
    public class RbcsAccessor
    {
        /// <summary>
        /// Structures edited together. Index 0 is the primary one added by the constructor, and
        /// every method that reads defaults, command lines or names uses only that entry.
        /// </summary>
        private RbcsCollection<RbcsStructure> str_Collection = new RbcsCollection<RbcsStructure>();
        /// <summary>
        /// One handler per SetControl call, each tied to a parameter index. SetExtraControls
        /// matches clone parameters to these handlers by that index.
        /// </summary>
        private RbcsCollection<RbcsParameterHandler> prm_Collection = new RbcsCollection<RbcsParameterHandler>();
        /// <summary>
        /// Combo boxes filled with materials. Each one is recorded here when SetControl binds it.
        /// </summary>
        private RbcsCollection<ComboBox> str_FillMaterial = new RbcsCollection<ComboBox>();
        /// <summary>
        /// Family combos, each with its category, so that CallFamilyDialog can refill them after
        /// the user picks a family.
        /// </summary>
        private RbcsCollection<FamilyComboEntry> str_FillFamily = new RbcsCollection<FamilyComboEntry>();
        /// <summary>
        /// Profile section combos, each with its filter, so that CallProfileSection can refill them
        /// after the section dialog.
        /// </summary>
        private RbcsCollection<ComboState> str_FillProfile = new RbcsCollection<ComboState>();
        private RbcsCollection<ComboBox> str_FillThick = new RbcsCollection<ComboBox>();
        private RbcsCollection<ComboBox> str_FillWelding = new RbcsCollection<ComboBox>();

        /// <summary>
        /// Registers the given structure as the primary entry at index 0, because the list starts
        /// empty.
        /// </summary>
        public RbcsAccessor(RbcsStructure Struct)
        {
            setRbcsStructure(Struct);
        }

        /// <summary>
        /// Loads the stored defaults for the primary connection's name. It returns true when no
        /// "ConnObj" default exists, which tells Create to apply the structure's built-in defaults.
        /// It returns false after stored values were loaded.
        /// </summary>
        private bool SetDefaultParams()
        {
            IRbCSDotDbEditService rbCSDotDbEditService = GardeTro.Rcad.GetSteelDbEditService();
            IRbCSDotDefaultObjEditor rbCSDotDefaultObjEditor = rbCSDotDbEditService.CreateDefaultObjEditor();

            if (!rbCSDotDefaultObjEditor.IsDefaultObjDefined(str_Collection[0].Name(), "ConnObj"))
            {
                return true;
            }
            int defaultObjId = rbCSDotDefaultObjEditor.GetDefaultObjId(str_Collection[0].Name(), "ConnObj");
            // Parameter events are muted only while the stored values are loaded. They are turned
            // back on before ReCalcParameters, so the recalculation runs with events enabled.
            GardeTro.HideParameterEvents = true;
            str_Collection[0].LoadParameters(defaultObjId);
            GardeTro.HideParameterEvents = false;
            str_Collection[0].ReCalcParameters();
            // Bolt defaults are keyed by position: the first bolt set reads "BoltObj0", the second
            // "BoltObj1", and so on. A slot with no stored default keeps its current values.
            for (int i = 0; i < str_Collection[0].BoltParameters.Count; i++)
            {
                if (rbCSDotDefaultObjEditor.IsDefaultObjDefined(str_Collection[0].Name(),"BoltObj" + i))
                {
                        
                    int iD = rbCSDotDefaultObjEditor.GetDefaultObjId(str_Collection[0].Name(), "BoltObj" + i);
                    str_Collection[0].BoltParameters[i].BoltLoad(iD);
                }
            }
            return false;
        }
        /// <summary>
        /// Writes the primary structure's current parameters as defaults under its name. It reuses
        /// an existing default object, or creates one of type "RbCSDOConnection" for the connection
        /// and "RbCSDOBolt" for each bolt slot. These are the objects SetDefaultParams reads back.
        /// </summary>
        private void SaveDefaultParams()
        {
            int defaultObjId = 0;
            int tempId = 0;
            IRbCSDotDbEditService rbCSDotDbEditService = GardeTro.Rcad.GetSteelDbEditService();
            IRbCSDotDefaultObjEditor rbCSDotDefaultObjEditor = rbCSDotDbEditService.CreateDefaultObjEditor();

            if (rbCSDotDefaultObjEditor.IsDefaultObjDefined(str_Collection[0].Name(), "ConnObj"))
            {
                defaultObjId = rbCSDotDefaultObjEditor.GetDefaultObjId(str_Collection[0].Name(), "ConnObj");
            }
            else
            {
                defaultObjId = rbCSDotDefaultObjEditor.CreateNewDefaultObject(str_Collection[0].Name(), "ConnObj", "RbCSDOConnection");
            }
            str_Collection[0].SaveParameters(defaultObjId);
            // Each bolt slot i gets its own "BoltObj" + i object, so with two bolt sets the slots
            // "BoltObj0" and "BoltObj1" are written or created.
            for (int i = 0; i < str_Collection[0].BoltParameters.Count; i++)
            {
                if (rbCSDotDefaultObjEditor.IsDefaultObjDefined(str_Collection[0].Name(),"BoltObj" + i))
                {

                    tempId = rbCSDotDefaultObjEditor.GetDefaultObjId(str_Collection[0].Name(), "BoltObj" + i);
                    str_Collection[0].BoltParameters[i].BoltSave(tempId);
                }
                else
                {
                    tempId = rbCSDotDefaultObjEditor.CreateNewDefaultObject(str_Collection[0].Name(), "BoltObj" + i, "RbCSDOBolt");
                    str_Collection[0].BoltParameters[i].BoltSave(tempId);
                }
            }

        }

        /// <summary>
        /// On finalization, empties the structure list.
        /// </summary>
        ~RbcsAccessor()
        {
            str_Collection.Clear();
        }

        /// <summary>
        /// Appends a structure. The first call, from the constructor, makes the primary entry, and
        /// later calls add clones. It returns true in every case.
        /// </summary>
        public bool setRbcsStructure(RbcsStructure aStructure)
        {
            str_Collection.Add(aStructure);
            return true;
        }

        /// <summary>
        /// Passes the direction flag to every structure in order, so clones are updated the same
        /// way as the primary.
        /// </summary>
        public void Update(bool ToObject)
        {
            for (int i = 0; i < this.str_Collection.Count; i++)
            {
                this.str_Collection[i].Update(ToObject);
            }
        }

        /// <summary>
        /// Binds the control using the default unit type.
        /// </summary>
        public void SetControl(Control ctr, int idx)
        {
            SetControl(ctr, idx, eRBCT_UNITS_TYPE.eRBCT_DEFAULT_UNITS);
        }

        /// <summary>
        /// Creates a handler for parameter index idx that is bound to ctr. The handler receives
        /// every parameter, in every structure, whose Index equals idx. A combo box is filled
        /// according to the ComboType of each matching parameter. The handler is stored even when
        /// no parameter matches.
        /// </summary>
        public void SetControl(Control ctr, int idx, eRBCT_UNITS_TYPE UniType)
        {
            RbcsParameter mPrm;
            RbcsParameterHandler mPrmHand = new RbcsParameterHandler(UniType, GardeTro.Rcad, idx);
            mPrmHand.setControl(ctr);

            for (int i = 0; i < str_Collection.Count; i++)
            {
                for (int j = 0; j < str_Collection[i].Parameters.Count; j++)
                {
                    mPrm = str_Collection[i].Parameters[j];

                    if (mPrm.Index == idx)
                    {
                        mPrmHand.setParameter(mPrm);

                        // Only combo boxes get list content. Other controls are just attached to
                        // the handler.
                        if ((ctr is ComboBox))
                        {
                            ComboBox cb;
                            switch (mPrm.ComboType)
                            {
                                    
                                // The combo and its family category are remembered so that
                                // CallFamilyDialog can refill the list with the same category
                                // later.
                                case RbcsParameterComboType.Family:
                                    FamilyComboEntry mFamily = new FamilyComboEntry();
                                    mFamily.Combo = (ComboBox)ctr;
                                    mFamily.Tag = mPrm.FamilyCattegory;
                                    str_FillFamily.Add(mFamily);
                                    GardeTro.SOLRADEXProcessor.FillFamily((ComboBox)ctr, mPrm.FamilyCattegory);   
                                    break;
                                case RbcsParameterComboType.Material:
                                    str_FillMaterial.Add((ComboBox)ctr);
                                    GardeTro.SOLRADEXProcessor.FillMaterial((ComboBox)ctr);
                                    break;
                                case RbcsParameterComboType.PlateThickness:
                                    str_FillThick.Add((ComboBox)ctr);
                                    GardeTro.SOLRADEXProcessor.FillPlateThickness((ComboBox)ctr);
                                    break;
                                // The combo and its section filter are remembered so that
                                // CallProfileSection can refill it with the same filter after a
                                // new section is picked.
                                case RbcsParameterComboType.ProfileSection:
                                    ComboState mProfile = new ComboState();
                                    mProfile.Combo = (ComboBox)ctr;
                                    mProfile.Indices = mPrm.ProfileSectionFiltr;
                                    str_FillProfile.Add(mProfile);
                                    GardeTro.SOLRADEXProcessor.FillProfileSection((ComboBox)ctr, mPrm.ProfileSectionFiltr);
                                    break;
                                case RbcsParameterComboType.Welding:
                                    str_FillWelding.Add((ComboBox)ctr);
                                    GardeTro.SOLRADEXProcessor.FillWelding((ComboBox)ctr);
                                    break;
                                // Grades come from the first bolt set of the matching structure,
                                // and the first entry is selected. A structure with no bolt sets
                                // leaves the combo untouched.
                                case RbcsParameterComboType.BoltGrade:
                                    if (str_Collection[i].BoltParameters.Count > 0)
                                    {
                                        cb = (ComboBox)ctr;
                                        for (int k = 0; k < str_Collection[i].BoltParameters[0].GradeList.Length; k++)
                                        {
                                            cb.Items.Add(str_Collection[i].BoltParameters[0].GradeList[k]);
                                        }
                                        cb.SelectedIndex = 0;
                                    }
                                    break;
                                case RbcsParameterComboType.BoltDiameter:
                                    if (str_Collection[i].BoltParameters.Count > 0)
                                    {
                                        cb = (ComboBox)ctr;
                                        for (int k = 0; k < str_Collection[i].BoltParameters[0].DiameterList.Length; k++)
                                        {
                                            // In imperial unit mode each diameter is turned into
                                            // text by the unit utility with precision 2. Otherwise
                                            // the raw numeric value is added as the item.
                                            if (GardeTro.Rcad.GetUnitUtil(eRBCT_APPLICATION.eRBCT_AC).IsImperialUnitModeOn())
                                            {
                                                string result = "";
                                                GardeTro.Rcad.GetUnitUtil(eRBCT_APPLICATION.eRBCT_AC).Numeric2String(str_Collection[i].BoltParameters[0].DiameterList[k], ref result, eRBCT_UNITS_TYPE.eRBCT_DEFAULT_UNITS, (short)2);

                                                cb.Items.Add(result);
                                            }
                                            else
                                            {
                                                cb.Items.Add(str_Collection[i].BoltParameters[0].DiameterList[k]);

                                            }
                                        }
                                        cb.SelectedIndex = 0;
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            prm_Collection.Add(mPrmHand);
        }

        /// <summary>
        /// Attaches each clone's parameters (structures from index 1 on) to the existing handler
        /// with the same index. One control then drives that parameter in every selected
        /// connection. It has an effect only after SetControl has created handlers and clones have
        /// been added.
        /// </summary>
        private void SetExtraControls()
        {
            for (int i = 1; i < str_Collection.Count; i++)
            {
                for (int j = 0; j < str_Collection[i].Parameters.Count; j++)
                {
                    for (int k = 0; k < prm_Collection.Count; k++)
                    {
                        if (str_Collection[i].Parameters[j].Index == prm_Collection[k].Index)
                        {
                            prm_Collection[k].setParameter(str_Collection[i].Parameters[j]);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs the primary structure's command line and then PreGenerate, stopping at the first
        /// step that returns false. Defaults are loaded only when both steps succeed. It returns
        /// whether creation can go ahead.
        /// </summary>
        public bool Create()
        {
            bool CreatePossible = false;

            CreatePossible = str_Collection[0].CommandLine(false);

            if (CreatePossible)
            {
                CreatePossible = str_Collection[0].PreGenerate();
            }

            if (CreatePossible)
            {
                // Events stay muted across default loading and extra-control setup, so filling
                // values does not trigger parameter handlers. Note that SetDefaultParams turns
                // events back on partway through.
                GardeTro.HideParameterEvents = true;
                // True means no stored defaults exist, so the structure's own defaults are applied
                // instead.
                if (SetDefaultParams())
                {
                    str_Collection[0].SetDefaultParameters();
                }
                // This is the structure's own SetExtraControls, not this class's private method of
                // the same name.
                str_Collection[0].SetExtraControls();
                GardeTro.HideParameterEvents = false;
                GardeTro.RbcsTemplate.InitTemplate(ref str_Collection);
            }
            return CreatePossible;
        }

        /// <summary>
        /// Re-reads a connection for an update. The host's copy holder supplies the connection id,
        /// and the holder is reset to 0 so the id is used once. Parameters and bolts are loaded
        /// from that id. If PreGenerate succeeds, values are recalculated and Generate validates,
        /// builds and saves them. The method returns false in every case.
        /// </summary>
        public bool ConUpdate()
        {
            GardeTro.SOLRADEXCommand.GetUpdate(str_Collection[0].Name());
            IRbCSDotConnectionCopyHolder rbCSDotConnectionCopyHolder = GardeTro.Rcad.GetSteelConnectionCopyHolder();
            int conId = rbCSDotConnectionCopyHolder.OldConnection;
            rbCSDotConnectionCopyHolder.OldConnection = 0;
            str_Collection[0].ObjectID = conId;
            str_Collection[0].LoadParameters();
            str_Collection[0].LoadBoltParameters();
            if (str_Collection[0].PreGenerate())
            {
                GardeTro.HideParameterEvents = false;
                str_Collection[0].ReCalcParameters();
                Generate();
            }
            GardeTro.HideParameterEvents = false;
            return false;
        }

        public bool ConGenerate()
        {
            return false;
        }


        /// <summary>
        /// Applies the connection held in the host's copy holder to profiles the user picks on
        /// screen. Only objects named "RbCSMdlProfile" are kept. For a source connection with two
        /// base profiles, it looks for new pairs whose section types, axis angles, nearness and
        /// existing connections match the source. Each pair gets a structure (the primary for the
        /// first pair, clones for the rest), which is loaded from the source and generated.
        /// </summary>
        public bool ConMCopy()
        {
            IRbCSDotConnectionCopyHolder rbCSDotConnectionCopyHolder = GardeTro.Rcad.GetSteelConnectionCopyHolder();
            int conId = rbCSDotConnectionCopyHolder.OldConnection;
            // The held id is read and then cleared, so the same source is not picked up again by a
            // later command.
            rbCSDotConnectionCopyHolder.OldConnection = 0;
            rbCSDotConnectionCopyHolder = null;

            IRbctDotAcadSelectionSet rbCTDotAcadSelectionSet = GardeTro.Acad.ActiveDocument.SelectionSets.Add("MCopy");
            GardeTro.Rcad.GetSteelTools().printString(RbcsRes.MessageSelProfToWithConnIsToBeAppled);
            rbCTDotAcadSelectionSet.Clear();
            rbCTDotAcadSelectionSet.SelectOnScreen(System.Type.Missing, System.Type.Missing);
            if (rbCTDotAcadSelectionSet.Count > 0)
            {
                RbcsCollection<RbcsProfile> CopPartCollection = new RbcsCollection<RbcsProfile>();
                for (int i = 0; i < rbCTDotAcadSelectionSet.Count; i++)
                {
                    if (((IRbctDotAcadObject)rbCTDotAcadSelectionSet.Item(i)).ObjectName == "RbCSMdlProfile")
                    {
                        RbcsProfile rbcsProfile = new RbcsProfile(((IRbctDotAcadObject)rbCTDotAcadSelectionSet.Item(i)).ObjectID);
                        rbcsProfile.SetProcess(GardeTro.SOLRADEXProcessor);
                        rbcsProfile.Update(false);
                        CopPartCollection.Add(rbcsProfile);
                    }
                }
                if (CopPartCollection.Count == 0)
                {
                    return false;
                }
                RbcsConnection conn = new RbcsConnection();
                conn.ObjectID = conId;
                // Collects one bolt connector from the source connection for each bolt parameter
                // set of the primary structure. FindNextConnector moves idx forward, so the calls
                // return successive bolts.
                RbcsCollection<RbcsBolt> boltColection = new RbcsCollection<RbcsBolt>();
                int idx = 0;
                for (int j = 0; j < str_Collection[0].BoltParameters.Count; j++)
                {
                    boltColection.Add((RbcsBolt)conn.FindNextConnector<RbcsBolt>(ref idx));
                }
                if (conn.BaseCollection.Count == 2)
                {
                    if (CopPartCollection.Count < 2)
                    {
                        return false;
                    }
                    RbcsCollection<RbcsProfile> firstBaseCandidates = new RbcsCollection<RbcsProfile>();
                    RbcsCollection<RbcsProfile> secondBaseCandidates = new RbcsCollection<RbcsProfile>();
                    // The loop runs backward so that RemoveAt(j) does not shift profiles that have
                    // not been checked yet.
                    for (int j = CopPartCollection.Count - 1; j > -1; j--)
                    {
                        // A candidate for the first base must share its section type and have its
                        // X axis at exactly 0 or π to the source's first base. In other words, it
                        // must be parallel or antiparallel.
                        if (CopPartCollection[j].SecType == conn.BaseCollection[0].SecType)
                        {
                            double axisAngle = conn.BaseCollection[0].Matrix.XVector.AngleBy(CopPartCollection[j].Matrix.XVector);
                            if (axisAngle == 0.0 || axisAngle == Math.PI)
                            {
                                firstBaseCandidates.Add(CopPartCollection[j]);
                            }
                        }
                        if (CopPartCollection[j].SecType == conn.BaseCollection[1].SecType)
                        {
                            secondBaseCandidates.Add(CopPartCollection[j]);
                        }
                        if (CopPartCollection[j].SecType != conn.BaseCollection[0].SecType && CopPartCollection[j].SecType != conn.BaseCollection[1].SecType)
                        {
                            CopPartCollection.RemoveAt(j);
                        }
                    }
                    // These angles between the source's two bases are the reference. A candidate
                    // pair must show the same angle or its supplement. For example, with bases at
                    // π/2 the pair must also be at π/2, and with bases at π/3 the pair may be at
                    // π/3 or 2π/3.
                    double baseXAngle = conn.BaseCollection[0].Matrix.XVector.AngleBy(conn.BaseCollection[1].Matrix.XVector);
                    double baseZAngle = conn.BaseCollection[0].Matrix.ZVector.AngleBy(conn.BaseCollection[1].Matrix.ZVector);
                    RbcsCollection<RbcsProfile[]> matchedPairs = new RbcsCollection<RbcsProfile[]>();
                    for (int j = 0; j < firstBaseCandidates.Count; j++)
                    {
                        for (int k = 0; k < secondBaseCandidates.Count; k++)
                        {
                            // A profile matching both section types can appear in both candidate
                            // lists, so a profile is never paired with itself.
                            if (firstBaseCandidates[j].IDPart != secondBaseCandidates[k].IDPart)
                            {
                                if (PartsAreClose(firstBaseCandidates[j], secondBaseCandidates[k]))
                                {
                                    double pairXAngle = firstBaseCandidates[j].Matrix.XVector.AngleBy(secondBaseCandidates[k].Matrix.XVector);
                                    double pairZAngle = firstBaseCandidates[j].Matrix.ZVector.AngleBy(secondBaseCandidates[k].Matrix.ZVector);
                                    if (baseXAngle == pairXAngle || Math.PI - baseXAngle == pairXAngle)
                                    {
                                        if (baseZAngle == pairZAngle || Math.PI - baseZAngle == pairZAngle)
                                        {
                                            // Pairs that already share a connection are skipped,
                                            // so no connection is created twice on the same two
                                            // profiles.
                                            if (HaveNoCommonConnection(firstBaseCandidates[j], secondBaseCandidates[k]))
                                            {
                                                RbcsProfile[] profilePair = new RbcsProfile[2];
                                                profilePair[0] = firstBaseCandidates[j];
                                                profilePair[1] = secondBaseCandidates[k];
                                                matchedPairs.Add(profilePair);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // The first matched pair reuses the primary structure, taking the id of a new
                    // connection object on that pair. Each further pair gets a clone of the
                    // primary with its own new connection id.
                    if (matchedPairs.Count > 0)
                    {
                        RbcsConnection rbcsConnection = new RbcsConnection();
                        rbcsConnection.BaseCollection.Add(matchedPairs[0][0]);
                        rbcsConnection.BaseCollection.Add(matchedPairs[0][1]);
                        str_Collection[0].ObjectID = rbcsConnection.ObjectID;
                        for (int j = 1; j < matchedPairs.Count; j++)
                        {
                            rbcsConnection = new RbcsConnection();
                            rbcsConnection.BaseCollection.Add(matchedPairs[j][0]);
                            rbcsConnection.BaseCollection.Add(matchedPairs[j][1]);
                            RbcsStructure rbcsStructure = (RbcsStructure)str_Collection[0].Clone();
                            rbcsStructure.SetCloneId(rbcsConnection.ObjectID);
                            setRbcsStructure(rbcsStructure);
                        }
                        // Each structure copies its parameters from the source connection id and
                        // its bolts from the collected connectors. A structure whose PreGenerate
                        // fails is skipped, while the others are still generated, saved and marked
                        // valid.
                        for (int j = 0; j < str_Collection.Count; j++)
                        {
                            GardeTro.HideParameterEvents = true;
                            str_Collection[j].LoadParameters(conId);
                            str_Collection[j].LoadBoltParameters(boltColection);
                            if (str_Collection[j].PreGenerate())
                            {
                                str_Collection[j].Generate();
                                str_Collection[j].Update(true);
                                str_Collection[j].SaveParameters();
                                GardeTro.SOLRADEXProcessor.MarkConnectionValid(str_Collection[j].ObjectID);
                            }
                            GardeTro.HideParameterEvents = false;
                        }
                    }
                }
                if (conn.BaseCollection.Count > 2 && CopPartCollection.Count < 3)
                {
                    return false;
                }
            }
            rbCTDotAcadSelectionSet.Delete();
            return false;
        }

        /// <summary>
        /// Checks whether two profiles are near each other. Part 2's bounding minimum and maximum
        /// have Y and Z set to 0, which puts both points on part 2's local X axis. They are moved
        /// to world coordinates and then into part 1's local frame. The first point passes if it
        /// lies inside part 1's bounding box widened by Depth on each side. The second point is
        /// tested by a similar range check.
        /// </summary>
        private bool PartsAreClose(RbcsProfile SCompPart1, RbcsProfile SCompPart2)
        {
            SOLRADEX.GardeTro.RBCSGeometry.Point3d point3d = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(SCompPart2.MinBPoint);
            SOLRADEX.GardeTro.RBCSGeometry.Point3d point3d2 = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(SCompPart2.MaxBPoint);
            point3d.Y = 0.0;
            point3d.Z = 0.0;
            point3d2.Y = 0.0;
            point3d2.Z = 0.0;
            SCompPart2.Matrix.ToWCS(ref point3d);
            SCompPart2.Matrix.ToWCS(ref point3d2);
            SCompPart1.Matrix.FromWCS(ref point3d);
            SCompPart1.Matrix.FromWCS(ref point3d2);
            return (point3d.X > SCompPart1.MinBPoint.X - SCompPart1.Depth && point3d.X < SCompPart1.MaxBPoint.X + SCompPart1.Depth && point3d.Y > SCompPart1.MinBPoint.Y - SCompPart1.Depth && point3d.Y < SCompPart1.MaxBPoint.Y + SCompPart1.Depth && point3d.Z > SCompPart1.MinBPoint.Z - SCompPart1.Depth && point3d.Z < SCompPart1.MaxBPoint.Z + SCompPart1.Depth) || (point3d2.X > SCompPart1.MinBPoint.X && point3d2.X - SCompPart1.Depth < SCompPart1.MaxBPoint.X + SCompPart1.Depth && point3d2.Y > SCompPart1.MinBPoint.Y && point3d2.Y - SCompPart1.Depth < SCompPart1.MaxBPoint.Y + SCompPart1.Depth && point3d2.Z > SCompPart1.MinBPoint.Z && point3d2.Z - SCompPart1.Depth < SCompPart1.MaxBPoint.Z + SCompPart1.Depth);
        }

        /// <summary>
        /// Returns true when the two profiles list no connection id in common. Each part's ids come
        /// from its "RBCS_PART_A_GENERAL" attribute through a read-only steel editor. If either
        /// part lists none, the method returns true at once. Otherwise every id of the first part
        /// is compared with every id of the second, and the first equal pair returns false.
        /// </summary>
        private bool HaveNoCommonConnection(RbcsProfile SCompPart1, RbcsProfile SCompPart2)
        {
            RbcsCollection<int> rbcsCollection = new RbcsCollection<int>();
            RbcsCollection<int> rbcsCollection2 = new RbcsCollection<int>();
            IRbctDotDbEditService dbEditService = GardeTro.Rcad.GetDbEditService();
            IRbCSDotDbEditor rbCSDotDbEditor = dbEditService.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_PROFILE, eRBCS_EDITOR.eRBCS_R);
            rbCSDotDbEditor.SetId(SCompPart1.IDPart);
            IRbCSDotData data = rbCSDotDbEditor.GetData();
            IRbCSDotAttribute attribute = data.GetAttribute("RBCS_PART_A_GENERAL", -1);
            long paramNum = attribute.GetParamNum("RBCS_PRF_P_CONN_ID");
            if (paramNum == 0L)
            {
                ((IDisposable)rbCSDotDbEditor).Dispose();
                return true;
            }
            for (int i = 0; i < paramNum; i++)
            {
                int objectIdValue = attribute.GetObjectIdValue("RBCS_P_CONN_ID", i);
                rbcsCollection.Add(objectIdValue);
            }
            rbCSDotDbEditor.Close();
            ((IDisposable)rbCSDotDbEditor).Dispose();
            // The editor from the first read has been disposed, so a new read-only editor is made
            // for the second part.
            rbCSDotDbEditor = dbEditService.CreateSteelEditor(eRBCS_OBJ.eRBCS_OBJ_PROFILE, eRBCS_EDITOR.eRBCS_R);
            rbCSDotDbEditor.SetId(SCompPart2.IDPart);
            data = rbCSDotDbEditor.GetData();
            attribute = data.GetAttribute("RBCS_PART_A_GENERAL", -1);
            paramNum = attribute.GetParamNum("RBCS_PRF_P_CONN_ID");
            if (paramNum == 0L)
            {
                ((IDisposable)rbCSDotDbEditor).Dispose();
                return true;
            }
            for (int i = 0; i < paramNum; i++)
            {
                int objectIdValue = attribute.GetObjectIdValue("RBCS_P_CONN_ID", i);
                rbcsCollection2.Add(objectIdValue);
            }
            rbCSDotDbEditor.Close();
            ((IDisposable)rbCSDotDbEditor).Dispose();
            for (int i = 0; i < rbcsCollection.Count; i++)
            {
                int num = 0;
                while (num < rbcsCollection2.Count)
                {
                    if (rbcsCollection[i] == rbcsCollection2[num])
                    {
                        return false;
                    }
                    num++;
                }
            }
            return true;
        }

        /// <summary>
        /// Loads the connections chosen for modification. The first id in GardeTro.ModifyCollection
        /// is mapped to the primary structure, and each further id gets a clone. Every structure
        /// then loads its parameters and runs PreGenerate while events are muted. The return value
        /// is the PreGenerate result of the last structure only. With three structures where only
        /// the last succeeds, the method returns true.
        /// </summary>
        public bool Modify()
        {
            bool flag = str_Collection[0].CommandLine(true);
            if (GardeTro.ModifyCollection.Count > 0)
            {
                str_Collection[0].ObjectID = GardeTro.ModifyCollection[0];
                str_Collection[0].LoadBoltParameters();
                for (int i = 1; i < GardeTro.ModifyCollection.Count; i++)
                {
                    RbcsStructure rbcsStructure = (RbcsStructure)str_Collection[0].Clone();
                    rbcsStructure.SetCloneId(GardeTro.ModifyCollection[i]);
                    setRbcsStructure(rbcsStructure);
                    rbcsStructure.LoadBoltParameters();
                }
                // Clone parameters are tied to the dialog's controls only when more than one
                // connection was chosen, because with one there are no clones.
                if (GardeTro.ModifyCollection.Count > 1)
                {
                    SetExtraControls();
                }
            }
            
            GardeTro.HideParameterEvents = true;
            for (int i = 0; i < str_Collection.Count; i++)
            {
                str_Collection[i].LoadParameters();
                str_Collection[i].SetExtraControls();
                flag = str_Collection[i].PreGenerate();
            }
            GardeTro.HideParameterEvents = false;
            GardeTro.RbcsTemplate.InitTemplate(ref str_Collection);
            return flag;
        }

        /// <summary>
        /// Processes the structures in order, checking every parameter of a structure before
        /// generating it. On the first invalid value it prints a message and returns false, so the
        /// structures before it stay generated and saved. After each structure it also saves the
        /// primary's values as defaults for the next Create.
        /// </summary>
        public bool Generate()
        {
            for (int i = 0; i < str_Collection.Count; i++)
            {
                for (int j = 0; j < str_Collection[i].Parameters.Count; j++)
                {
                    if (!str_Collection[i].Parameters[j].CheckValue())
                    {
                        GardeTro.Rcad.GetSteelTools().printString(RbcsRes.MessageIncorrectData);
                        return false;
                    }
                }
                str_Collection[i].Generate();
                str_Collection[i].Update(true);
                str_Collection[i].SaveParameters();
                SaveDefaultParams();
                str_Collection[i].SetValidConnection();
            }
            return true;
        }

        /// <summary>
        /// After the family picker closes, refills every recorded family combo with its stored
        /// category.
        /// </summary>
        public void CallFamilyDialog()
        {
            GardeTro.SOLRADEXProcessor.SelectFamily();
            for (int i = 0; i < str_FillFamily.Count; i++)
            {
                FamilyComboEntry familyRef = str_FillFamily[i];
                GardeTro.SOLRADEXProcessor.FillFamily(familyRef.Combo, familyRef.Tag);
            }
        }

        /// <summary>
        /// Ends the bolt parameter sets of every structure, clones included.
        /// </summary>
        public void Terminate()
        {
            for (int i = 0; i < str_Collection.Count; i++)
            {
                for (int j = 0; j < str_Collection[i].BoltParameters.Count; j++)
                {
                    str_Collection[i].BoltParameters[j].TerminateBoltParameters();
                }
            }
        }

        /// <summary>
        /// After the section picker closes, refills every recorded profile combo with its stored
        /// filter.
        /// </summary>
        public void CallProfileSection()
        {
            GardeTro.SOLRADEXProcessor.SelectProfileSection();
            for (int i = 0; i < str_FillProfile.Count; i++)
            {
                ComboState profileSectionRef = str_FillProfile[i];
                GardeTro.SOLRADEXProcessor.FillProfileSection(profileSectionRef.Combo, profileSectionRef.Indices);
            }
        }

        /// <summary>
        /// Opens bolt settings for bolt sets with Index idx. With one structure, each matching set
        /// gets its own dialog and is updated when that dialog returns true. With several
        /// structures, all matching sets across them are gathered into one multi-bolt dialog. For
        /// example, three structures each with a set at idx give arrays of length 3, and all three
        /// are updated on confirm.
        /// </summary>
        public void CallBoltDialog(int idx)
        {
            if (str_Collection.Count == 1)
            {
                for (int i = 0; i < str_Collection[0].BoltParameters.Count; i++)
                {
                    RbcsBoltParameters rbcsBoltParameters = str_Collection[0].BoltParameters[i];
                    if (idx == rbcsBoltParameters.Index && GardeTro.SOLRADEXProcessor.BoltSettingDialog(rbcsBoltParameters.BoltId, rbcsBoltParameters.GripLength))
                    {
                        rbcsBoltParameters.BoltUpdate();
                    }
                }
            }
            else
            {
                RbcsCollection<RbcsBoltParameters> matchingBoltParameters = new RbcsCollection<RbcsBoltParameters>();
                for (int j = 0; j < str_Collection.Count; j++)
                {
                    for (int k = 0; k < str_Collection[j].BoltParameters.Count; k++)
                    {
                        RbcsBoltParameters rbcsBoltParameters2 = str_Collection[j].BoltParameters[k];
                        if (idx == rbcsBoltParameters2.Index)
                        {
                            matchingBoltParameters.Add(rbcsBoltParameters2);
                        }
                    }
                }
                // Bolt ids and grip lengths are parallel arrays: entry l of each belongs to
                // matchingBoltParameters[l].
                int[] boltIds = new int[matchingBoltParameters.Count];
                double[] gripLengths = new double[matchingBoltParameters.Count];
                for (int l = 0; l < matchingBoltParameters.Count; l++)
                {
                    boltIds[l] = matchingBoltParameters[l].BoltId;
                    gripLengths[l] = matchingBoltParameters[l].GripLength;
                }
                if (GardeTro.SOLRADEXProcessor.BoltSettingDialogMulti(boltIds, gripLengths))
                {
                    for (int m = 0; m < matchingBoltParameters.Count; m++)
                    {
                        matchingBoltParameters[m].BoltUpdate();
                    }
                }
            }
        }

        public void HideCommand()
        {
            GardeTro.SOLRADEXCommand.HideCommand();
        }

        /// <summary>
        /// Runs the primary's command line and then PreGenerate only if the command line succeeded.
        /// The result is not returned.
        /// </summary>
        public void DefNewCommand()
        {
            bool flag = false;
            
            flag = str_Collection[0].CommandLine(false);

            if (flag)
            {
                flag = str_Collection[0].PreGenerate();
            }
        }
        /// <summary>
        /// Asks the host for a connection with the primary's name and loads that connection's
        /// parameters into the primary structure. Its bolts are collected one per bolt parameter
        /// set, in the order FindNextConnector returns them, and loaded as well.
        /// </summary>
        public void MatchPropCommand()
        {
            string conName = str_Collection[0].Name();
            int conId = GardeTro.SOLRADEXCommand.MatchPropCommand(conName);
            RbcsConnection conn = new RbcsConnection();
            conn.ObjectID = conId;
            RbcsCollection<RbcsBolt> tempCol = new RbcsCollection<RbcsBolt>();
            int idx = 0;
            for (int i = 0; i < str_Collection[0].BoltParameters.Count; i++)
            {
                tempCol.Add((RbcsBolt)conn.FindNextConnector<RbcsBolt>(ref idx));
            }
            conn = null;
            str_Collection[0].LoadParameters(conId);
            str_Collection[0].LoadBoltParameters(tempCol);
        }
    }
}
