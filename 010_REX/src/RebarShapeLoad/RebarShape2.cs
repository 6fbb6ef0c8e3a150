/*
 * Holds one reinforcement bar shape on top of the inherited layout and moves it between this model
 * and the bar objects of a reinforcement collection. BuildBars writes the shape into the first
 * bar's editor data as template parameters, a one-segment circle, or segment points from point
 * group 0. It then sets hooks, directions, position and span, and places the remaining positions
 * as offset copies of that first bar. ReadBarData goes the other way: it reads the shape code,
 * hooks, template dimensions and abstract geometry back into point group 0, the shape frame and
 * the hook orientations. CopyShapeFrom reuses another shape's points by mapping them through both
 * shapes' frames, and the equality members compare shapes by settings, segment lengths and first
 * position.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using REX.Common.Geometry;
using REX.ContentGenerator.Families;

namespace RebarShapeLoad
{
    /// <summary>
    /// A bar layout extended with a shape code, point groups, named dimensions and a shape frame,
    /// plus conversion to and from bar objects of a reinforcement collection.
    /// </summary>
    class RebarShape2 : RebarModel.RebarLayout
    {
        /// <summary>
        /// Degrees per radian (180 divided by pi). Hook angles are divided by it when written and
        /// multiplied by it when read, so StartHook and EndHook keep their angles in degrees.
        /// </summary>
        private const double RadToDeg = 57.2957795131;
        #region atributy

        /// <summary>
        /// Shape code passed to Add2 and read back from the bar's code attribute. The value
        /// "RoundStirrup" selects the circle path in BuildBars and is sent there as an empty code;
        /// BuildBars can also clear it when Add2 keeps failing.
        /// </summary>
        protected string ShapeCode2;

        /// <summary>
        /// parametr členěného modelu
        /// </summary>
        protected List<List<RobotGeometry.RobotPoint>> PointGroups;

        /// <summary>
        /// Named shape dimensions. ReadBarData fills them by name from the template parameters,
        /// dividing each value by 1000, and BuildBars takes half of A as the circle radius of a
        /// round stirrup.
        /// </summary>
        public REX.ContentGenerator.Families.REXRebarShapeDimensions Dimensions = null;  // IRebarShapeDimensions

        /// <summary>
        /// Frame of the shape points: origin at the bar position, X axis DirectionY, Y axis
        /// DirectionZ. It is set by ReadBarData and CopyShapeFrom, and CopyShapeFrom reads the
        /// source shape's frame to bring that shape's points back to local coordinates.
        /// </summary>
        public REX.Common.Geometry.TransformDbl ShapeTransform; // LCS bodů - ostatních než první bod řady
        /// <summary>
        /// Three components taken from the template's X vector and turned into global coordinates
        /// with the shape frame in ReadBarData. The copy constructor copies it element by element.
        /// </summary>
        public double[] XAxisVector;  // XYZ směr X bodů - ostatních než první bod řady

        /// <summary>
        /// Optional span for each position index, used only for spiral and generic stirrup bar
        /// types. A position with no entry here falls back to the inherited Span.
        /// </summary>
        public List<short> Spans = new List<short>();

        #endregion

        #region Konstruktory

        /// <summary>
        /// Konstruktor pro Deserializaci
        /// </summary>
        public RebarShape2()
            : base()
        {
            // Every field starts non-null, so the accessors can be used straight after
            // construction. PointGroups starts empty, so GetPointGroup(0) returns null until a
            // group is set.
            ShapeCode2 = "";
            this.PointGroups = new List<List<RobotGeometry.RobotPoint>>();
            Dimensions = new REX.ContentGenerator.Families.REXRebarShapeDimensions();
            ShapeTransform = new REX.Common.Geometry.TransformDbl();
            XAxisVector = new double[3];
        }

        /// <summary>
        /// Same initial state as the parameterless constructor; the flag is passed only to the base
        /// layout.
        /// </summary>
        public RebarShape2(bool LongBar) : base(LongBar)
        {
            ShapeCode2 = "";
            this.PointGroups = new List<List<RobotGeometry.RobotPoint>>();
            Dimensions = new REX.ContentGenerator.Families.REXRebarShapeDimensions();
            ShapeTransform = new REX.Common.Geometry.TransformDbl();
            XAxisVector = new double[3];
        }

        /// <summary>
        /// Copies the source's shape data after the base copy of its layout data.
        /// </summary>
        public RebarShape2(RebarShape2 source)
            : base(source)
        {
            ShapeCode2 = source.GetShapeCode2();
            // Point groups are rebuilt point by point through the point copy constructor, so
            // editing this shape's group lists does not change the source's lists.
            PointGroups = new List<List<RobotGeometry.RobotPoint>>();
            foreach (List<RobotGeometry.RobotPoint> fr in source.PointGroups)
            {
                List<RobotGeometry.RobotPoint> xy = new List<RobotGeometry.RobotPoint>();
                foreach (RobotGeometry.RobotPoint op in fr)
                {
                    xy.Add(new RobotGeometry.RobotPoint(op));
                }
                this.PointGroups.Add(xy);
            }
            // Dimensions and the frame go through their own copy constructors. The X axis is
            // copied into a fresh three-element array, so the source array must hold at least
            // three values.
            Dimensions = new REX.ContentGenerator.Families.REXRebarShapeDimensions(source.Dimensions);
            ShapeTransform = new REX.Common.Geometry.TransformDbl(source.ShapeTransform);
            XAxisVector = new double[3];
            source.XAxisVector.CopyTo(XAxisVector, 0);
            // Spans is created at its declaration, so the source's entries are appended to an
            // empty list here.
            foreach (short ja in source.Spans)
                Spans.Add(ja);
        }
        #endregion

        #region přístup k atributům

        /// <summary>
        /// bc30451 nelze přidat set akci
        /// </summary>
        /// <returns></returns>
        public string GetShapeCode2()
        {
            return ShapeCode2;
        }
        /// <summary>
        /// Called by ReadBarData with the code read from the bar's code attribute.
        /// </summary>
        internal void SetShapeCode(string a)
        {
            ShapeCode2 = a;
        }

        /// <summary>
        /// Returns the stored list itself, so changes the caller makes to it change this shape. Any
        /// index outside 0..Count-1 gives null, and callers that read Count on group 0 need that
        /// group to be set first.
        /// </summary>
        public List<RobotGeometry.RobotPoint> GetPointGroup(int a)
        {
            if (a >= 0 && a < this.PointGroups.Count)
            {
                return this.PointGroups[a];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Replaces group a when it exists. Any larger index appends the list at the end instead of
        /// at position a, and a negative index changes nothing. Example: with two groups, index 5
        /// adds the list as group 2. Returns the live list of groups.
        /// </summary>
        public List<List<RobotGeometry.RobotPoint>> SetPointGroup(int a, List<RobotGeometry.RobotPoint> b)
        {
            if (a >= 0 && a < this.PointGroups.Count)
            {
                this.PointGroups[a] = b;
            }
            else if (a >= 0)
            {
                this.PointGroups.Add(b);
            }
            return this.PointGroups;
        }

        /// <summary>
        /// Flattens group a into x, y, z triples, three values per point in point order. An index
        /// out of range gives null, and an empty group gives an empty array.
        /// </summary>
        public double[] GetCoordinates(int a)
        {
            if (a >= 0 && a < this.PointGroups.Count)
            {
                double[] ret = new double[3 * this.PointGroups[a].Count];
                int i = 0;
                foreach (RobotGeometry.RobotPoint bod in this.PointGroups[a])
                {
                    ret[i * 3] = bod.GetX();
                    ret[i * 3 + 1] = bod.GetY();
                    ret[i * 3 + 2] = bod.GetZ();
                    i++;
                }
                return ret;
            }
            else
            {
                return null;
            }
        }

        #endregion

        /// <summary>
        /// Builds bars without progress reporting and with IsParametric set to false, passing b on
        /// to BuildBars unchanged.
        /// </summary>
        public butl.RCReinforcingBar CreateBar(butl.IRCReinforcingBars a, double b)
        {
            return CreateBarWithProgress(a, b, null);
        }

        /// <summary>
        /// Same as CreateBar but steps c once per position; IsParametric is set to false.
        /// </summary>
        public butl.RCReinforcingBar CreateBarWithProgress(butl.IRCReinforcingBars a, double b, IREXProgress c)
        {
            return BuildBars(a, b, c, false);
        }

        /// <summary>
        /// přidání shapě do rebarsu s budoucno přepínačem isParametric
        /// </summary>
        /// <param name="a">rebars</param>
        /// <param name="b">prut</param>
        /// <param name="c">progressBar</param>
        /// <param name="d">isParametric</param>
        /// <returns></returns>
        public butl.RCReinforcingBar BuildBars(butl.IRCReinforcingBars a, double b, IREXProgress c, bool d)
        {
            // Without a collection nothing is built and null is returned.
            if (a != null)
            {
                string code = "";
                bool isRound = false;
                // RoundStirrup is not passed on as a code. Add2 gets an empty code, and isRound
                // sends the first bar down the circle branch.
                if (ShapeCode2 == "RoundStirrup")
                {
                    code = "";
                    isRound = true;
                }
                else
                {
                    code = ShapeCode2;
                }

                // p counts positions. Only the first position creates and configures a bar; every
                // later one is a copy of barFirst moved by its offset, so barFirst is set before
                // any copy is made.
                int p = -1;
                butl.RCReinforcingBar barFirst = null;
                butl.RCReinforcingBar barRet = null;
                // With no positions the loop does not run and null is returned.
                foreach (RobotGeometry.RobotPoint position in this.Positions)
                {
                    p++;

                    if (p == 0)
                    {
                        // A zero bend radius passes Type.Missing as the last argument of Add2.
                        // Otherwise 0.001 is passed and up to three attempts are made, each one
                        // only if the one before returned null.
                        if (BendRadius == 0)
                        {
                            barRet = a.Add2(code,
                                            BarType,
                                            BarSubType,
                                            b,
                                            System.Type.Missing);
                        }
                        else
                        {
                            // First attempt: the shape code, bar type and subtype as requested.
                            if (barRet == null)
                            {
                                barRet = a.Add2(code,
                                                BarType,
                                                BarSubType,
                                                b,
                                                0.001);
                            }

                            // Second attempt: subtype 0 instead of BarSubType.
                            if (barRet == null)
                            {
                                barRet = a.Add2(code,
                                                BarType,
                                                0,
                                                b,
                                                0.001);
                            }

                            // Last attempt: no code at all. ShapeCode2 is cleared as well, so the
                            // branch below skips the template parameters; a non-round shape is
                            // then described through point group 0.
                            if (barRet == null)
                            {
                                code = "";
                                ShapeCode2 = "";
                                barRet = a.Add2(code,
                                                BarType,
                                                BarSubType,
                                                b,
                                                0.001);
                            }
                        }

                        // If every attempt failed, no bar exists and null is returned before any
                        // position is placed.
                        if (barRet == null)
                        {
                            return null;
                        }

                        // The editor is opened on the new bar. The data below is written first,
                        // then attached with SetROBarEditor and refreshed, and every return after
                        // this point closes the editor first.
                        ROBarShapeDbLib.IROBarEditor editor = (ROBarShapeDbLib.IROBarEditor)barRet.GetROBarEditor(false);
                        ROBarShapeDbLib.IRbctData data = editor.GetData();
                        ROBarShapeDbLib.IRbctAttribute attribute = null;
                        short segment = 0;

                        // A named, non-round shape is driven by its template: the values in
                        // Attributes fill the template parameters in order, multiplied by 1000.
                        if (!isRound && ShapeCode2 != "")
                        {
                            // tvar uzivatelský s víc parametry
                            int boundSegCount = data.GetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT");
                            // segment is the template parameter index. The loop stops once the
                            // index passes the number of boundary segments, so extra attributes
                            // are ignored. Example: five attributes and three boundary segments
                            // write parameters 0, 1 and 2 only.
                            foreach (App.Labels.LabeledValue item in Attributes)
                            {
                                if (segment > boundSegCount - 1)
                                    break;

                                data.GetAttribute("RBCR_ATT_BAR_TEMPLATE_PARAM", segment).SetDoubleValue("RBCR_PAR_SHAPEPARAM", item.GetValue() * 1000, -1);
                                segment++;
                            }

                            // Radii are written only for a bend radius above 0.001. The first and
                            // last segments take half the hook's Z value when that hook's angle is
                            // non-zero, and the others take half of BendRadius. Because of that
                            // halving, the BendRadius field holds twice the editor radius. All
                            // values are multiplied by 1000.
                            if (BendRadius > 0.001)
                            {
                                // úprava ohybů zakulacených - poloměry
                                int nCount = data.GetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT");
                                for (segment = 0; segment < nCount; segment++)
                                {
                                    attribute = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", segment);
                                    if (segment == 0 && StartHook.GetX() != 0)
                                    {
                                        // poloměr ohybu na začátku
                                        attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * StartHook.GetZ() * 1000, -1);
                                    }
                                    else if (segment == nCount - 1 && EndHook.GetX() != 0)
                                    {
                                        // poloměr ohybu na konci
                                        attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * EndHook.GetZ() * 1000, -1);
                                    }
                                    else
                                    {
                                        attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * BendRadius * 1000, -1);
                                    }

                                }
                            }
                        }
                        else if (isRound && Dimensions.A > 0.001)
                        {
                            // speciální parametrický tvar
                            attribute = data.GetAttribute("RBCR_ATT_BAR_GEN", -1);
                            // A round stirrup with diameter A above 0.001 is written as one
                            // circular boundary segment, with a general bar type and an identity
                            // local frame. The three circle points below are given in that frame.
                            attribute.SetLongValue("RBCR_PAR_BAR_TYPE", 2, -1);  // = 1 přímý, 2 obecný
                            attribute.SetLongValue("RBCR_PAR_BAR_ETYP", 1, -1);  // = 1 na povrch, 2 výsečí

                            attribute = data.GetAttribute("RBCR_ATT_LCS", 0);
                            double[,] matrix = { { 1, 0, 0, 0 }, { 0, 1, 0, 0 }, { 0, 0, 1, 0 }, { 0, 0, 0, 1 } };
                            attribute.SetMatrix3dValue("RBCR_PAR_MATRIX", matrix, -1);

                            // One boundary segment of type 2. ReadBarData reads a single type 2
                            // segment in the abstract geometry back as a circle.
                            data.SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", 1); // 1 úsek
                            attribute = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 0);
                            attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE", 2, -1);   // 1 přímka, 2 kružnice

                            // cr is the circle radius, half of A. The circle centre yx is (0, -cr,
                            // 0), so the first point lands at the origin.
                            double cr = 0.5 * Dimensions.A;
                            double hx = Dimensions.B;

                            // bod 1 - levý dolní
                            RobotGeometry.RobotPoint yx = new RobotGeometry.RobotPoint(0, -cr, 0);
                            // Points lie on the circle around yx and are multiplied by 1000 before
                            // writing. Example with A = 0.2: cr = 0.1, the first point is (0, 0,
                            // 0), the point at 330 degrees is (86.6, -150, 0) and the one at 210
                            // degrees is (-86.6, -150, 0).
                            RobotGeometry.RobotPoint[] sh = new RobotGeometry.RobotPoint[5];
                            sh[0] = new RobotGeometry.RobotPoint(yx); ;
                            sh[0].SetY(sh[0].GetY() + cr);
                            sh[0].SetX(sh[0].GetX() * 1000);
                            sh[0].SetY(sh[0].GetY() * 1000);
                            sh[0].SetZ(sh[0].GetZ() * 1000);
                            attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", sh[0].ToArray(), -1); // prvni bod 

                            // bod 1.5 - mezistanice
                            double ot = 330 * Math.PI / 180;
                            sh[1] = new RobotGeometry.RobotPoint(yx.GetX() + cr * Math.Cos(ot), yx.GetY() + cr * Math.Sin(ot), yx.GetZ());
                            sh[1].SetX(sh[1].GetX() * 1000);
                            sh[1].SetY(sh[1].GetY() * 1000);
                            sh[1].SetZ(sh[1].GetZ() * 1000);
                            attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT", sh[1].ToArray(), -1);

                            // bod 2 - pravý dolní
                            ot = 210 * Math.PI / 180;
                            sh[2] = new RobotGeometry.RobotPoint(yx.GetX() + cr * Math.Cos(ot), yx.GetY() + cr * Math.Sin(ot), yx.GetZ());
                            sh[2].SetX(sh[2].GetX() * 1000);
                            sh[2].SetY(sh[2].GetY() * 1000);
                            sh[2].SetZ(sh[2].GetZ() * 1000);
                            attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT", sh[2].ToArray(), -1);

                            // The circle has only one segment, so only the start hook decides its
                            // radius: half the start hook's Z value when its angle is non-zero,
                            // otherwise half of BendRadius.
                            if (StartHook.GetX() != 0)
                            {
                                // poloměr ohybu na začátku
                                attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * StartHook.GetZ() * 1000, -1);
                            }
                            else
                            {
                                attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * BendRadius * 1000, -1);
                            }

                            // Cover and node cover are switched off, and the cover is zero for
                            // this segment.
                            attribute.SetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_COVER", 0, -1);
                            attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_COVER", 0, -1);    // 1 = bude krycí vrstva.
                            attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER", 0, -1);    // 1 = bude koncová vrstva

                            attribute = data.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);    //globální def. parametry
                        }
                        else if (PointGroups[p].Count > 1)
                        {
                            // jinak libovolný tvar definovány front-endem
                            data.SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", System.Convert.ToInt16(PointGroups[p].Count)); // n úseků
                            // Any other shape is written from point group 0 (p is 0 here), which
                            // must exist, with one boundary segment per point. The local frame has
                            // its origin at the first point and axes DirectionY, DirectionZ and
                            // DirectionX; its first two axes are the same as in the frame
                            // ReadBarData builds.
                            TransformDbl yx = new TransformDbl();
                            yx.Origin = PointGroups[p][0].ToArray(); ;
                            yx.BasisX = DirectionY.ToArray();
                            yx.BasisY = DirectionZ.ToArray();
                            yx.BasisZ = DirectionX.ToArray();

                            // Each point becomes the first point of its segment, in local
                            // coordinates of that frame and multiplied by 1000. The radius rules
                            // match the template branch, using the first and last point index.
                            for (segment = 0; segment < PointGroups[p].Count; segment++)
                            {
                                attribute = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", segment);
                                double[] sh = new double[3];
                                sh = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Local(PointGroups[p][segment].ToArray(), yx);

                                sh[0] = sh[0] * 1000;
                                sh[1] = sh[1] * 1000;
                                sh[2] = sh[2] * 1000;

                                attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", sh, -1); // prvni bod 

                                if (segment == 0 && StartHook.GetX() != 0)
                                {
                                    // poloměr ohybu na začátku
                                    attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * StartHook.GetZ() * 1000, -1);
                                }
                                else if (segment == PointGroups[p].Count - 1 && EndHook.GetX() != 0)
                                {
                                    // poloměr ohybu na konci
                                    attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * EndHook.GetZ() * 1000, -1);
                                }
                                else
                                {
                                    attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", 0.5 * BendRadius * 1000, -1);
                                }

                                attribute.SetDoubleValue("RBCR_PAR_BOUNDARYSEGMENT_COVER", 0, -1);
                                attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_COVER", 0, -1);    // 1 = bude krycí vrstva.
                                attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER", 0, -1);    // 1 = bude koncová vrstva
                            }
                        }
                        else
                        {
                            // A group with fewer than two points describes no segment. The editor
                            // is closed and null is returned, even though Add2 has already created
                            // the bar.
                            editor.Close();
                            return null;
                        }

                        // definice U, háčky druhy
                        attribute = data.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);    //globální def. parametry

                        // Hook angles go out in radians and hook lengths multiplied by 1000.
                        // Example: a 90 degree start hook with Y = 0.15 writes about 1.5708 and
                        // 150.
                        attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKA1", StartHook.GetX() / RadToDeg, -1);
                        attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKL1", StartHook.GetY() * 1000, -1);
                        attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKA2", EndHook.GetX() / RadToDeg, -1);
                        attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKL2", EndHook.GetY() * 1000, -1);

                        // The edited data is attached back to the bar and refreshed before the
                        // editor is closed; the local references are then cleared and not used
                        // again.
                        barRet.SetROBarEditor((object)editor);
                        editor.RefreshObject();

                        attribute = null;
                        data = null;
                        editor.Close();
                        editor = null;

                        // otočení
                        barRet.SetDirections(DirectionX.GetX(), DirectionX.GetY(), DirectionX.GetZ(), DirectionY.GetX(), DirectionY.GetY(), DirectionY.GetZ());

                        // Directions come from DirectionX and DirectionY. They are set before the
                        // bar is moved to the first position.
                        barRet.Position.X = position.GetX();
                        barRet.Position.Y = position.GetY();
                        barRet.Position.Z = position.GetZ();

                        // Spiral and generic stirrup bars take a span from Spans when an entry
                        // exists for this position index; every other type uses Span.
                        if (BarType == butl.IRCBarType.RC_BARTYPE_SPIRAL || BarType == butl.IRCBarType.RC_BARTYPE_STIRRUPGENERIC)
                        {
                            if (Spans.Count > p)
                                barRet.Span = Spans[p];
                            else
                                barRet.Span = (short)Span;
                        }
                        else
                        {
                            barRet.Span = (short)Span;
                        }

                        // Steel type and the parametric flag d are applied, then ShapeLength and
                        // Weight are read back from the finished first bar. The later copies do
                        // not update them.
                        barRet.SteelType = SteelType;

                        ((RobotOM.IRConcrReinforcingBar)barRet).IsParametric = d;

                        // nastaveni delky a hmotnosti v podobjektech
                        ShapeLength = barRet.Shape.Length;
                        Weight = barRet.Weight;

                        // barFirst is the source of every later copy.
                        barFirst = barRet;
                    }
                    else
                    {
                        // Each later position is placed by copying the first bar by the difference
                        // between this position and the first bar's position. Example: a first bar
                        // at (0, 0, 0) and a position at (0, 0.2, 0) give a copy moved by (0, 0.2,
                        // 0).
                        double dx = position.GetX() - barFirst.Position.X;
                        double dy = position.GetY() - barFirst.Position.Y;
                        double dz = position.GetZ() - barFirst.Position.Z;

                        (barFirst as RobotOM.IRConcrReinforcingBar).CreateCopy(dx, dy, dz, 1);
                        // The element at index Count is taken as the copy just created. Its span
                        // follows the same rule as the first bar's.
                        barRet = a[a.Count];

                        if (BarType == butl.IRCBarType.RC_BARTYPE_SPIRAL || BarType == butl.IRCBarType.RC_BARTYPE_STIRRUPGENERIC)
                        {
                            if (Spans.Count > p)
                                barRet.Span = Spans[p];
                            else
                                barRet.Span = (short)Span;
                        }
                        else
                        {
                            barRet.Span = (short)Span;
                        }
                    }

                    // The progress object, when given, advances once per position, including the
                    // first.
                    if (c != null)
                    {
                        c.Step();
                    }
                }
                // Returns the last bar placed: the first bar for a single position, otherwise the
                // last copy.
                return barRet;
            }
            return null;
        }

        /// <summary>
        /// vyvoří shape pruta v rebars
        /// </summary>
        /// <param name="a">pruh</param>
        /// <param name="b">rebars</param>
        /// <param name="c">radius</param>
        /// <param name="d">progressBar</param>
        /// <param name="e">isParametric</param>
        /// <returns></returns>
        public butl.RCReinforcingBar CopyBars(butl.RCReinforcingBar a, butl.IRCReinforcingBars b, double c, IREXProgress d, bool e)
        {
            // Places one copy of the existing bar a at the first position of this layout; the loop
            // body acts only on the first position. The result is null when there are no
            // positions.
            int p = -1;
            bool isRound = false;
            butl.RCReinforcingBar barRet = null;
            foreach (RobotGeometry.RobotPoint position in this.Positions)
            {
                p++;
                if (p == 0)
                {
                    // Offset of the first position from bar a; bar a itself is copied and moved by
                    // this offset.
                    double dx = position.GetX() - a.Position.X;
                    double dy = position.GetY() - a.Position.Y;
                    double dz = position.GetZ() - a.Position.Z;
                    (a as RobotOM.IRConcrReinforcingBar).CreateCopy(dx, dy, dz, 1);

                    // The element at index Count of b is taken as the copy just made.
                    barRet = b[b.Count];
                    // For the stirrup, rebate, headed, merged, spiral, pin and generic stirrup
                    // types, the second direction passed to SetDirections is DirectionZ. For other
                    // types it is DirectionY, as in BuildBars.
                    if (BarType == butl.IRCBarType.RC_BARTYPE_STIRRUP
                     || BarType == butl.IRCBarType.RC_BARTYPE_REBATE
                     || BarType == butl.IRCBarType.RC_BARTYPE_HEADED
                     || BarType == butl.IRCBarType.RC_BARTYPE_MERGED
                     || BarType == butl.IRCBarType.RC_BARTYPE_SPIRAL
                     || BarType == butl.IRCBarType.RC_BARTYPE_PIN
                     || BarType == butl.IRCBarType.RC_BARTYPE_STIRRUPGENERIC)
                    {
                        isRound = true;
                    }

                    if (isRound)
                    {
                        barRet.SetDirections(DirectionX.GetX(), DirectionX.GetY(), DirectionX.GetZ(), DirectionZ.GetX(), DirectionZ.GetY(), DirectionZ.GetZ());
                    }
                    else
                    {
                        barRet.SetDirections(DirectionX.GetX(), DirectionX.GetY(), DirectionX.GetZ(), DirectionY.GetX(), DirectionY.GetY(), DirectionY.GetZ());
                    }


                    barRet.Position.X = position.GetX();
                    barRet.Position.Y = position.GetY();
                    barRet.Position.Z = position.GetZ();

                    // Span follows the same per-position rule as in BuildBars.
                    if (BarType == butl.IRCBarType.RC_BARTYPE_SPIRAL || BarType == butl.IRCBarType.RC_BARTYPE_STIRRUPGENERIC)
                    {
                        if (Spans.Count > p)
                            barRet.Span = Spans[p];
                        else
                            barRet.Span = (short)Span;
                    }
                    else
                    {
                        barRet.Span = (short)Span;
                    }


                    // Steel type and the parametric flag e are applied, then length and weight are
                    // read back from the copy.
                    barRet.SteelType = SteelType;

                    ((RobotOM.IRConcrReinforcingBar)barRet).IsParametric = e;

                    // nastaveni delky a hmotnosti v podobjektech

                    ShapeLength = barRet.Shape.Length;
                    Weight = barRet.Weight;
                }
            }
            return barRet;
        }

        /// <summary>
        /// Vytvoří model RME podle pruta
        /// </summary>
        /// <param name="b"></param>
        /// <param name="a"></param>
        /// <returns></returns>
        public bool ReadBarData(butl.IRCReinforcement a, RobotOM.IRConcrReinforcingBar b)
        {
            // Casts both interface arguments to the concrete types and uses the overload below.
            return ReadBarData((butl.RCReinforcement)a, (butl.RCReinforcingBar)b);
        }
        public bool ReadBarData(butl.RCReinforcement a, butl.RCReinforcingBar b)
        {
            // Fills this shape from bar b: the base layout data first, then the bar's editor data.
            // A null bar, or a missing editor or data object, gives false.
            if (b != null)
            {
                ReadFromBar(b);

                double[] position = { b.Position.X, b.Position.Y, b.Position.Z };
                double diameterRemainder = Math.Abs(1000 * GetDiameter() - Math.Round(1000 * GetDiameter()));

                // The editor is opened here with true, whereas BuildBars passes false.
                ROBarShapeDbLib.IROBarEditor ROBarEditor = (ROBarShapeDbLib.IROBarEditor)b.GetROBarEditor(true);
                if (ROBarEditor == null)
                    return false;

                ROBarShapeDbLib.IRbctData ROBarData = ROBarEditor.GetData();
                if (ROBarData == null)
                    return false;

                // Shape code from the bar code attribute.
                ROBarShapeDbLib.IRbctAttribute ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_BAR_CODE", -1);
                SetShapeCode(ROBarAttribute.GetStringValue("RBCR_PAR_CODE", -1));

                // Hook angles come back in degrees and hook lengths divided by 1000, the inverse
                // of what BuildBars writes.
                ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
                StartHook.SetX(ROBarAttribute.GetDoubleValue("RBCR_PAR_BAR_HOOKA1", -1) * RadToDeg);
                StartHook.SetY(ROBarAttribute.GetDoubleValue("RBCR_PAR_BAR_HOOKL1", -1) / 1000);
                EndHook.SetX(ROBarAttribute.GetDoubleValue("RBCR_PAR_BAR_HOOKA2", -1) * RadToDeg);
                EndHook.SetY(ROBarAttribute.GetDoubleValue("RBCR_PAR_BAR_HOOKL2", -1) / 1000);

                // BendRadius is cleared so that the boundary segment radius read below, doubled
                // and divided by 1000, replaces it. Example: an editor radius of 40 gives
                // BendRadius 0.08.
                BendRadius = 0;

                // Shape frame: origin at the bar position, X = DirectionY, Y = DirectionZ, and Z
                // from MultiplyVector of the two. It becomes ShapeTransform and maps every outline
                // point and hook vector below into global coordinates.
                REX.Common.Geometry.TransformDbl transform = new REX.Common.Geometry.TransformDbl();

                transform.Origin = new double[3];
                position.CopyTo(transform.Origin, 0);

                // z pohledu členitého modelu, a ne tvaru pruta
                transform.BasisX = DirectionY.ToArray();
                transform.BasisY = DirectionZ.ToArray();
                transform.BasisZ = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(DirectionY.ToArray(), DirectionZ.ToArray());
                ShapeTransform = transform;

                // úprava pro shape
                ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_BAR_TEMPLATE_LCS", -1);
                // The template X vector arrives as an untyped array. Its first three elements
                // become XAxisVector, which is then turned into global coordinates with the frame.
                object xVector = ROBarAttribute.GetPoint3dValue("RBCR_PAR_X_VECTOR", -1);
                System.Array xVectorArray = xVector as System.Array;
                XAxisVector = new double[] { Convert.ToDouble(xVectorArray.GetValue(0)), Convert.ToDouble(xVectorArray.GetValue(1)), Convert.ToDouble(xVectorArray.GetValue(2)) };
                XAxisVector = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Global(XAxisVector, transform);

                int count = ROBarData.GetAttributeNumber("RBCR_ATT_BAR_TEMPLATE_PARAM");
                ROBarShapeDbLib.IRbctAttribute attribute = null;

                // Each template parameter is stored in Dimensions under its own name, divided by
                // 1000.
                for (short i = 0; i < count; i++)
                {
                    attribute = ROBarData.GetAttribute("RBCR_ATT_BAR_TEMPLATE_PARAM", i);

                    string paramName = attribute.GetStringValue("RBCR_PAR_NAME", -1);
                    double paramValue = attribute.GetDoubleValue("RBCR_PAR_SHAPEPARAM", -1) / 1000;

                    Dimensions.SetValue(paramName, paramValue);
                }

                // The point data sits in a nested data object under the abstract geometry
                // attribute. Only the type of its first shape segment is checked.
                ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_ABSTRACT_GEOMETRY", -1);
                ROBarShapeDbLib.IRbctData geometryData = ROBarAttribute.GetDataPointerValue("RBCR_PAR_OBJECTDATA", -1);

                count = geometryData.GetAttributeNumber("RBCR_ATT_AG_SHAPE");

                // Zde se nemusí procházet všechny atributy.
                attribute = geometryData.GetAttribute("RBCR_ATT_AG_SHAPE", 0);
                int segmentType = attribute.GetLongValue("RBCR_PAR_BOUNDARYSEGMENT_TYPE", -1);

                List<RobotGeometry.RobotPoint> shapePoints = new List<RobotGeometry.RobotPoint>();
                double[] secondPoint = new double[3];
                double[] firstPoint = new double[3];

                // mezilehlý bod pro zakulacený tvar
                double[] lastPoint = new double[3];
                double[] beforeLastPoint = new double[3];

                bool isRound = false;
                // A single segment of type 2 is read as a circle; anything else is read as a chain
                // of points.
                if (segmentType == 2 && count == 1)
                {
                    isRound = true;
                }

                if (isRound)
                {
                    List<RobotGeometry.RobotPoint> points = new List<RobotGeometry.RobotPoint>();
                    ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", 0);
                    attribute = geometryData.GetAttribute("RBCR_ATT_AG_SHAPE", 0);
                    // The circle's first, second and third points are read as arrays and divided
                    // by 1000 in place.
                    object poiPnt = attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1);
                    double[] d1 = (double[])poiPnt;
                    d1[0] = d1[0] / 1000;
                    d1[1] = d1[1] / 1000;
                    d1[2] = d1[2] / 1000;
                    points.Add(new RobotGeometry.RobotPoint(d1[0], d1[1], d1[2]));

                    // BendRadius was cleared above, so this always reads the radius of boundary
                    // segment 0, doubled and divided by 1000.
                    if (BendRadius == 0)
                    {
                        BendRadius = ROBarAttribute.GetDoubleValue("RBCR_PAR_BEND_RADIUS", -1) * 2 / 1000;
                    }

                    poiPnt = attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT", -1);
                    double[] d2 = (double[])poiPnt;
                    d2[0] = d2[0] / 1000;
                    d2[1] = d2[1] / 1000;
                    d2[2] = d2[2] / 1000;
                    points.Add(new RobotGeometry.RobotPoint(d2[0], d2[1], d2[2]));

                    poiPnt = attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT", -1);
                    double[] d3 = (double[])poiPnt;
                    d3[0] = d3[0] / 1000;
                    d3[1] = d3[1] / 1000;
                    d3[2] = d3[2] / 1000;
                    points.Add(new RobotGeometry.RobotPoint(d3[0], d3[1], d3[2]));

                    RobotGeometry.RobotPoint circleCenter = new RobotGeometry.RobotPoint();
                    // If the three points are collinear, no outline is made and point group 0 is
                    // set to an empty list.
                    if (TryGetCircleCenter(points, out circleCenter))
                    {
                        // The centre is moved by half the bar diameter, +X and -Y. The radius is
                        // the distance from the second point to the moved centre plus half the
                        // diameter.
                        circleCenter.SetX(circleCenter.GetX() + (0.5 * b.Diameter));
                        circleCenter.SetY(circleCenter.GetY() - (0.5 * b.Diameter));

                        double[] centerCoords = circleCenter.ToArray();

                        double radius = REX.Common.Geometry.REXGeomUtilityBase.GetLength(d2, centerCoords) + (0.5 * b.Diameter);
                        // firstPoint and secondPoint reference one array, as do beforeLastPoint
                        // and lastPoint. For a circle, both hook segments computed after this
                        // block are therefore zero vectors.
                        firstPoint = centerCoords;
                        secondPoint = centerCoords;
                        beforeLastPoint = new double[] { centerCoords[0], centerCoords[1] - radius, centerCoords[2] };
                        lastPoint = beforeLastPoint;

                        // RADIUS is added to Attributes with the computed radius, and LAPSPLICE
                        // with the lap value read from the default parameters without scaling.
                        // Both are appended, so reading a bar twice adds them twice.
                        App.Labels.LabeledValue manager = new App.Labels.LabeledValue();
                        manager.SetName("RADIUS");
                        manager.SetValue(radius);
                        manager.SetLabel("m");
                        Attributes.Add(manager);

                        App.Labels.LabeledValue lapSplice = new App.Labels.LabeledValue();
                        lapSplice.SetName("LAPSPLICE");
                        ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
                        lapSplice.SetValue(ROBarAttribute.GetDoubleValue("RBCR_PAR_BAR_LAP", -1));
                        lapSplice.SetLabel("m");
                        Attributes.Add(lapSplice);

                        // The outline spans one turn plus lapAngle at each end. It starts lapAngle
                        // before pi/2 and steps clockwise by one 36th of the total. Example:
                        // lapAngle 0 gives 36 points, from 90 degrees down in 10 degree steps to
                        // -260 degrees.
                        double lapAngle = 0.5 * lapSplice.GetValue() * GetDiameter();
                        double startAngle = (Math.PI / 2) - lapAngle;
                        double angleStep = ((2 * Math.PI) + (2 * lapAngle)) / 36;

                        double manualAngle = startAngle;

                        for (int iij = 0; iij < 36; iij++)
                        {
                            centerCoords[0] = circleCenter.GetX() + radius * Math.Cos(manualAngle);
                            centerCoords[1] = circleCenter.GetY() + radius * Math.Sin(manualAngle);
                            centerCoords[2] = circleCenter.GetZ();

                            // centerCoords is reused as the point buffer, and each point is put
                            // into global coordinates with the shape frame.
                            centerCoords = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Global(centerCoords, transform);
                            shapePoints.Add(new RobotGeometry.RobotPoint(centerCoords[0], centerCoords[1], centerCoords[2]));

                            manualAngle = manualAngle - angleStep;
                        }
                    }
                }
                else
                {
                    // count segments give count + 1 points: the first point of each segment, then
                    // the last point of the final segment. Example: count 3 reads the first points
                    // of segments 0, 1 and 2 and the last point of segment 2.
                    for (short i = 0; i < count + 1; i++)
                    {
                        object pointValue = null;
                        if (i == count)
                        {
                            attribute = geometryData.GetAttribute("RBCR_ATT_AG_SHAPE", (short)(i - 1));
                            pointValue = attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_LASTPOINT", -1);
                        }
                        else
                        {
                            attribute = geometryData.GetAttribute("RBCR_ATT_AG_SHAPE", i);
                            pointValue = attribute.GetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", -1);
                        }
                        double[] point = (double[])pointValue;
                        point[0] = point[0] / 1000;
                        point[1] = point[1] / 1000;
                        point[2] = point[2] / 1000;

                        // Points for the hook directions are captured before the transform call,
                        // at indices 0, 1, count - 1 and count.
                        if (i == 0)
                            firstPoint = point;
                        if (i == 1)
                            secondPoint = point;
                        if (i == count - 1)
                            beforeLastPoint = point;
                        if (i == count)
                            lastPoint = point;

                        point = REX.Common.Geometry.REXGeomUtilityBase.TransformSinglePt2Global(point, transform);
                        shapePoints.Add(new RobotGeometry.RobotPoint(point[0], point[1], point[2]));

                        // With a start hook longer than 0.001, once the second point exists the
                        // first point is pushed away from the second along their line by half the
                        // bar diameter. Example: first (0, 0, 0), second (0.3, 0, 0) and diameter
                        // 0.02 give a new first point at (-0.01, 0, 0).
                        if (StartHook.GetY() > 0.001 && i == 1)
                        {
                            double[] x1prvniBod, x12druhyBod, direction;
                            x1prvniBod = shapePoints[0].ToArray();
                            x12druhyBod = shapePoints[1].ToArray();
                            direction = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(x1prvniBod, x12druhyBod);
                            direction = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(direction);

                            double vzdalenost = REX.Common.Geometry.REXGeomUtilityBase.GetLength(x1prvniBod, x12druhyBod);
                            vzdalenost = vzdalenost + (0.5 * b.Diameter);

                            direction = new double[] { direction[0] * vzdalenost, direction[1] * vzdalenost, direction[2] * vzdalenost };

                            x1prvniBod = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(x12druhyBod, direction);

                            shapePoints[0] = new RobotGeometry.RobotPoint(x1prvniBod[0], x1prvniBod[1], x1prvniBod[2]);
                        }

                        // The same extension at the end: the last point is pushed away from the
                        // one before it by half the diameter.
                        if (EndHook.GetY() > 0.001 && i == count)
                        {
                            double[] x1prvniBod, x12druhyBod, direction;
                            x1prvniBod = shapePoints[i].ToArray();
                            x12druhyBod = shapePoints[i - 1].ToArray();
                            direction = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(x1prvniBod, x12druhyBod);
                            direction = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(direction);

                            double vzdalenost = REX.Common.Geometry.REXGeomUtilityBase.GetLength(x1prvniBod, x12druhyBod);
                            vzdalenost = vzdalenost + (0.5 * b.Diameter);

                            direction = new double[] { direction[0] * vzdalenost, direction[1] * vzdalenost, direction[2] * vzdalenost };

                            x1prvniBod = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(x12druhyBod, direction);

                            shapePoints[i] = new RobotGeometry.RobotPoint(x1prvniBod[0], x1prvniBod[1], x1prvniBod[2]);
                        }

                        // test rádiusů - zakulacený
                        if (BendRadius == 0)
                        {
                            // While BendRadius is still zero, each index reads the radius of its
                            // boundary segment, so the first non-zero radius is kept, doubled and
                            // divided by 1000.
                            ROBarAttribute = ROBarData.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", i);
                            BendRadius = ROBarAttribute.GetDoubleValue("RBCR_PAR_BEND_RADIUS", -1) * 2 / 1000;
                        }
                    }
                }
                // The outline replaces point group 0, or becomes group 0 when no group exists yet.
                SetPointGroup(0, shapePoints);

                // směrové orientace pro háček
                double[] startSegment = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(firstPoint, secondPoint);
                double[] endSegment = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(lastPoint, beforeLastPoint);

                double[] startHookDir = { startSegment[0], startSegment[1], startSegment[2] };
                double[] endHookDir = { endSegment[0], endSegment[1], endSegment[2] };

                if (StartHook.GetX() > -0.001)
                {
                    startHookDir[0] = -startSegment[1];
                    startHookDir[1] = startSegment[0];
                }
                else
                {
                    startHookDir[0] = startSegment[1];
                    startHookDir[1] = -startSegment[0];
                }

                // The orientation vector is put into global coordinates with the shape frame
                // before it is stored on the hook.
                startHookDir = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Global(startHookDir, transform);
                StartHook.SetOrientation(new RobotGeometry.RobotPoint(startHookDir[0], startHookDir[1], startHookDir[2]));

                // The end hook uses the opposite turn for the same angle sign: with a non-negative
                // angle, the end segment (last minus before-last point) (1, 0, 0) maps to (0, -1,
                // 0).
                if (EndHook.GetX() > -0.001)
                {
                    endHookDir[0] = endSegment[1];
                    endHookDir[1] = -endSegment[0];
                }
                else
                {
                    endHookDir[0] = -endSegment[1];
                    endHookDir[1] = endSegment[0];
                }

                endHookDir = REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Global(endHookDir, transform);
                EndHook.SetOrientation(new RobotGeometry.RobotPoint(endHookDir[0], endHookDir[1], endHookDir[2]));

                // úklid
                ROBarAttribute = null;
                ROBarData = null;
                geometryData = null;
                attribute = null;
                // The editor opened above is closed before true is returned.
                ROBarEditor.Close();
                ROBarEditor = null;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Převezme tvar z jiného pruhu a umístí jej podle pruta
        /// </summary>
        /// <param name="b"></param>
        /// <param name="a"></param>
        /// <returns></returns>
        public bool CopyShapeFrom(butl.RCReinforcingBar a, RebarShape2 b)
        {
            // Takes the bar data from a and the shape from b. Copies of b's attributes are
            // appended, and b's point group 0 is moved from b's frame into a new frame at bar a's
            // position. A null a gives false; b and its point group 0 must exist.
            if (a != null)
            {
                ReadFromBar(a);

                foreach (App.Labels.LabeledValue item in b.Attributes)
                {
                    this.Attributes.Add(new App.Labels.LabeledValue(item));
                }

                #region Náš LCS geom tvaru. Tvar je oddělen od LCS pruta
                // transform and ShapeTransform name the same new object, so setting Origin through
                // transform sets it on ShapeTransform.
                ShapeTransform = new REX.Common.Geometry.TransformDbl();
                REX.Common.Geometry.TransformDbl transform = this.ShapeTransform;
                double[] grs = new double[3];
                grs[0] = a.Position.X;
                grs[1] = a.Position.Y;
                grs[2] = a.Position.Z;
                transform.Origin = grs;

                ShapeTransform.BasisX = DirectionY.ToArray();
                ShapeTransform.BasisY = DirectionZ.ToArray();
                ShapeTransform.BasisZ = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(DirectionY.ToArray(), DirectionZ.ToArray());

                // This shape's own group 0 list is reused when it exists, so that list is cleared
                // and refilled rather than replaced.
                List<RobotGeometry.RobotPoint> TvarBodyOwn = this.GetPointGroup(0) ?? new List<RobotGeometry.RobotPoint>();
                List<RobotGeometry.RobotPoint> TvarBodyCopy = b.GetPointGroup(0);
                // The source points are flattened into x, y, z triples for the many-point
                // transforms.
                double[] coords = new double[3 * TvarBodyCopy.Count];
                for (int i = 0; i < TvarBodyCopy.Count; i++)
                {
                    double[] xyz = TvarBodyCopy[i].ToArray();
                    coords[i * 3] = xyz[0];
                    coords[i * 3 + 1] = xyz[1];
                    coords[i * 3 + 2] = xyz[2];
                }

                // The points go into b's local coordinates with b's frame, then out to global
                // coordinates with this shape's frame. A shape read at one bar position therefore
                // keeps the same relative placement around bar a.
                coords = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(coords, b.ShapeTransform);
                double[] globalCoords = REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Global(coords, ShapeTransform);

                TvarBodyOwn.Clear();
                for (int i = 0; i < TvarBodyCopy.Count; i++)
                {
                    double[] xyz = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(globalCoords, i);
                    TvarBodyOwn.Add(new RobotGeometry.RobotPoint(xyz));
                }

                // Stores the list as group 0, replacing the stored reference or appending it if
                // there was no group.
                this.SetPointGroup(0, TvarBodyOwn);

                #endregion

                return true;
            }
            return false;
        }

        /// <summary>
        /// vynucená orientace orientátorů pro daný tvar - speciální případ
        /// </summary>
        /// <param name="pBody"></param>
        /// <returns></returns>
        public List<RobotGeometry.RobotPoint> ExtendStraightSegment(List<RobotGeometry.RobotPoint> pBody)
        {
            // Acts only on an eight-point outline with shape code 33; any other list is returned
            // unchanged. The list is edited in place and also returned.
            double[] bod5bod6 = new double[] { 0, 0, 0 };
            double zvolSjeti = 0;
            if (pBody.Count == 8 && ShapeCode2 == "33")
            {
                double n1 = 3;

                // The shift runs along the segment from point 4 to point 5 and is three bar
                // diameters long. Example: Diameter 0.02 gives a 0.06 shift. Points 0, 1, 2, 5, 6
                // and 7 move forward by it and points 3 and 4 move back, so the segment from 4 to
                // 5 grows by 0.12.
                bod5bod6 = REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(pBody[5].ToArray(), pBody[4].ToArray());

                zvolSjeti = n1 * Diameter;
                bod5bod6 = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(REX.Common.Geometry.REXGeomUtilityBase.UnitVector(bod5bod6), zvolSjeti);

                pBody[0] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[0].ToArray(), bod5bod6));
                pBody[1] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[1].ToArray(), bod5bod6));
                pBody[2] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[2].ToArray(), bod5bod6));
                pBody[5] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[5].ToArray(), bod5bod6));
                pBody[6] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[6].ToArray(), bod5bod6));
                pBody[7] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[7].ToArray(), bod5bod6));

                // The vector is negated for points 3 and 4.
                bod5bod6 = REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(bod5bod6, -1);

                pBody[3] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[3].ToArray(), bod5bod6));
                pBody[4] = new RobotGeometry.RobotPoint(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(pBody[4].ToArray(), bod5bod6));
            }

            return pBody;
        }

        /// <summary>
        /// je-li bod trojite mozne najit stred kruznice? pokud jsou dva alespon stejne nebo body lezi v prime
        /// </summary>
        /// <param name="points"></param>
        /// <param name="center"></param>
        /// <returns></returns>
        private bool TryGetCircleCenter(List<RobotGeometry.RobotPoint> points, out RobotGeometry.RobotPoint center)
        {
            // Finds the circumcentre of the first three points in the XY plane, with Z copied from
            // the first point. center is always assigned and stays a new default point when false
            // is returned.
            center = new RobotGeometry.RobotPoint();
            if (points.Count >= 3)
            {
                // A signed area of magnitude 0.001 or less counts as collinear and gives false.
                // The test is on area, so it depends on the scale of the points.
                double denominator = GetTriangleArea(points);
                if(Math.Abs(denominator) <= 0.001)
                {
                    return false;
                }

                RobotGeometry.RobotPoint P1 = points[0];
                RobotGeometry.RobotPoint P2 = points[1];
                RobotGeometry.RobotPoint P3 = points[2];

                // k and h are the pairwise differences of Y and X. With the denominator set to
                // four times the signed area, the formulas below give the circumcentre. Example:
                // (1, 0), (0, 1) and (-1, 0) give area 1, k = (-1, 1, 0), h = (1, 1, -2) and
                // centre (0, 0).
                double k1 = P1.GetY() - P2.GetY();
                double k2 = P2.GetY() - P3.GetY();
                double k3 = P3.GetY() - P1.GetY();

                double h1 = P1.GetX() - P2.GetX();
                double h2 = P2.GetX() - P3.GetX();
                double h3 = P3.GetX() - P1.GetX();
                
                denominator *= 4;

                center.SetX((((P1.GetX()*P1.GetX())*k2) + ((P2.GetX()*P2.GetX())*k3) + ((P3.GetX()*P3.GetX())*k1) - (k3*k2*k1))/denominator);

                center.SetY(-(((P1.GetY()*P1.GetY())*h2) + ((P2.GetY()*P2.GetY())*h3) + ((P3.GetY()*P3.GetY())*h1) - (h3*h2*h1))/denominator);
                center.SetZ(P1.GetZ());
                return true;
            }
            return false;
        }

        /// <summary>
        /// najde plochu trojúhelníku ze tří bodů
        /// </summary>
        /// <param name="points"></param>
        /// <returns></returns>
        private double GetTriangleArea(List<RobotGeometry.RobotPoint> points)
        {
            // Signed area by the shoelace formula on X and Y only. It is positive for
            // counterclockwise points and negative for clockwise ones, and 0 is returned for fewer
            // than three points.
            if (points.Count >= 3)
            {
                RobotGeometry.RobotPoint point1 = points[0];
                RobotGeometry.RobotPoint point2 = points[1];
                RobotGeometry.RobotPoint point3 = points[2];
                return ((point1.GetX() * (point2.GetY() - point3.GetY())) + (point2.GetX() * (point3.GetY() - point1.GetY())) + (point3.GetX() * (point1.GetY() - point2.GetY())))/2;
            }
            return 0;
        }
        #region overloady

        /// <summary>
        /// je-li polohově stejný a rozdíl x,y,z bodů je menší než 2 mm včetně rozsahu pruhu a polohy semantické linie
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool operator ==(RebarShape2 a, RebarShape2 b)
        {
            // Both shapes must be non-null and agree on the base layout, shape code, all three
            // directions and the point count of group 0, which must exist in both; otherwise the
            // result is false. The cast to RebarModel.RebarLayout keeps the first comparison from
            // resolving to this operator again.
            if(!ReferenceEquals(a, null) && !ReferenceEquals(b, null)
               && a == (RebarModel.RebarLayout)b && a.GetShapeCode2() == b.GetShapeCode2()
               && a.GetDirectionX() == b.GetDirectionX() && a.GetDirectionY() == b.GetDirectionY()
               && a.GetDirectionZ() == b.GetDirectionZ() && a.GetPointGroup(0).Count == b.GetPointGroup(0).Count)
            {
                // All coordinate and length tolerances below use 0.002.
                double offset = 0.002;

                // For the listed stirrup-like types, false is returned if any position of a and
                // any position of b have X coordinates within the tolerance and the absolute X
                // component of DirectionX, minus 1, is below it.
                if(a.GetBarType() == butl.IRCBarType.RC_BARTYPE_SPIRAL
                || a.GetBarType() == butl.IRCBarType.RC_BARTYPE_STIRRUP
                || a.GetBarType() == butl.IRCBarType.RC_BARTYPE_REBATE
                || a.GetBarType() == butl.IRCBarType.RC_BARTYPE_HEADED
                || a.GetBarType() == butl.IRCBarType.RC_BARTYPE_MERGED
                || a.GetBarType() == butl.IRCBarType.RC_BARTYPE_PIN
                || a.GetBarType() == butl.IRCBarType.RC_BARTYPE_STIRRUPGENERIC)
                {
                    // nesmí pozicovat stejně pruty
                    foreach (RobotGeometry.RobotPoint barA in a.Positions)
                    {
                        foreach (RobotGeometry.RobotPoint barB in b.Positions)
                        {
                            if (Math.Abs(barA.GetX() - barB.GetX()) < offset
                                && Math.Abs(a.DirectionX.GetX()) - 1 < offset)
                            {
                                return false;
                            }
                        }
                    }
                }

                // Segment lengths in group 0 must match pairwise within the tolerance.
                for (int x = 0; x < a.GetPointGroup(0).Count - 1; x++)
                {
                    double a_bodx = REX.Common.Geometry.REXGeomUtilityBase.GetLength(a.GetPointGroup(0)[x + 1].ToArray(), a.GetPointGroup(0)[x].ToArray());
                    double b_bodx = REX.Common.Geometry.REXGeomUtilityBase.GetLength(b.GetPointGroup(0)[x + 1].ToArray(), b.GetPointGroup(0)[x].ToArray());
                    // posunutí o 1 svislou prutu
                    if (Math.Abs(b_bodx - a_bodx) > offset)
                    {
                        return false;
                    }
                }

                // posunuto jen o 1 prut
                if (((Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) > offset && Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) < offset && Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) < offset) ||
                    (Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) < offset && Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) > offset && Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) < offset) ||
                    (Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) < offset && Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) < offset && Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) > offset)))
                {
                    // Reached only when the first positions differ by more than the tolerance
                    // along exactly one axis and agree within it on the other two. Example: (0, 0,
                    // 0) against (0, 0.2, 0) gives true, while identical positions or a diagonal
                    // shift give false, so a shape compared with itself gives false.
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// je-li rozdílný polohově
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool operator !=(RebarShape2 a, RebarShape2 b)
        {
            // With both non-null the result negates ==. Exactly one null gives true, and two nulls
            // give false, as == does for two nulls.
            if (!ReferenceEquals(a, null) && !ReferenceEquals(b, null))
            {
                return !(a == b);
            }
            else if ((ReferenceEquals(a, null) && !ReferenceEquals(b, null)) || (!ReferenceEquals(a, null) && ReferenceEquals(b, null)))
            {
                return true;
            }
            return false;
        }

        public override bool Equals(object a)
        {
            try
            {
                // An argument that is not a RebarShape2 makes the cast throw and is reported as
                // false. A null argument casts without error and also ends as false through ==.
                RebarShape2 b = (RebarShape2)a;
                return this == b;
            }
            catch
            {

                return false;
            }
        }

        /// <summary>
        /// je-li polohově stejný a rozdíl x,y,z bodů je menší než 2 mm včetně rozsahu pruhu
        /// </summary>
        /// <param name="a">pruh</param>
        /// <param name="b">jiný pruh</param>
        /// <returns>TRUE - je stejný</returns>
        public static bool IsSameGeometry(RebarShape2 a, RebarShape2 b)
        {
            // Same checks as == without the per-position test for stirrup-like bar types, so a
            // shape compared with itself again gives false.
            if(!ReferenceEquals(a, null) && !ReferenceEquals(b, null)
               && a == (RebarModel.RebarLayout)b && a.GetShapeCode2() == b.GetShapeCode2()
               && a.GetDirectionX() == b.GetDirectionX() && a.GetDirectionY() == b.GetDirectionY()
               && a.GetDirectionZ() == b.GetDirectionZ() && a.GetPointGroup(0).Count == b.GetPointGroup(0).Count)
            {
                double offset = 0.002;

                for (int x = 0; x < a.GetPointGroup(0).Count - 1; x++)
                {
                    double a_bodx = REX.Common.Geometry.REXGeomUtilityBase.GetLength(a.GetPointGroup(0)[x + 1].ToArray(), a.GetPointGroup(0)[x].ToArray());
                    double b_bodx = REX.Common.Geometry.REXGeomUtilityBase.GetLength(b.GetPointGroup(0)[x + 1].ToArray(), b.GetPointGroup(0)[x].ToArray());
                    // posunutí o 1 svislou prutu
                    if (Math.Abs(b_bodx - a_bodx) > offset)
                    {
                        return false;
                    }
                }

                // posunuto jen o 1 prut
                if (((Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) > offset && Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) < offset && Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) < offset) ||
                    (Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) < offset && Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) > offset && Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) < offset) ||
                    (Math.Abs(a.Positions[0].GetX() - b.Positions[0].GetX()) < offset && Math.Abs(a.Positions[0].GetY() - b.Positions[0].GetY()) < offset && Math.Abs(a.Positions[0].GetZ() - b.Positions[0].GetZ()) > offset)))
                {
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// je-li nastavení pruta stejné
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool IsSameBarSettings(RebarShape2 a, RebarShape2 b)
        {
            // Compares bar settings rather than placement: shape code, diameter, bend radius,
            // clearance, type, subtype, steel, span, both hooks through their == and Dimensions
            // through CompareTo.
            if (!ReferenceEquals(a, null) && !ReferenceEquals(b, null)
                && a.GetShapeCode2() == b.GetShapeCode2() && a.GetDiameter() == b.GetDiameter()
                && a.GetBendRadius() == b.GetBendRadius() && a.GetClearance() == b.GetClearance()
                && a.GetBarSubType() == b.GetBarSubType() && a.GetBarType() == b.GetBarType()
                && a.GetSteelType() == b.GetSteelType() && a.GetSpan() == b.GetSpan()
                && a.StartHook == b.StartHook && a.EndHook == b.EndHook
                && a.Dimensions.CompareTo(b.Dimensions) == 0) // REX.ContentGenerator.Families.REXRebarShapeDimensions
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Tests for null by reference, so the overloaded == is not involved.
        /// </summary>
        public static bool IsNull(RebarShape2 a)
        {
            return ReferenceEquals(a, null);
        }
        #endregion
    }
}
