/*
 * Turns curves into plate profiles, each an outer outline with holes. CreateProfile tessellates
 * the curves in order and appends their points to a running PlateItem, opening a new item once the
 * previous one returns to its first point; each curve is also stored on the item it fed. The first
 * item becomes the first profile. Each later item becomes a hole of every profile whose outline
 * holds all its points, or a new profile when none does.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Common.Geometry;

namespace REX.ModelSynch.Rvt
{
    public class PlateObject
    {
        public List<PlateContour> profiles;

        public PlateObject()
        {
            profiles = new List<PlateContour>();
        }

        /// <summary>
        /// Создание профиля из CurveArray, предварительно его нужно перевести в CurveList
        /// </summary>
        public static PlateObject CreateProfile(IList<Curve> cuArr)
        {
            /// Создаем лист контуров
            List<PlateItem> cuList = new List<PlateItem>();
            PlateItem tmpItem = new PlateItem();
            // First point of the current loop; a later point equal to it closes the loop instead
            // of being stored again.
            REXxyz tmpP = new REXxyz();
            // subj counts points within the current curve, with 1 meaning its first point. iCheck
            // is 1 when the next curve must start a new loop, and is later reused as a list index.
            int subj = 1;
            int iCheck = 1;
            int next = 1;


            if (cuArr.Count > 0)
            {///из кривых собираем контура, что бы определить его внешний и внутренние контуры.
                foreach (Curve tmpCurve in cuArr)
                {
                    subj = 1;
                    IList<XYZ> tmpList = tmpCurve.Tessellate();
                    for (next = 0; next < tmpList.Count; next++)
                    {
                        REXxyz pt = getNewXYdbl(tmpList[next]);

                        if (subj == 1 && iCheck == 1)
                        {
                            tmpItem = new PlateItem();
                            tmpP = getNewXYdbl(tmpList[next]);
                            cuList.Add(tmpItem);
                            tmpItem.globalCoords.Add(pt);
                            subj++;
                            continue;
                        }

                        // The first point of a continuing curve is dropped without a check, which
                        // fits only curves that are joined end to start. For example, A-B, B-C,
                        // C-D, D-A give one loop A, B, C, D holding all four curves.
                        if (subj == 1)
                        {
                            ///приказ странной формулировки, но без него будут дубликаты точек подряд
                            subj++; iCheck++;
                        }
                        else
                        {///сохраняем первую точку контура и не даем сохранить ее повторно в конец того же контура.
                            if (REXGeomUtilityBase.CheckTheSamePoint(pt.getDblArray(), tmpP.getDblArray()))
                            {
                                // Resetting iCheck makes the next curve's first point start a new
                                // loop. A loop that never meets its first point keeps absorbing
                                // the following curves.
                                iCheck = 1;
                                continue;
                            }
                            else
                            {
                                REXxyz newP = new REXxyz(pt);
                                tmpItem.globalCoords.Add(newP);
                                subj++;
                                iCheck++;
                            }
                        }
                    }
                    tmpItem.Curves.Add(tmpCurve);
                }
            }

            PlateObject retList = new PlateObject();

            if (cuList.Count > 0)
            {
                retList.profiles.Add(new PlateContour(cuList[0]));

                if (cuList.Count > 1)
                {
                    iCheck = 1;
                    // Each loop is tested only against profiles made before it, so an outer
                    // outline listed after its inner one does not take that one as a hole.
                    for (; iCheck < cuList.Count; iCheck++)
                    {
                        PlateItem tmpP1 = cuList[iCheck];

                        bool subj1 = false;
                        foreach (PlateContour tmpKt in retList.profiles)
                        {
                            if (tmpKt.main_shape.IsContourInsideMe(tmpP1.globalCoords))
                            {
                                subj1 = true;
                                tmpKt.holes.Add(tmpP1);
                            }
                        }
                        if (!subj1)
                        {
                            retList.profiles.Add(new PlateContour(tmpP1));
                        }
                    }
                }
            }
            else
            {
                // When no points were produced at all, for example from an empty curve list, the
                // method returns null rather than an empty object.
                return null;
            }

            return retList;
        }

        public static REXxyz getNewXYdbl(XYZ in_RevPt)
        {
            double xNew = in_RevPt.X;
            double yNew = in_RevPt.Y;
            double zNew = in_RevPt.Z;
            return new REXxyz(xNew, yNew, zNew);
        }
    }
}
