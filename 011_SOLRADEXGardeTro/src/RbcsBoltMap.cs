/*
 * Keeps a rectangular plate's bolt layout consistent along its width (X) and height (Y) axes, each
 * described by an offset, a list of spacings, an edge distance and a bolt count. The constructor
 * subscribes to the parameters' Change events, and every handler ends in OffsetUpdate, which
 * rewrites the offset or the edge distance so that they fill the plate length left over by the
 * spacing value. A changed bolt count grows or shrinks the spacing list by one entry, and a
 * changed spacing list writes the bolt count back. Three shared fields, bUpdating, bEnableEvents
 * and flagListUpdate, stop these handlers from re-running on the values they write themselves.
 */
using System;
using System.Collections;
using System.ComponentModel;

namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// Class for the management of the bolt map in an axis of the rectangular plate
    /// </summary>
    public class RbcsBoltMap
    {
        #region Variables
        /// <summary>
        /// The width-axis trio (offset, spacing list, edge distance) that OffsetUpdate receives by
        /// ref with bFlag true.
        /// </summary>
        RbcsParameter paramXOffset;
        RbcsParameter paramColumnSpacing;
        RbcsParameter paramXEdgeDistance;
        /// <summary>
        /// The height-axis trio that OffsetUpdate receives by ref with bFlag false.
        /// </summary>
        RbcsParameter paramYOffset;
        RbcsParameter paramRowSpacing;
        RbcsParameter paramYEdgeDistance;
        /// <summary>
        /// Bolt counts per axis; their handlers add or remove spacing entries so that a list holds
        /// count minus one values.
        /// </summary>
        RbcsParameter paramNumberBoltY;
        RbcsParameter paramNumberBoltX;
        /// <summary>
        /// The hole diameter has no Change handler here; it is only written when the bolt diameter
        /// changes.
        /// </summary>
        RbcsParameter paramHoleDiam;
        RbcsParameter paramBoltDiameter;
        
        /// <summary>
        /// The plate lengths that OffsetUpdate shares out between offset, spacing and edge
        /// distance.
        /// </summary>
        double width;
        double height;
       
        /// <summary>
        /// These flags persist between events and pick OffsetUpdate's mode: with both false the
        /// free length is split evenly, flagNumberBolt set keeps the offset and recomputes the
        /// edge, and flagOffset set keeps the edge and recomputes the offset.
        /// </summary>
        bool flagNumberBoltX = false;
        bool flagOffsetX = false;
        bool flagNumberBoltY = false;
        bool flagOffsetY = false;

        /// <summary>
        /// True while OffsetUpdate writes; the offset, edge and spacing handlers then ignore the
        /// Change events those writes cause. The bolt-count handlers do not check it.
        /// </summary>
        bool bUpdating = false;
        /// <summary>
        /// False while a handler is recomputing, so a bolt-count handler reached during that work
        /// skips its defaults and its OffsetUpdate call. It starts false and is set true only at
        /// the end of the constructor.
        /// </summary>
        bool bEnableEvents = false;
        /// <summary>
        /// True while a bolt-count handler rewrites a spacing list, so the spacing handler does not
        /// write the count back in the middle of the resize.
        /// </summary>
        bool flagListUpdate = false;

        #endregion
        
        /// <summary>
        /// Constructor for <see cref="RbcsBoltMap"/> object
        /// </summary>
        /// <param name="pXOffset">Parameter for the offset of the bolt axis regarding to the Width-Axis</param>
        /// <param name="pColumnSpacing">Parameter for the spacing between the bolts in the Width-Axis</param>
        /// <param name="pXEdgeDistance">Parameter for the Edge distance of the bolt axis regarding to the Width-Axis</param>
        /// <param name="pYOffset">Parameter for the offset of the bolt axis regarding to the Height-Axis</param>
        /// <param name="pRowSpacing">Parameter for the spacing between the bolts in the Height-Axis</param>
        /// <param name="pYEdgeDistance">Parameter for the Edge distance of the bolt axis regarding to the Height-Axis</param>
        /// <param name="pNumberBoltY">Parameter for the number of the bolts in the Height-Axis</param>
        /// <param name="pNumberBoltX">Parameter for the number of the bolts in the Width-Axis</param>
        /// <param name="pBoltDiameter">Parameter for the Bolt Diameter</param>
        /// <param name="pHoleDiam">Parameter for the Hole Diameter</param>
        /// <param name="width">the width of the plate</param>
        /// <param name="height">the height of the plate</param>
        public RbcsBoltMap(ref RbcsParameter pXOffset, ref RbcsParameter pColumnSpacing, ref RbcsParameter pXEdgeDistance, 
            ref RbcsParameter pYOffset, ref RbcsParameter pRowSpacing, ref RbcsParameter pYEdgeDistance, 
            ref RbcsParameter pNumberBoltY, ref RbcsParameter pNumberBoltX, 
            ref RbcsParameter pBoltDiameter, ref RbcsParameter pHoleDiam,
            double width, double height)
        {
            // ref only passes the caller's references; the fields share the same parameter
            // objects, so edits made elsewhere reach these handlers through Change.
            paramXOffset = pXOffset;
            paramXOffset.Change += new EventHandler(paramXOffset_Change);
            paramColumnSpacing = pColumnSpacing;
            paramColumnSpacing.Change += new EventHandler(paramColumnSpacing_Change);
            paramXEdgeDistance = pXEdgeDistance;
            paramXEdgeDistance.Change += new EventHandler(paramXEdgeDistance_Change);            
            paramYOffset = pYOffset;
            paramYOffset.Change += new EventHandler(paramYOffset_Change);
            paramRowSpacing = pRowSpacing;
            paramRowSpacing.Change += new EventHandler(paramRowSpacing_Change);
            paramYEdgeDistance = pYEdgeDistance;
            paramYEdgeDistance.Change += new EventHandler(paramYEdgeDistance_Change);            
            paramNumberBoltY = pNumberBoltY;
            paramNumberBoltY.Change += new EventHandler(paramNumberBoltY_Change);
            paramNumberBoltX = pNumberBoltX;
            paramNumberBoltX.Change += new EventHandler(paramNumberBoltX_Change);

            // The hole-diameter parameter is stored but not subscribed, so editing it directly
            // triggers no recalculation.
            paramHoleDiam = pHoleDiam;
            paramBoltDiameter = pBoltDiameter;
            paramBoltDiameter.Change += new EventHandler(paramBoltDiameter_Change);
            
            this.width = width;
            this.height = height;

            flagNumberBoltX = false;
            flagOffsetX = false;
            flagNumberBoltY = false;
            flagOffsetY = false;

            bEnableEvents = true;
        }


        #region Link Events

        //Link events for the parameters
        private void paramBoltDiameter_Change(object sender, EventArgs e)
        {
            //Event that raise changes in the parameter bolt diameter (Edit Container)
            paramHoleDiam.NumericValue = GetDefaultHoleDiam(this.paramBoltDiameter.NumericValue);

        }
             
        // PARAMETERS TO INTERNAL EFFECT
        # region HeightPrm
        private void paramNumberBoltY_Change(object sender, EventArgs e)
        {
            // Copies the row spacings into val; n becomes the index of the last spacing. A list
            // holding only a single 0 counts as empty (n = -1).
            flagListUpdate = true;
            int n = 0;
            ArrayList val = new ArrayList();
            double[] lval = paramRowSpacing.ListValue;

            for (int Cont = 0; Cont < lval.Length; Cont++)
            {
                val.Add(lval[Cont]);
            }
            n = val.Count - 1;
            if (val.Count == 1 && (double)val[0] == 0) n = -1;

            // With an empty list, defaults come from GetBreakDownMinValues on the height. For
            // example, a height of 200 gives offset 50, spacing [100] and edge 50, each rounded to
            // GardeTro.UniPrec.
            if (n == -1)
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;

                    double PitchX = 0;
                    double PitchY = 0;
                    double dEdge;
                    this.GetBreakDownMinValues(out PitchX, out PitchY, out dEdge, this.height);
                    this.paramYOffset.NumericValue = System.Math.Round(PitchX, GardeTro.UniPrec);
                    double[] lvc = new double[1];
                    lvc[0] = System.Math.Round(PitchY, GardeTro.UniPrec);
                    this.paramRowSpacing.ListValue = lvc;
                    this.paramYEdgeDistance.NumericValue = System.Math.Round(dEdge, GardeTro.UniPrec);

                    bEnableEvents = true;
                }

                flagListUpdate = false;
                return;
            }

            // Grows the list only when it is exactly one entry short, which happens when the count
            // rises by one. The last spacing is repeated: with count 4 and [60,70], n=1 equals
            // 4-3, so the list becomes [60,70,70] with n=2 and the loop ends. A list that is short
            // by more than one entry is left unchanged.
            if (n < Convert.ToInt32(this.paramNumberBoltY.NumericValue) - 2)
            {
                while (n == Convert.ToInt32(this.paramNumberBoltY.NumericValue) - 3)
                {
                    double temp = (double)val[n];
                    double[] ListVal = new double[lval.Length + 1];

                    for (int Cont = 0; Cont < ListVal.Length - 1; Cont++)
                    {
                        ListVal[Cont] = lval[Cont];
                    }
                    ListVal[ListVal.Length - 1] = temp;
                    this.paramRowSpacing.ListValue = ListVal;

                    lval = this.paramRowSpacing.ListValue;
                    val.Clear();

                    for (int Cont = 0; Cont < lval.Length; Cont++)
                    {
                        val.Add(lval[Cont]);
                    }
                    n = val.Count - 1;
                    if (val.Count == 1 && (double)val[0] == 0) n = -1;
                }

            }

            // Shrinks the list when it has one entry too many, which happens when the count falls
            // by one. With count 3 and [60,70,80] the last entry is dropped to give [60,70].
            // Dropping the only entry leaves [0], the empty marker.
            if (n != -1 && n == Convert.ToInt32(this.paramNumberBoltY.NumericValue) - 1)
            {

                do
                {
                    lval = this.paramRowSpacing.ListValue;
                    val.Clear();

                    for (int Cont = 0; Cont < lval.Length; Cont++)
                    {
                        val.Add(lval[Cont]);
                    }
                    n = val.Count;
                    double[] ListVal = new double[lval.Length - 1];

                    if (ListVal.Length != 0)
                    {
                        for (int Cont = 0; Cont < ListVal.Length; Cont++)
                        {
                            ListVal[Cont] = lval[Cont];
                        }
                        this.paramRowSpacing.ListValue = ListVal;
                    }
                    else
                    {
                        this.paramRowSpacing.ListValue = new double[1];
                    }

                } while (n == Convert.ToInt32(this.paramNumberBoltY.NumericValue) - 1);

            }

            // After a resize the Y flags are cleared, so OffsetUpdate re-splits the free height
            // evenly between offset and edge distance. This is skipped when another handler caused
            // the count change.
            if (bEnableEvents == true)
            {
                flagOffsetY = false;
                flagNumberBoltY = false;
                this.OffsetUpdate(ref paramRowSpacing, ref paramYOffset, ref paramYEdgeDistance, false);
            }

            flagListUpdate = false;
        }

        /// <summary>
        /// A user edit to the edge distance: the edge is kept and OffsetUpdate recomputes offset =
        /// height - spacing - edge. The flags stay set, so later spacing edits also keep the edge
        /// fixed.
        /// </summary>
        private void paramYEdgeDistance_Change(object sender, EventArgs e)
        {
            if (this.bUpdating == false)
            {

                flagOffsetY = true;
                flagNumberBoltY = false;
                bEnableEvents = false;
                this.OffsetUpdate(ref paramRowSpacing, ref paramYOffset, ref paramYEdgeDistance, false);

                bEnableEvents = true;
            }
        }

        /// <summary>
        /// A user edit to the offset: the offset is kept and OffsetUpdate recomputes edge = height
        /// - spacing - offset.
        /// </summary>
        private void paramYOffset_Change(object sender, EventArgs e)
        {
            if (bUpdating == false)
            {
                flagOffsetY = false;
                flagNumberBoltY = true;
                bEnableEvents = false;
                this.OffsetUpdate(ref paramRowSpacing, ref paramYOffset, ref paramYEdgeDistance, false);
                bEnableEvents = true;
            }
        }

        /// <summary>
        /// Recomputes using whichever mode the last offset or edge edit chose. When the user edited
        /// the spacings themselves, the count is set to the number of entries plus one, for example
        /// [60,70] gives 3. The count handler that this reaches then runs with bEnableEvents false
        /// and finds nothing to resize.
        /// </summary>
        private void paramRowSpacing_Change(object sender, EventArgs e)
        {
            if (bUpdating == false)
            {
                bEnableEvents = false;

                this.OffsetUpdate(ref paramRowSpacing, ref paramYOffset, ref paramYEdgeDistance, false);

                if (flagListUpdate == false)
                    paramNumberBoltY.NumericValue = paramRowSpacing.ListValue.Length + 1;

                bEnableEvents = true;
            }
        }
        #endregion

        #region WidthPrm
        /// <summary>
        /// Mirrors paramNumberBoltY_Change for the width axis: column spacings, the width, and
        /// bFlag true.
        /// </summary>
        private void paramNumberBoltX_Change(object sender, EventArgs e)
        {
            flagListUpdate = true;
            int n = 0;
            ArrayList val = new ArrayList();
            double[] lval = paramColumnSpacing.ListValue;

            for (int Cont = 0; Cont < lval.Length; Cont++)
            {
                val.Add(lval[Cont]);
            }
            n = val.Count - 1;
            if (val.Count == 1 && (double)val[0] == 0) n = -1;

            if (n == -1)
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;

                    double PitchX = 0;
                    double PitchY = 0;
                    double dEdge;
                    this.GetBreakDownMinValues(out PitchX, out PitchY, out dEdge, this.width);
                    this.paramXOffset.NumericValue = System.Math.Round(PitchX, GardeTro.UniPrec);
                    double[] lvc = new double[1];
                    lvc[0] = System.Math.Round(PitchY, GardeTro.UniPrec);
                    this.paramColumnSpacing.ListValue = lvc;
                    this.paramXEdgeDistance.NumericValue = System.Math.Round(dEdge, GardeTro.UniPrec);

                    bEnableEvents = true;
                }

                flagListUpdate = false;
                return;
            }

            // Grows the list by repeating the last spacing only when it is exactly one entry short
            // of count minus one.
            if (n < Convert.ToInt32(this.paramNumberBoltX.NumericValue) - 2)
            {
                while (n == Convert.ToInt32(this.paramNumberBoltX.NumericValue) - 3)
                {
                    double temp = (double)val[n];
                    double[] ListVal = new double[lval.Length + 1];

                    for (int Cont = 0; Cont < ListVal.Length - 1; Cont++)
                    {
                        ListVal[Cont] = lval[Cont];
                    }
                    ListVal[ListVal.Length - 1] = temp;
                    this.paramColumnSpacing.ListValue = ListVal;

                    lval = this.paramColumnSpacing.ListValue;
                    val.Clear();

                    for (int Cont = 0; Cont < lval.Length; Cont++)
                    {
                        val.Add(lval[Cont]);
                    }
                    n = val.Count - 1;
                    if (val.Count == 1 && (double)val[0] == 0) n = -1;
                }

            }

            // Drops the last column spacing when the list has one entry too many; removing the
            // only entry leaves [0].
            if (n != -1 && n == Convert.ToInt32(this.paramNumberBoltX.NumericValue) - 1)
            {

                do
                {
                    lval = this.paramColumnSpacing.ListValue;
                    val.Clear();

                    for (int Cont = 0; Cont < lval.Length; Cont++)
                    {
                        val.Add(lval[Cont]);
                    }
                    n = val.Count;
                    double[] ListVal = new double[lval.Length - 1];

                    if (ListVal.Length != 0)
                    {
                        for (int Cont = 0; Cont < ListVal.Length; Cont++)
                        {
                            ListVal[Cont] = lval[Cont];
                        }
                        this.paramColumnSpacing.ListValue = ListVal;
                    }
                    else
                    {
                        this.paramColumnSpacing.ListValue = new double[1];
                    }

                } while (n == Convert.ToInt32(this.paramNumberBoltX.NumericValue) - 1);

            }

            // Clears the X flags so the free width is split evenly after the resize.
            if (bEnableEvents == true)
            {
                flagNumberBoltX = false;
                flagOffsetX = false;
                this.OffsetUpdate(ref paramColumnSpacing, ref paramXOffset, ref paramXEdgeDistance, true);
            }

            flagListUpdate = false;
        }
        /// <summary>
        /// Recomputes the X offset or edge using the current X flags, then writes count = entries +
        /// 1 unless a count change caused this event.
        /// </summary>
        private void paramColumnSpacing_Change(object sender, EventArgs e)
        {
            if (bUpdating == false)
            {
                bEnableEvents = false;

                OffsetUpdate(ref paramColumnSpacing, ref paramXOffset, ref paramXEdgeDistance, true);

                if (flagListUpdate == false)
                    paramNumberBoltX.NumericValue = paramColumnSpacing.ListValue.Length + 1;

                bEnableEvents = true;
            }
        }
        /// <summary>
        /// Keeps the X offset and recomputes the X edge distance from the width.
        /// </summary>
        private void paramXOffset_Change(object sender, EventArgs e)
        {
            if (bUpdating == false)
            {
                bEnableEvents = false;

                flagNumberBoltX = true;
                flagOffsetX = false;

                OffsetUpdate(ref paramColumnSpacing, ref paramXOffset, ref paramXEdgeDistance, true);

                bEnableEvents = true;
            }
        }
        /// <summary>
        /// Keeps the X edge distance and recomputes the X offset from the width.
        /// </summary>
        private void paramXEdgeDistance_Change(object sender, EventArgs e)
        {
            if (bUpdating == false)
            { 
                bEnableEvents = false;

                flagNumberBoltX = false;
                flagOffsetX = true;

                OffsetUpdate(ref paramColumnSpacing, ref paramXOffset, ref paramXEdgeDistance, true);

                bEnableEvents = true;
            }
        }
        #endregion

        #endregion

        /// <summary>
        /// Return the for the specified bolt diameter the matchable standard hole diameter
        /// </summary>
        /// <param name="BoltDiam">bolt diameter</param>
        /// <returns>The hole diameter</returns>
        public double GetDefaultHoleDiam(double BoltDiam)
        {
            // Both tools are fetched from GardeTro.Rcad on every call; the unit utility is queried
            // for the architectural application.
            Autodesk.SOLRADEX.Steel.IRbcsDotTools rARTool = GardeTro.Rcad.GetSteelTools();
            Autodesk.SOLRADEX.Root.IRbctDotUnitUtil oUnitUtil = GardeTro.Rcad.GetUnitUtil(Autodesk.SOLRADEX.Root.eRBCT_APPLICATION.ERBCT_APP_ARCHITECTURAL);
            
            // In imperial mode the hole is one sixteenth of an inch over the bolt, whatever its
            // size.
            if(oUnitUtil.IsImperialUnitModeOn() == true)
            {
                return (BoltDiam + 0.0625); //BoltDiam + 1/16 in.
            }
            else
            {            
                // Metric allowances: under "CM 66" a bolt up to 24 gets +2 and a larger one +3, so
                // 24 gives 26. Under any other standard a bolt up to 14 gets +1, up to 24 gets +2
                // and above that +3, so 12 gives 13 and 16 gives 18.
                if (rARTool.getStructuralStandard() == "CM 66")
                {
                    if(BoltDiam <= 24)
                        return (BoltDiam + 2);
                    else
                        return (BoltDiam + 3);
                }
                else
                {
                    if(BoltDiam <= 14)
                        return (BoltDiam + 1);
                    else if(BoltDiam > 14 && BoltDiam <= 24)
                        return (BoltDiam + 2);
                    else
                        return (BoltDiam + 3);                    
                }
            }
        }


        /// <summary>
        /// Performe the Main recalculation and position the offsets
        /// </summary>
        /// <param name="Parameter">SOLRADEX main parameter</param>
        /// <param name="Parameter1">SOLRADEX complementary parameter</param>
        /// <param name="Parameter2">SOLRADEX complementary parameter</param>
        /// <param name="bFlag">Apply this change for Width or Height</param>
        private void OffsetUpdate(ref RbcsParameter Parameter, ref RbcsParameter Parameter1, ref RbcsParameter Parameter2, bool bFlag)
        {
            double len;
            bool flagNumberBolt;
            bool flagOffset;
            ArrayList val = new ArrayList();
            double param =0;

            try
            {
                // Set first, so any Change event raised by the writes below is ignored by the
                // offset, edge and spacing handlers.
                bUpdating = true;
                // bFlag picks the plate length and the flag pair of one axis; the three parameters
                // passed in must belong to the same axis.
                if (bFlag == true)
                {
                    len = this.width;
                    flagNumberBolt = this.flagNumberBoltX;
                    flagOffset = this.flagOffsetX;
                }
                else
                {
                    len = this.height;
                    flagNumberBolt = this.flagNumberBoltY;
                    flagOffset = this.flagOffsetY;
                }

                double[] lval = Parameter.ListValue;

                val.Clear();
                for (int Cont = 0; Cont < lval.Length; Cont++)
                {
                    val.Add(lval[Cont]);
                }
                
                // The spacing parameter's NumericValue is the amount taken off the plate length;
                // the list entries copied into val are not used in the arithmetic.
                param = Convert.ToDouble(Parameter.NumericValue);

                // Even split: with width 300 and spacing value 180 the free length is 120, giving
                // offset 60 and edge 60. With 121 the result is 60.5 and 60.5; the edge takes
                // whatever remains after rounding the offset.
                if (flagNumberBolt == false && flagOffset == false)
                {
                    double dTmp = len - param;

                    Parameter1.NumericValue = System.Math.Round(dTmp / 2, 1);
                    Parameter2.NumericValue = System.Math.Round(dTmp - Convert.ToDouble(Parameter1.NumericValue), 1);


                }
                else if (flagNumberBolt == true && flagOffset == false)
                {
                    // Offset kept: with length 300, spacing 180 and offset 50 the edge becomes 70.
                    // Results here are rounded to one decimal, not to GardeTro.UniPrec.
                    double dTmp = len - param - Convert.ToDouble(Parameter1.NumericValue);
                    Parameter2.NumericValue = System.Math.Round(dTmp, 1);
                }
                else
                {
                    // Edge kept: offset = length - spacing - edge. When both flags are true,
                    // nothing is written.
                    if (flagNumberBolt == false)
                    {
                        double dTmp = len - param - Convert.ToDouble(Parameter2.NumericValue);
                        Parameter1.NumericValue = System.Math.Round(dTmp, 1);
                    }
                }
                bUpdating = false;
            }
            catch (Exception)
            {
                // Any exception while reading or writing the parameters ends the update without
                // changing anything further.
                return;
            }
        }


        #region interface Edit Dimension Control

        /// <summary>
        /// Used for both axes despite the parameter name. The length is split into a quarter for
        /// the offset (PitchX), a half for the single spacing (PitchY) and a quarter for the edge;
        /// when the floating-point sum misses the length, the spacing is moved by 1.
        /// </summary>
        private void GetBreakDownMinValues(out double PitchX, out double PitchY, out double dEdge, double PlateHeight)
        {
            double Ratio = PlateHeight;

            PitchX = 0.25 * Ratio;
            PitchY = 0.5 * Ratio;
            dEdge = 0.25 * Ratio;

            if ((PitchX + PitchY + dEdge) > Ratio)
            {
                PitchY = PitchY - 1;
            }
            else if ((PitchX + PitchY + dEdge) < Ratio)
            {
                PitchY = PitchY + 1;
            }
        }

        /// <summary>
        /// Return or Sets the plate width
        /// </summary>
        public double WidthPlate 
        {
            get 
            { 
                return this.width; 
            }

            set 
            {
                // A new width re-splits the offset and edge distance evenly around the existing
                // spacing. This is skipped when GardeTro.HideParameterEvents is set.
                this.width = value;

                // Clearing the X flags forces the even split of the new free width. bEnableEvents
                // stays false during the update so that count handlers reached meanwhile do
                // nothing.
                this.bEnableEvents = false;
                this.flagNumberBoltX = false;
                this.flagOffsetX = false;

                // When GardeTro.HideParameterEvents is set, only the stored width changes; the
                // offset and edge keep their old values.
                if (GardeTro.HideParameterEvents == false)
                    OffsetUpdate(ref this.paramColumnSpacing, ref this.paramXOffset, ref this.paramXEdgeDistance, true);

                this.bEnableEvents = true;
            }
        }

        /// <summary>
        /// Return or Sets the plate height
        /// </summary>
        public double HeightPlate
        {
            get { return this.height; }

            set
            {
                // Same as WidthPlate for the height axis: the offset and edge distance are
                // re-split evenly around the row spacing unless GardeTro.HideParameterEvents is
                // set.
                this.height = value;

                this.bEnableEvents = false;
                this.flagNumberBoltY = false;
                this.flagOffsetY = false;

                if (GardeTro.HideParameterEvents == false)
                    OffsetUpdate(ref this.paramRowSpacing, ref this.paramYOffset, ref this.paramYEdgeDistance, false);

                this.bEnableEvents = true;
            }
        }
        #endregion interface Edit Dimension Control
        
    }
}
