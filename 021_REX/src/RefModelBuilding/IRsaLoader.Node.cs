/*
 * Builds reference-model columns and beams from the bars of a Robot structure. ImportModel first
 * collects every node into a map keyed by node number and checks that the reference model already
 * holds levels; it then imports super bars before ordinary bars. For each super bar turned into a
 * family instance, the unique ids of its simple bars go into a shared list, and the ordinary-bar
 * pass skips those ids so the same geometry is not added twice. FamilyInstanceFactory converts
 * each bar, and failures are recorded in the shared RsaErrorStatus while the import continues.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace RefModelBuilding
{
    using RobotOM;
    using REX.ModelSynch;
    using REX.ModelSynch.Model;
    using REX.ModelSynch.Rsa.Main;
    using REX.ContentGenerator.Families;
    using REX.ContentGenerator.Converters;

    internal class RefModelBuilder
    {
        #region Member variables...

        private readonly RsaErrorStatus m_errorStatus;
        private readonly ReferenceModel m_refModel;

        private readonly RobotApplication m_application;
        private readonly RobotProject m_project;
        private readonly RobotStructure m_structure;

        private readonly MaterialConversion.MaterialResolver m_materialResolver;
        private readonly App.SectionLoading.SectionHelper m_sectionHelper;
        private readonly ReferenceLevels.ReferenceLevelProvider m_levelProvider;
        private readonly App.ColumnSynchronization.FamilyInstanceFactory m_familyInstanceFactory;

        #endregion Member variables...

        #region Constructors & Destructor...

        internal RefModelBuilder(RsaErrorStatus A_ES, RobotApplication A_RApplication, RobotProject A_RProject, RobotStructure A_RStructure,
                    ReferenceModel A_RefModel, MaterialConversion.MaterialResolver A_MU,
                    App.SectionLoading.SectionHelper A_SU, ReferenceLevels.ReferenceLevelProvider A_TU)
        {
            m_errorStatus = A_ES;
            m_application = A_RApplication;
            m_project = A_RProject;
            m_structure = A_RStructure;
            m_refModel = A_RefModel;

            m_materialResolver = A_MU;
            m_sectionHelper = A_SU;
            m_levelProvider = A_TU;

            // The factory receives the same status, application and helpers, so its errors land in
            // the same status object.
            m_familyInstanceFactory = new App.ColumnSynchronization.FamilyInstanceFactory(m_errorStatus, m_application, m_materialResolver, m_sectionHelper, m_levelProvider);
        }

        #endregion Constructors & Destructor...

        #region Private functions...

        /// <summary>
        /// Any missing server or collection yields null rather than an exception; ImportModel
        /// reports a null map as NodesError.
        /// </summary>
        private Dictionary<long, NodeData> GetNodes()
        {
            if (m_application == null)
                return null;

            if (m_project == null)
                return null;

            if (m_structure == null)
                return null;

            RobotNodeServer nodeServer = m_structure.Nodes;
            if (nodeServer == null)
                return null;

            IRobotCollection nodeList = nodeServer.GetAll();
            if (nodeList == null)
                return null;

            int nodeCount = nodeList.Count;
            // A structure with one node or none also yields null, so a single-node model is
            // reported as a node error.
            if (nodeCount <= 1)
                return null;

            Dictionary<long, NodeData> nodeDictionary = new Dictionary<long, NodeData>(nodeCount);
            // Robot collections are indexed from 1 to Count inclusive.
            for (int i = 1; i <= nodeCount; ++i)
            {
                IRobotNode node = (IRobotNode)nodeList.Get(i);
                if (node == null)
                {
                    continue;
                }

                NodeData rnd = new NodeData();

                rnd.X = node.X;
                rnd.Y = node.Y;
                rnd.Z = node.Z;
                rnd.Number = node.Number;
                rnd.UniqueId = node.UniqueId;


                // Keyed by node number; Dictionary.Add throws ArgumentException if two nodes share
                // a number.
                nodeDictionary.Add(rnd.Number, rnd);
            }
            // Reached with an empty map only when every collection entry was null.
            if (nodeDictionary.Count == 0)
                return null;

            return nodeDictionary;
        }

        /// <summary>
        /// A bar counts as variable when its section label holds at least two non-standard section
        /// entries; a bar without a section label, or with null section data, is not variable.
        /// </summary>
        private bool IsVariableSection(IRobotBar bar)
        {
            if (bar.HasLabel(IRobotLabelType.I_LT_BAR_SECTION) == 0)
                return false;

            IRobotLabel label = bar.GetLabel(IRobotLabelType.I_LT_BAR_SECTION);
            IRobotBarSectionData section_data = (IRobotBarSectionData)label.Data;
            if (section_data == null)
                return false;

            long nonstd_count = section_data.NonstdCount;
            if (nonstd_count < 2)
                return false;

            return true;
        }

        #endregion Private functions...

        #region Public interface...

        #region Bars

        public bool ImportModel(ISynchronizationProgress progress)
        {
            Dictionary<long, NodeData> nodeDictionary = GetNodes();
            if (nodeDictionary == null)
            {
                m_errorStatus.AddError(RsaErrorStatus.ErrorCodes.NodesError);
                return false;
            }

            // Levels must already be in the reference model before bars are imported; a null or
            // empty list stops the import with LoaderError.
            List<RefLevel> levelLst = m_refModel.LevelArr;
            if (levelLst == null)
            {
                m_errorStatus.AddError(RsaErrorStatus.ErrorCodes.LoaderError);
                return false;
            }
            if (levelLst.Count == 0)
            {
                m_errorStatus.AddError(RsaErrorStatus.ErrorCodes.LoaderError);
                return false;
            }

            bool flag = true;
            List<int> processedBarList = new List<int>();

            // Super bars go first so the ids of their simple bars are in processedBarList before
            // ImportBars checks it; swapping these calls would import those parts a second time.
            // Both calls run even if the first fails.
            flag &= ImportSuperBars(nodeDictionary, levelLst, ref processedBarList);
            flag &= ImportBars(nodeDictionary, levelLst, ref processedBarList);

            return flag;
        }

        internal bool ImportBars(Dictionary<long, NodeData> A_NodeMap, List<RefLevel> A_LevelLst, ref List<int> A_PBL)
        {
            bool flag = true;

            RobotBarServer barServer = m_structure.Bars;
            IRobotCollection barList = barServer.GetAll();

            int barCount = barList.Count;
            if (barCount < 1)
                return true;

            // Each bar gets its own try block, so an exception on one bar records the exception,
            // marks the result false and moves on to the next bar.
            for (int i = 1; i <= barCount; ++i)
            {
                try
                {
                    IRobotBar bar = (IRobotBar)barList.Get(i);
                    if (bar == null)
                        continue;
                    // Super bars are handled by ImportSuperBars.
                    if (bar.IsSuperBar)
                        continue;

                    int barId = bar.UniqueId;
                    // Skips simple bars already covered by an imported super bar; the list holds
                    // unique ids, not bar numbers.
                    if (A_PBL.Contains(barId))
                        continue;

                    flag &= AddFamilyInstance(A_NodeMap, A_LevelLst, bar);
                }
                catch (Exception exc)
                {
                    m_errorStatus.AddError(exc);
                    flag = false;
                }
            }
            return flag;
        }

        /// <summary>
        /// No error code is added here when the factory yields null; the method only returns false.
        /// </summary>
        internal bool AddFamilyInstance(Dictionary<long, NodeData> A_NodeMap, List<RefLevel> A_LevelLst, IRobotBar A_Bar)
        {
            RefFamilyInstance rfi = m_familyInstanceFactory.CreateFromBar(A_NodeMap, A_LevelLst, A_Bar);
            if (rfi == null)
                return false;
            else if (rfi is RefColumn)
            {
                RefColumn rc = (RefColumn)rfi;
                m_refModel.Add(rc);
                return true;
            }
            else if (rfi is RefBeam)
            {
                RefBeam rb = (RefBeam)rfi;
                m_refModel.Add(rb);
                return true;
            }
            else
            {
                // A family instance that is neither a column nor a beam is reported as
                // UnreachablePartOfCode and not added.
                m_errorStatus.AddError(RsaErrorStatus.ErrorCodes.UnreachablePartOfCode);
                return false;
            }
        }

        internal bool ImportSuperBars(Dictionary<long, NodeData> A_NodeMap, List<RefLevel> A_LevelLst, ref List<int> A_PBL)
        {
            bool flag = true;

            RobotBarServer barServer = m_structure.Bars;
            IRobotCollection barList = barServer.GetAll();

            int barCount = barList.Count;
            if (barCount < 1)
                return true;

            for (int i = 1; i <= barCount; ++i)
            {
                try
                {
                    IRobotBar bar = (IRobotBar)barList.Get(i);
                    if (bar == null)
                        continue;
                    if (!bar.IsSuperBar)
                        continue;

                    // A variable-section super bar is skipped entirely and its parts are not
                    // recorded, so ImportBars imports its simple bars one by one.
                    if (IsVariableSection(bar))
                        continue;

                    bool added = AddFamilyInstance(A_NodeMap, A_LevelLst, bar);
                    flag &= added;
                    // Parts are recorded only when the super bar was added; if its conversion
                    // failed, its simple bars stay eligible for ImportBars.
                    if (added)
                    {
                        RobotSelection parts = bar.GetSimpleBars();
                        for (int j = 1; j <= parts.Count; ++j)
                        {
                            // Selection entries are looked up through the bar server to get each
                            // part's unique id, which is the value ImportBars compares.
                            IRobotBar part = (IRobotBar)barServer.Get(parts.Get(j));
                            if (part != null)
                                A_PBL.Add(part.UniqueId);
                        }
                    }
                }
                catch (Exception exc)
                {
                    m_errorStatus.AddError(exc);
                    flag = false;
                }
            }
            return flag;

        }

        #endregion Bars

        #endregion Public interface...

        #region Nested types...

        /// <summary>
        /// Node coordinates and identifiers copied out of Robot; Number is the key of the node map.
        /// </summary>
        internal class NodeData
        {
            public double X;
            public double Y;
            public double Z;
            public long Number;
            public long UniqueId;
        }

        #endregion Nested types...

    }
}
