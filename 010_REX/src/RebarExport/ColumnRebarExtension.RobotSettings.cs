using System.Collections.Generic;
using Autodesk.REX.Common;
using REX.Common.Robot;
using GeometryModel;
using Materials;
using Primitives;
using RebarBars;
using RebarGeometry;
using SteelData;
using Stirrups;

namespace RebarExport
{
    // The analysis-program link of the BIM-host handler: the settings the analysis program hands over
    // and the import of its column reinforcement (the first commit lacks both).
    partial class ColumnRebarExtension
    {
        /// <summary>
        /// Reads the reinforcement settings only when the extension runs inside the analysis
        /// program; in any other run context all out values stay at their defaults (false, null) and
        /// the method returns false. The RC column handed over as the project object becomes the
        /// current column.
        /// </summary>
        private bool ReadRobotSettings(out bool fromRobot, out bool isFreezed, out bool isReinfObject, out bool dontUseSelection, out List<int> elementIds)
        {
            fromRobot = false;
            isFreezed = false;
            isReinfObject = false;
            dontUseSelection = false;
            elementIds = null;
            if (ThisExtension.ExtensionContext.Control.RunContext == "Robot")
            {
                RobotSettings = new RobotReinfSettings();
                REXContext context = ThisExtension.ThisApplication.Context2;
                RobotSettings.Read(ref context);

                fromRobot = RobotSettings.FromRobot;
                isFreezed = RobotSettings.IsFreezed;
                isReinfObject = RobotSettings.IsReinfObject;
                dontUseSelection = RobotSettings.DontUseSelecton;
                elementIds = RobotSettings.ElementIDs;
                object obj;
                if (ThisExtension.ThisApplication.ContextProduct2.Objects.TryGetValue("RobotRnfProjectObject", out obj))
                {
                    CurrentColumn = obj as bcl.RCColumn;
                }
                else
                {
                    CurrentColumn = null;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// The import of the analysis program's column bars into the section: its source is not in
        /// the project, so nothing is imported (false, empty lists).
        /// </summary>
        private bool TryBuildReinforcement(Sections.SectionData section, ColumnReinforcement.ColumnReinforcementBuilder builder,
            out List<PointPattern> patterns, out List<GeometryState> geometryStates, out List<List<ProfilePoint>> profiles,
            out List<SteelMaterial> steelMaterials, out MaterialData materialData, out List<RebarBar> robotBars,
            out List<StirrupShape> stirrups, out bool fromRst)
        {
            patterns = new List<PointPattern>();
            geometryStates = new List<GeometryState>();
            profiles = new List<List<ProfilePoint>>();
            steelMaterials = new List<SteelMaterial>();
            materialData = null;
            robotBars = new List<RebarBar>();
            stirrups = new List<StirrupShape>();
            fromRst = false;
            return false;
        }
    }
}
