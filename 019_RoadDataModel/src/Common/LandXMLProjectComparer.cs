/*
 * Merges a road alignment part and a topography surface from oldProject into newProject, and tests
 * whether two projects describe the same road. Copy first locates the old project's first selected
 * part in newProject by matching road, alignment and profile names. It then either regenerates a
 * trimmed part there or appends the old road, and finally reuses or appends the topography
 * surface. Copy writes into newProject's Roads, Surfaces, SelectedAlignmentParts, TrimDescriptions
 * and Topography, and reports problems through the caller's warnings list. Compare is independent
 * of Copy and picks a name-based or ObjectGuid-based check by project source.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using RoadDataModel.Road;
using RoadDataModel.Resources.Strings;


namespace RoadDataModel.Common
{
    /// <summary>
    /// Compare objects in LandXML projects and copy the selected road part and topography
    /// ... assumptions, two project are loaded in RoadArchitect and one in LandXML selected to be merge into RoadArchitect
    /// It means that consistance of LandXML with existing project is tested
    /// .. frist part of condition is same project is inside LandXML 
    /// .. second consistense of the code that build a project from road description..."
    /// </summary>

    [Serializable]
    public class LandXMLProjectComparer
    {        
        /// <summary>
        /// Returns false only when validating or generating the trimmed part produced error
        /// messages; every other path returns true, including when neither roads nor topography are
        /// requested. Warnings go to the caller's list and never affect the result.
        /// </summary>
        public bool Copy(LandXMLProject newProject, LandXMLProject oldProject, List<UserMessage> warnings)
        {
            Boolean ok = true;

            // Collects errors from ValidateAlignmentParts and GenerateAlignmentParts only; a
            // non-empty list after them is what turns the result to false.
            List<UserMessage> messages = new List<UserMessage>();
          
            if (oldProject.LoadSelectedRoads)
            {
                Indexes index;
                if (oldProject.Source == LandXMLProject.Sources.Civil3D)
                    index = SearchForFirstAlignment(newProject, oldProject);
                else
                    index = CompareSelectedAlignmentPart(newProject, oldProject);

                if (oldProject.SelectedRoadParts.Count > 0)
                {
                    // Only the first selected part is merged; its ParentAlignment value supplies
                    // the station range, profile indexes and user cross sections used below.
                    AlignmentPart currentPart = oldProject.SelectedRoadParts[0].ParentAlignment;
                    if (index.Exist())
                    {
                        RoadDefinition roadToModify = newProject.Roads[index.RoadIndex];
                        Alignment alignmentToModify = newProject.Roads[index.RoadIndex].Alignments[index.AlignmentIndex];
                        double startPos = currentPart.Start;
                        double endPos = currentPart.End;

                        // The old range is replaced when it reaches before the new alignment's
                        // start, or past its end, by more than the comparison tolerance; both ends
                        // are then taken from the new alignment. Example: with an old part from
                        // 100 to 500 and a new alignment from 150 to 600, the start check fires, a
                        // warning is added and the trim becomes 150 to 600, so the end also moves
                        // to 600.
                        if ((alignmentToModify.Start > currentPart.Start &&
                            Math.Abs(alignmentToModify.Start - currentPart.Start) > Constants.DeltaInDoubleComparsion) ||
                            alignmentToModify.End < currentPart.End &&
                            Math.Abs(alignmentToModify.End - currentPart.End) > Constants.DeltaInDoubleComparsion)
                        {
                            warnings.Add(new UserMessage(
                                Texts.WA_NEW_ALIGNMENT_SHORTER,
                                new MessageParam(alignmentToModify.Name)
                                ));

                            startPos = alignmentToModify.Start;
                            endPos = alignmentToModify.End;

                        }

                        // One trim descriptor covers the matched road, alignment and station
                        // range; its part is left null here and filled in once generation
                        // succeeds.
                        List<TrimDescriptor> cmds = new List<TrimDescriptor>();
                        cmds.Add(new TrimDescriptor(
                                index.RoadIndex, index.AlignmentIndex,
                                startPos, endPos, null));

                        //repair of begin and end
                        newProject.ValidateAlignmentParts(cmds, messages, warnings, new List<AlignmentPart>());
                        // Validation runs before generation on the same descriptor list, and the
                        // code below reads the generated part back from SelectedAlignmentParts[0].
                        newProject.GenerateAlignmentParts(cmds, messages, warnings);

                        if (messages.Count == 0)
                        {
                            // Each profile pair is applied only when neither of its two indexes is
                            // -1; the values come from the name lookup in
                            // CompareSelectedAlignmentPart and are passed to DefineTopologyProfile
                            // before being stored on the part.
                            if (index.TopProfileIndex != -1 && index.TopGroupIndex != -1)
                            {
                                newProject.SelectedAlignmentParts[0].DefineTopologyProfile(index.TopProfileIndex, index.TopGroupIndex);
                                newProject.SelectedAlignmentParts[0].VerticalGroupIndex = index.TopProfileIndex;
                                newProject.SelectedAlignmentParts[0].VerticalProfileIndex = index.TopGroupIndex;
                            }

                            if (index.BottomProfileIndex != -1 && index.BottomGroupIndex != -1)
                            {
                                newProject.SelectedAlignmentParts[0].DefineTopologyProfile(index.BottomProfileIndex, index.BottomGroupIndex);
                                newProject.SelectedAlignmentParts[0].TopologyGroupIndex = index.BottomProfileIndex;
                                newProject.SelectedAlignmentParts[0].TopologyProfileIndex = index.BottomGroupIndex;
                            }

                            // User cross sections of the old part are carried over to the
                            // regenerated part so they survive the re-trim.
                            newProject.SelectedAlignmentParts[0].InsertCrossections(currentPart.GetUserCrossections());

                            cmds[0].AlignmentPart = newProject.SelectedAlignmentParts[0];
                            newProject.TrimDescriptions.Add(cmds[0]);
                        }
                        else
                        {
                            // On errors both lists are emptied completely, including entries that
                            // were there before this call, so no half-built part stays selected.
                            ok = false;
                            newProject.SelectedAlignmentParts.Clear();
                            newProject.TrimDescriptions.Clear();
                        }
                    }
                    else
                    {
                        //the case one alignment is inserted
                        int index2 = newProject.Roads.Count;
                        // Inserting at Count appends the old road at the end, so index2 is the
                        // position the trim descriptor must point at. Example: if newProject holds
                        // 3 roads, the road lands at 3 and RoadId becomes 3.
                        newProject.Roads.Insert(index2, currentPart.ParentAlignment.ParentRoad);

                        newProject.SelectedAlignmentParts.Add(currentPart);

                        // Reuses the old project's first trim descriptor, so oldProject must hold
                        // at least one; it replaces newProject's first descriptor or becomes the
                        // only one.
                        TrimDescriptor td = oldProject.TrimDescriptions[0];
                        td.RoadId = index2;

                        if (newProject.TrimDescriptions.Count > 0)
                            newProject.TrimDescriptions[0] = td;
                        else
                            newProject.TrimDescriptions.Add(td);

                    }
                }
                else
                {
                    // With no selected parts, every old road is appended as is, with no name check
                    // against roads already in newProject.
                    foreach (RoadDefinition road in oldProject.Roads)
                    {
                        newProject.Roads.Add(road);
                    }
                }
            }

            if (oldProject.LoadTopography)
            {
                if (oldProject.Topography != null)
                {
                    // The surface is matched by name, read through the topography's surface index
                    // into oldProject.Surfaces.
                    string name = oldProject.Surfaces[oldProject.Topography.TopographySurfaceId].Name;
                    bool insert = false;
                    for (int i = 0; i < newProject.Surfaces.Count; i++)
                    {
                        // On the first name match the topography is cloned, pointed at that
                        // surface's index in newProject, and its two corner points are cleared.
                        if (name == newProject.Surfaces[i].Name)
                        {
                            RoadDataModel.Topography.TopographyDefinition td = oldProject.Topography.Clone();
                            td.TopographySurfaceId = i;
                            td.TopographyLeftBottomPoint = null;
                            td.TopographyRightTopPoint = null;
                            newProject.Topography = td;
                            insert = true;
                            break;
                        }
                    }
                    // No surface of that name exists, so the old surface is appended and the
                    // topography's index is set to the new last position. Example: with 4 surfaces
                    // in newProject, the new one sits at 4 and TopographySurfaceId becomes 4.
                    if (!insert)
                    {
                        newProject.Surfaces.Add(oldProject.Surfaces[oldProject.Topography.TopographySurfaceId]);
                        newProject.Topography = oldProject.Topography;
                        newProject.Topography.TopographySurfaceId = newProject.Surfaces.Count - 1;
                    }

                }
                else
                {
                    // Without a topography definition, all old surfaces are appended, again
                    // without a name check.
                    foreach (var item in oldProject.Surfaces)
                    {
                        newProject.Surfaces.Add(item);
                    }
                }
            }
            return ok;
        }

        /// <summary>
        /// Positions found by name in newProject: road and alignment within Roads, plus group and
        /// element positions of the top and bottom vertical profiles.
        /// </summary>
        struct Indexes
        {
            public int RoadIndex;
            public int AlignmentIndex;
            public int BottomGroupIndex;
            public int BottomProfileIndex;
            public int TopProfileIndex;
            public int TopGroupIndex;

            /// <summary>
            /// A match needs both the road and the alignment; a road found by name without a
            /// matching alignment still counts as no match.
            /// </summary>
            public bool Exist()
            {
                if (RoadIndex != -1 && AlignmentIndex != -1)
                    return true;
                else
                    return false;

            }
        }

        private Indexes SearchForFirstAlignment(LandXMLProject newProject, LandXMLProject oldProject)
        {
            Indexes result = CompareSelectedAlignmentPart(newProject, oldProject);
            return result;
        }

        /// <summary>
        /// Finds the first road in newProject named like the selected part's road, then the first
        /// alignment in it named like the part's alignment, then profile groups and elements with
        /// the names the part references. The search stops after the first road with a matching
        /// name even when no alignment matches there, so RoadIndex can be set while AlignmentIndex
        /// stays -1.
        /// </summary>
        private Indexes CompareSelectedAlignmentPart(LandXMLProject newProject, LandXMLProject oldProject)
        {
            // When oldProject has no selected road parts, all indexes stay 0 and Exist()
            // returns true.
            Indexes result = new Indexes();

            if (oldProject.SelectedRoadParts.Count > 0)
            {
                AlignmentPart currentPart = oldProject.SelectedRoadParts[0].ParentAlignment;
                result.RoadIndex = -1;
                Alignment alignToChange = null;

                result.AlignmentIndex = -1;
                for (int i = 0; i < newProject.Roads.Count; i++)
                {
                    if (newProject.Roads[i].Name == currentPart.ParentAlignment.ParentRoad.Name)
                    {
                        RoadDefinition roadToChange = newProject.Roads[i];
                        result.RoadIndex = i;
                        for (int j = 0; j < newProject.Roads[i].Alignments.Count; j++)
                        {
                            if (newProject.Roads[i].Alignments[j].Name == currentPart.ParentAlignment.Name)
                            {
                                alignToChange = newProject.Roads[i].Alignments[j];
                                result.AlignmentIndex = j;
                                string nameProfileTopAlign = currentPart.ParentAlignment.VerticalProfile[currentPart.VerticalGroupIndex].Name;
                                string nameProfileTopElement = currentPart.ParentAlignment.VerticalProfile[currentPart.VerticalGroupIndex].ProfileAlignments[currentPart.VerticalProfileIndex].Name;

                                string nameProfileBottomAlign = string.Empty;
                                string nameProfileBottomElement = string.Empty;
                                if (currentPart.TopologyProfileIndex != -1 && currentPart.TopologyGroupIndex != -1)
                                {
                                    // The bottom names are read through the part's topology group
                                    // and profile indexes when they are set.
                                    nameProfileBottomAlign = currentPart.ParentAlignment.VerticalProfile[currentPart.TopologyGroupIndex].Name;
                                    nameProfileBottomElement = currentPart.ParentAlignment.VerticalProfile[currentPart.TopologyGroupIndex].ProfileAlignments[currentPart.TopologyProfileIndex].Name;
                                }

                                // The loop does not stop at a name match, so when several groups
                                // share a name the last one sets the profile index; top and bottom
                                // pairs are searched in the same pass.
                                for (int k = 0; k < alignToChange.VerticalProfile.Count; k++)
                                {
                                    if (alignToChange.VerticalProfile[k].Name == nameProfileTopAlign)
                                    {
                                        result.TopProfileIndex = k;
                                        for (int l = 0; l < alignToChange.VerticalProfile[k].ProfileAlignments.Count; l++)
                                        {
                                            if (alignToChange.VerticalProfile[k].ProfileAlignments[l].Name == nameProfileTopElement)
                                            {
                                                result.TopGroupIndex = l;
                                                break;
                                            }
                                        }
                                    }
                                    if (currentPart.TopologyProfileIndex != -1 && currentPart.TopologyGroupIndex != -1)
                                    {
                                        if (alignToChange.VerticalProfile[k].Name == nameProfileBottomAlign)
                                        {
                                            result.BottomProfileIndex = k;
                                            for (int l = 0; l < alignToChange.VerticalProfile[k].ProfileAlignments.Count; l++)
                                            {
                                                if (alignToChange.VerticalProfile[k].ProfileAlignments[l].Name == nameProfileBottomElement)
                                                {
                                                    result.BottomGroupIndex = l;
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                                break;
                            }
                        }
                        break;
                    }
                }

            }
            return result;
        }



        /// <summary>
        /// True when oldProject has exactly one selected part and any alignment of any road in
        /// newProject has the name of that part's ParentAlignment.ParentAlignment.
        /// </summary>
        private bool CompareWithCiv3D(LandXMLProject newProject, LandXMLProject oldProject)
        {
            bool result = false;
            if (oldProject.SelectedRoadParts.Count == 1)
            {
                string name = oldProject.SelectedRoadParts[0].ParentAlignment.ParentAlignment.Name;
                bool isFound = false;
                foreach (var item in newProject.Roads)
                {
                    if (!isFound)
                    {
                        foreach (var align in item.Alignments)
                        {
                            if (align.Name == name)
                            {
                                result = true;
                            }
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Collects the ObjectGuid of the first alignment of each road in ProjectSave, skipping
        /// roads without alignments. Returns true when ProjectNew has exactly one selected part
        /// whose ObjectGuid is in that list.
        /// </summary>
        private bool CompareByObjectGuid(LandXMLProject ProjectSave, LandXMLProject ProjectNew)
        {
            bool result = false;
            List<String> idlist = new List<string>();
            foreach (RoadDefinition item in ProjectSave.Roads)
            {
                if (item.Alignments.Count > 0)
                    idlist.Add(item.Alignments[0].ObjectGuid);
            }
            if (ProjectNew.SelectedRoadParts.Count == 1 &&
               (idlist.Contains(ProjectNew.SelectedRoadParts[0].ObjectGuid)))
                result = true;

            return result;
        }

        /// <summary>
        /// Needs newProject's name to start with the current project's name and both sources to be
        /// equal. Example: a new project named "Ring 2" passes against a current one named "Ring".
        /// Only then is the source-specific check run; for sources other than LandXML and Civil3D
        /// the result stays true.
        /// </summary>
        public bool Compare(LandXMLProject newProject, LandXMLProject currentOne)
        {
            Boolean result = true;

            result &= newProject.ProjectName.StartsWith(currentOne.ProjectName);
            result &= newProject.Source == currentOne.Source;

            if (result)
            {
                switch (newProject.Source)
                {
                    case RoadDataModel.Common.LandXMLProject.Sources.LandXML:
                        result = CompareWithCiv3D(newProject, currentOne);
                        break;
                    case RoadDataModel.Common.LandXMLProject.Sources.Civil3D:
                        result = CompareByObjectGuid(newProject, currentOne);
                        break;
                    default:
                        break;
                }
            }

            return result;
        }

    }
}
