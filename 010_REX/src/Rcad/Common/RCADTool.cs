/*
 * Provides drawing-level operations over objects whose IDs the trash tracks, resolving IDs to
 * AutoCAD entities through IdToAcadObj and its retry loop. Bounds are read in work units and
 * converted through Pref to the caller's unit; move, rotate and zoom convert their points through
 * Pref before handing them to the drawing. MoveAllObj rebuilds a named group from every trash ID
 * and sends a move command for it. The remaining methods are geometric helpers that choose which
 * bars and which outline points get drawn, plus access to the steel-profile dialog and list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Rcad.Common.Acad;
using RBCTCOMSERVERLib;
using System.Text;

namespace Rcad.Common
{
    public class RCADTool
    {
        RCADSystem _sys;
        /// <summary>
        /// Created in the constructor with the system reference; it is never replaced afterwards.
        /// </summary>
        internal ReinforcementTables.ReinforcementElementManager steelDraw;
        public RCADTool(RCADSystem _sys)
        {
            this._sys = _sys;
            this.steelDraw = new ReinforcementTables.ReinforcementElementManager(_sys);
        }

        /// <summary>
        /// Get RCADBoundary
        /// </summary>
        /// <param name="id">Object's ID from Trash</param>
        /// <param name="boundaryLD">Lower left corner in work units</param>
        /// <param name="boundaryRT">Upper right corner in work units</param>
        /// <returns>Success or false</returns>
        bool AcadBoundary(long id, out RCADPoint boundaryLD, out RCADPoint boundaryRT)
        {
            boundaryLD = new RCADPoint();
            boundaryRT = new RCADPoint();

            // An ID of zero or an unresolved entity reports failure with both corners left as
            // default points.
            if ((id == 0) ) return false;

            IRbctAcadEntity acadEntity = _sys.Tool.IdToAcadEnt(id);

            if (acadEntity == null) return false;

            object minPoint, maxPoint;

            // GetBoundingBox returns its corners as boxed double arrays; only X and Y are copied,
            // so the Z of the returned corners comes from the two-argument RCADPoint constructor.
            acadEntity.GetBoundingBox(out minPoint, out maxPoint);

            boundaryLD = new RCADPoint(((double[])minPoint)[0], ((double[])minPoint)[1]);
            boundaryRT = new RCADPoint(((double[])maxPoint)[0], ((double[])maxPoint)[1]);

            return true;
        }

        /// <summary>
        /// Get Boundary
        /// </summary>
        /// <param name="ids">Object's IDs from Trash</param>
        /// <param name="boundaryLD">Lower left corner in work units</param>
        /// <param name="boundaryRT">Upper right corner in work units</param>
        /// <returns>Success or false</returns>
        internal bool TryGetGroupBounds(long[] ids, out RCADPoint boundaryLD, out RCADPoint boundaryRT)
        {
            // Starting at positive and negative infinity lets the first valid box replace both
            // corners through Min and Max. The method returns true even when no ID yields a box,
            // in which case the corners stay infinite.
            boundaryLD = new RCADPoint(Double.PositiveInfinity, Double.PositiveInfinity, Double.PositiveInfinity);
            boundaryRT = new RCADPoint(Double.NegativeInfinity, Double.NegativeInfinity, Double.NegativeInfinity);
            RCADPoint pLD, pRT;
            foreach (long id in ids)
                if (AcadBoundary(id, out pLD, out pRT))
                {
                    boundaryLD = RCADPoint.Min(boundaryLD, pLD);
                    boundaryRT = RCADPoint.Max(boundaryRT, pRT);
                }

            return true;
        }

        public RCADBoundary Boundary(long _id)
        {
            return Boundary(_id, _sys.Pref.Unit.User);
        }
        public RCADBoundary Boundary(long _id, EUnit destUnit)
        {
            RCADBoundary bound = new RCADBoundary();
            // Throws when the single ID is zero or does not resolve to an entity; otherwise the
            // work-unit box is converted to destUnit.
            if (AcadBoundary(_id, out bound.Min, out bound.Max))
            {
                return _sys.Pref.Convert(bound, _sys.Pref.Unit.Work, destUnit);
            }
            throw new Exception(RCADTXT.RCAD_EXCEPTION + RCADTXT.BOUNDARY_ERROR);
        }
        public RCADBoundary Boundary(long[] _id)
        {
            return Boundary(_id, _sys.Pref.Unit.User);
        }
        public RCADBoundary Boundary(long[] _id, EUnit destUnit)
        {
            RCADBoundary bound = new RCADBoundary();
            // The group overload reaches the conversion whenever TryGetGroupBounds returns true,
            // which it does for any input, so the exception below is not reached from this path.
            if (TryGetGroupBounds(_id, out bound.Min, out bound.Max))
            {
                return _sys.Pref.Convert(bound, _sys.Pref.Unit.Work, destUnit);
            }
            throw new Exception(RCADTXT.RCAD_EXCEPTION + RCADTXT.BOUNDARY_ERROR);
        }

        public void MoveAllObj()
        {
            string groupName = "REVITGROUP";

            // Turning off group picking lets the command select the group's members individually.
            _sys.ThisDrawing.Application.Preferences.Selection.PickGroup = false;
            // A null group means neither deletion nor creation succeeded, and nothing is moved.
            IRbctAcadGroup acadGroup = RecreateGroup(groupName);
            if(acadGroup == null) return;

            ArrayList allObjIDs = _sys.Trash.GetIdList();

            _AppendGroup(acadGroup, allObjIDs);

           

            try{
            // The log is informational; any failure while printing it is ignored so the move still
            // runs.
            DisplayLog(allObjIDs.Count, acadGroup.Count);
            }catch{}
            


            // move
            _sys.ThisDrawing.SendCommand("_move\r_group\r" + groupName + "\r\r0,0,0\r");
        }
        /// <summary>
        /// Prints the trash and group counts inside a star frame on the steel-tools output. For
        /// example, if the longest line is "ACADGROUP: 12" at 13 characters, the top and bottom
        /// borders become 15 stars and each inner line is prefixed with "* ". Any exception while
        /// printing is swallowed.
        /// </summary>
        private void DisplayLog(
            int nCount1,int nCount2)
        {
            int maxLen = 0;
            int i;
            string[] str = { "", RCADTXT.TOTAL + ":", RCADTXT.TRASH + nCount1.ToString(), RCADTXT.ACADGROUP + nCount2.ToString(),"" };
            for (i = 0; i < str.Length; ++i)
            {
                maxLen = Math.Max(maxLen, str[i].Length);
            }

            // The frame is two characters wider than the longest text line, matching the "* "
            // prefix added to the inner lines.
            str[0] = new String('*', maxLen + 2);
            maxLen = str[0].Length;
            str[str.Length - 1] = str[0];
            for (i = 1; i < str.Length - 1; ++i)
            {
                str[i] = "* "+ str[i];
            }

            try{
            IRbCSTools tools = _sys.ObjRcad.GetSteelTools();
            if(tools== null)return;
            _sys.ObjRcad.GetSteelTools().printString("\r");
            for (i = 0; i < str.Length; ++i)
            {
                tools.printString(str[i] + "\r");
            }

            }
            catch{}
        }

        /// <summary>
        /// Delete exists object & Create new autocad group for selecting object
        /// </summary>
        /// <param name="groupName">groupname</param>
        /// <returns>autocad group object</returns>
        private IRbctAcadGroup RecreateGroup(string groupName)
        {
            try
            {
                // The indexer throws when no group has this name; the empty catch below turns that
                // into the plain create path.
                IRbctAcadGroup groups = _sys.ThisDrawing.Groups[groupName];
                if (groups.Count > 0)
                {
                    IRbctAcadEntity[] revItems = new IRbctAcadEntity[groups.Count];

                    // Members are read with indices 1 through Count, so revItems[i] holds groups[i
                    // + 1]; the group is emptied and updated before Delete.
                    for (int i = (groups.Count - 1); i >= 0; i--)
                    {
                        revItems[i] = groups[i + 1];
                    }

                    ((IRbctAcadGroup)groups).RemoveItems(revItems);
                    ((IRbctAcadGroup)groups).Update();
                }
                groups.Delete();
            }
            catch { };

            try
            {
                // Returns null instead of throwing when the group cannot be added.
                return _sys.ThisDrawing.Groups.Add(groupName);
            }
            catch
            {
                return null;
            }

        }

        /// <summary>
        /// Append object to group from ids
        /// </summary>
        /// <param name="acadGroup">autocad group object</param>
        /// <param name="arrIDs">object ids</param>
        private void _AppendGroup(
            IRbctAcadGroup acadGroup
            , ArrayList arrIDs)
        {

            IRbctDrawContextMngr dcm = _sys.ObjRcad.GetDrawingContextMngr();


            long[] ids = new long[arrIDs.Count];
            // ToArray(typeof(long)) requires every element to be a boxed long, which holds for the
            // keys GetIdList returns from the trash.
            arrIDs.ToArray(typeof(long)).CopyTo(ids, 0);
            long id;
            ArrayList arrObjs = new ArrayList();
            for (int i = 0; i < ids.Length; ++i)
            {
                id = ids[i];
                if (id == 0) continue;
                IRbctAcadEntity obj = null;

                // A failed lookup is attempted once more; an ID that fails twice, or resolves to
                // null, is left out of the group instead of aborting the append.
                try
                {
                    obj = _sys.Tool.IdToAcadEnt(id);
                }
                catch 
                {
                    try
                    {
                        obj = _sys.Tool.IdToAcadEnt(id);
                    }
                    catch {}
                }
                if (obj != null) arrObjs.Add(obj);

            }


            // All resolved entities are appended in one call; with no entities an empty array is
            // passed.
            acadGroup.AppendItems(arrObjs.ToArray(typeof(IRbctAcadEntity)));
        }

        public IRbctAcadObject IdToAcadObj(long id)
        {
            IRbctAcadObject res = null;
            int loopCount = 0;
            // Each exception from ObjectIdToObject counts as one attempt; the method returns null
            // on the eleventh failure, or on the first failure when id is zero.
            while (res == null)
            {
                try
                {
                    res = _sys.ThisDrawing.ObjectIdToObject((int)id);
                }
                catch (Exception)
                {
                    if (++loopCount > 10 || id == 0) return null;
                }
            }
            return res;
        }
        public IRbctAcadEntity IdToAcadEnt(long id)
        {
            IRbctAcadEntity res = null;
            // IdToAcadObj returns null rather than throwing, so this catch mainly wraps a failed
            // cast, for instance when the ID names a non-entity object, adding the type the trash
            // recorded for the ID.
            try
            {
                res = (IRbctAcadEntity)IdToAcadObj(id);
            }
            catch (Exception ex)
            {
                throw new Exception(RCADTXT.RCAD_EXCEPTION + RCADTXT.OBJECT_DoNot_EXIST + " " + _sys.Trash.GetObjectType(id), ex);
            }
            return res;
        }
        public IRbctRbcrRcadEntity IdToRcadEnt(long id)
        {
            IRbctRbcrRcadEntity res = null;
            try
            {
                res = (IRbctRbcrRcadEntity)IdToAcadObj(id);
            }
            catch (Exception ex)
            {
                throw new Exception(RCADTXT.RCAD_EXCEPTION + RCADTXT.OBJECT_DoNot_EXIST + " " + _sys.Trash.GetObjectType(id), ex);
            }
            return res;
        }


        
        public void Activate()
        {
            _sys.ObjRcad.GetSynchronizationMngr().SetRcadForegroundWindow();
            _sys.ObjRcad.GetSynchronizationMngr().SetRcadActiveWindow();
            _sys.ObjRcad.GetSynchronizationMngr().SetRcadFocus();
            
        }

        public void ZoomWindow(RCADPoint pLeftBottom, RCADPoint pRightTop)
        {
            // Both corners pass through Pref.Convert before reaching ZoomWindow.
            _sys.ThisDrawing.Application.ZoomWindow(_sys.Pref.Convert(pLeftBottom.ToArray()), _sys.Pref.Convert(pRightTop.ToArray()));
        }

        public void ZoomAll()
        {
            _sys.ThisDrawing.Application.ZoomExtents();
        }

        public void ZoomCurrent()
        {
            // The bounds come back in the user unit, so the 100 margin on X and Y is also in user
            // units; an empty trash leaves infinite corners.
            RCADBoundary br = Boundary(_sys.Trash.GetIds());
            RCADPoint d = new RCADPoint(100, 100, 0);
            ZoomWindow(br.Min - d, br.Max + d);
        }

        public void MouseWait()
        {
            _sys.ObjRcad.GetSynchronizationMngr().BeginWaitCursor();
        }

        public void MouseArrrow()
        {
            _sys.ObjRcad.GetSynchronizationMngr().EndWaitCursor();
        }

        public double OnScreenLen(double _len)
        {
            return OnScreenLen(_len, _sys.Pref.Unit.User, _sys.Pref.Unit.User);
        }
        public double OnScreenLen(double _len,EUnit _srcUnit, EUnit _destUnit)
        {
            // Scales the length by Pref.Scale first, then converts units; with scale 50 and length
            // 2, the value 100 is what gets converted from _srcUnit to _destUnit.
            double tmpLen = _len * _sys.Pref.Scale;
            return _sys.Pref.Convert(tmpLen, _srcUnit, _destUnit);
        }

        /// <summary>
        /// to move child object by '_vec'
        /// </summary>
        public void MoveObject(long ID, RCADVector _vec)
        {
            long[] id = new long[1];
            id[0] = ID;

            MoveObject(id, _vec);
        }
        public void MoveObject(long[] ID, RCADVector _vec)
        {
            // Start and end are converted once and reused for every entity, so all objects move by
            // the same displacement.
            double[] _dOrigin = _sys.Pref.Convert(_vec.Start.ToArray());
            double[] _dDest = _sys.Pref.Convert(_vec.End.ToArray());

            for (int nCount = 0; nCount < ID.Length; ++nCount)
            {
                IRbctAcadEntity pAcadEntity = this.IdToAcadEnt(ID[nCount]);
                if (pAcadEntity != null)
                {
                    // A failed move on one entity is swallowed and the loop continues with the
                    // next ID; an ID that does not resolve to an entity still throws from
                    // IdToAcadEnt.
                    try
                    {
                        pAcadEntity.Move(_dOrigin, _dDest);
                    }
                    catch (Exception e)
                    {
                        if (e.Message != "")
                            pAcadEntity = null;
                    }
                } //end if(..)
            }
        }//end void MoveObject(...)

        public void RotateObject(long ID, RCADPoint _org, double _alpha)
        {
            long[] id = new long[1];
            id[0] = ID;
            RotateObject(id, _org, _alpha);
        }

        public void RotateObject(long[] ID, RCADPoint _org, double _alpha)
        {
            // The pivot is converted once and _alpha is passed unchanged to Rotate for every
            // entity; failures per entity are swallowed as in MoveObject.
            double[] dOrigin = _sys.Pref.Convert(_org.ToArray());

            for (int nCount = 0; nCount < ID.Length; ++nCount)
            {
                IRbctAcadEntity pAcadEntity = this.IdToAcadEnt(ID[nCount]);
                if (pAcadEntity != null)
                {
                    try
                    {
                        pAcadEntity.Rotate(dOrigin, _alpha);
                    }
                    catch (Exception e)
                    {
                        if (e.Message != "")
                            pAcadEntity = null;
                    }
                } //end if(..)
            }
        }//end void RotateObject(...)


        /// <summary>
        /// Keeps in list the indices of the bars to draw: among bars whose first points lie closer
        /// than two diameters apart in X, the one farther from _mid in X wins. For example, with
        /// _mid.X = 0 and a diameter of 10, a kept bar at X = 5 is replaced by a new bar at X =
        /// -12, since their gap 17 is under 20 and 12 is farther than 5. The list is changed in
        /// place and also returned.
        /// </summary>
        public ArrayList SelectBarsToDraw(ref ArrayList list, RCADPointArray[] ptaBar, RCADPoint _mid, double[] _diam)
        {
            for (int i = 0; i < ptaBar.Length; i++)
            {
                if (ptaBar[i] != null)
                {
                    bool toAdd = true;
                    int index = -1;
                    for (int j = 0; j < list.Count; j++)
                    {
                        // The list holds boxed int indices into ptaBar, so entries must be ints
                        // and refer to non-null bars.
                        RCADPointArray ptaRealBar = ptaBar[(int)list[j]];
                        // The spacing limit uses the diameter of the candidate bar i, not that of
                        // the bar already kept.
                        if (Math.Abs(ptaBar[i][0].X - ptaRealBar[0].X) < 2 * _diam[i])
                        {
                            if (Math.Abs(_mid.X - ptaBar[i][0].X) > Math.Abs(_mid.X - ptaRealBar[0].X))
                            {
                                index = j;
                            }
                            else
                            {
                                // A candidate that is not farther from the middle than a close
                                // kept bar is rejected at once, and no earlier replacement is
                                // applied.
                                index = -1;
                                toAdd = false;
                                break;
                            }
                        }//end if(..)
                    }//end for (...)
                    if (index > -1)
                    {
                        // Only the last close bar that lost to the candidate is removed before the
                        // candidate is added.
                        list.RemoveAt(index);
                    }
                    if (toAdd)
                    {
                        list.Add(i);
                    }
                }//end if(..)
            }//end for(..)

            return list;
        }//end ArrayList SelectBarsToDraw(...)


        public void VerifyBarHooks(ref RCADPointArray _bar, RCADPoint _mid, ref int _hook1, ref int _hook2)
        {
            // Bars with fewer than two points are left untouched.
            if (_bar.Count < 2) return;
            RCADVector vBarInf = new RCADVector(_bar[0], _bar[1]).Normal;
            // When the X of the first segment's Normal vector and the X offset from the first
            // point to _mid have opposite signs, the points are reversed and the two hook values
            // swapped so each hook stays with its end.
            if ((vBarInf.X * (_mid.X - _bar[0].X)) < 0)
            {
                _bar.Reverse();
                int iTmp = _hook1;
                _hook1 = _hook2;
                _hook2 = iTmp;
            }
        }//end void VerifyBarHooks(...)

        /// <summary>
        /// Returns indices of outline points that no other outline edge hides along view. The copy
        /// is flattened to Z = 0 so the caller's array is not changed.
        /// </summary>
        public ArrayList FindVisiblePointsIndex(RCADPointArray _pta, RCADVector view)
        {
            RCADPointArray ptaCenter = new RCADPointArray(_pta);

            ptaCenter.Z = 0;
            ArrayList result = new ArrayList();

            for (int i = 0; i < ptaCenter.Count; ++i)
            {
                bool flag = true;
                // With n points, j runs over n - 2 edges starting at point i + 1 and wrapping past
                // the end, which covers every closed-outline edge except the two that touch point
                // i; for a triangle only the opposite edge is tested.
                for (int j = 0; j < ptaCenter.Count - 2; ++j)
                {
                    int ind = i + j + 1; ind = (ind < ptaCenter.Count) ? ind : ind - ptaCenter.Count;
                    RCADPoint p0 = ptaCenter[ind]; ind++; ind = (ind < ptaCenter.Count) ? ind : ind - ptaCenter.Count;
                    RCADPoint p1 = ptaCenter[ind];
                    RCADVector v = new RCADVector(p0, p1);
                    if ((v.Length != 0))
                    {
                        // A null projection skips this edge.
                        RCADPoint p = v.Project(ptaCenter[i], view);
                        if ((RCADPoint)null == p) continue;
                        RCADVector t = new RCADVector(p0, p);
                        double lv = v.ProductScalar(t);
                        // The projection counts as lying on the edge when it is not behind p0
                        // along v and no farther from p0 than the edge length.
                        if (!(lv < 0) && !(t.Length > v.Length))
                        {//Projection lies on the boundary segment
                            t = new RCADVector(ptaCenter[i], p);
                            lv = view.ProductScalar(t);
                            // A point is hidden when the offset from it to its projection on an
                            // edge does not point along view, that is when the dot product is zero
                            // or negative; one such edge is enough to drop the point.
                            if (!(lv > 0))
                            {
                                flag = false;
                                break;
                            }
                        }
                    }
                }
                if (flag)
                {
                    result.Add(i);
                }
            }
            return result;
        }
        #region STEEL PROFILES
        public void SteelProfilesDialogRun()
        {
            RCADSteelProfileManager manager = new RCADSteelProfileManager(_sys);
            manager.SelectProfiles();
        }
        public void SteelProfilesArrayCreate(string currentname,out List<RCADSteelProfile> profiles,out int currentindex)
        {
            RCADSteelProfileManager manager = new RCADSteelProfileManager(_sys);

            profiles = manager.GetProfiles();
            // The index stays 0 when the list is null, the name is empty or no profile matches;
            // otherwise it is the position of the first profile with that name.
            currentindex = 0;
            if (profiles != null)
            {
                if (currentname != "")
                {
                    for (int i = 0; i < profiles.Count; i++)
                    {
                        if (profiles[i].Name == currentname)
                        {
                            currentindex = i;
                            return;
                        }
                    }
                }
            }
        }
        #endregion
    }
}
