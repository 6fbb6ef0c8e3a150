/*
 * Lays out evenly spaced items along a length as a series of zones. Each zone is a ProfilePoint: X
 * is the zone start, Y the length its items span, Z the spacing and Kind the item count. A layout
 * comes either from parameters, where BuildFromParameters places a main zone and up to two dense
 * end zones, or from zone boundaries and spacings. In the second case BuildFromCoordinates counts
 * items, corrects the last zone by ZoneMode and evens the gaps between zones. Save and Load share
 * one binary field order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace App.Zoning
{
    class ZoneLayout
    {
        public int GetZoneCount()
        {
            return zoneCount;
        }

        /// <summary>
        /// Save writes this first as a leading marker, and Load treats a first value of zero or
        /// less as meaning no data.
        /// </summary>
        public const int DefaultSpacingCount = 1;

        double length, spacing, denseLength, denseSpacing, firstZonePosition;
        double[] coords, spacings;
        int zoneCount;
        Primitives.ProfilePoint[] zones;

        public ZoneLayout()
        {
        }


        public ZoneLayout(double _dLen, double _dDist, double _dDenseLen, double _dDenseDist, int _nZones, double _dFirstZonePos)
        {
            length = _dLen;
            spacing = _dDist;
            denseLength = _dDenseLen;
            denseSpacing = _dDenseDist;
            zoneCount = _nZones;
            firstZonePosition = _dFirstZonePos;
            BuildFromParameters();
        }

        /// <summary>
        /// In this boundary form, _coords holds the zone boundaries, with zone i running from
        /// _coords[i] to _coords[i+1], so it needs one more entry than _spacing. This overload
        /// smooths in Smoothed mode.
        /// </summary>
        public ZoneLayout(double[] _coords, double[] _spacing):this(_coords, _spacing, true) { 
        }

        public ZoneLayout(double[] _coords, double[] _spacing, bool smooth) : this(_coords, _spacing, smooth, ZoneLayout.ZoneMode.Smoothed) 
        {
        }

        public ZoneLayout(double[] _coords, double[] _spacing, bool smooth, ZoneLayout.ZoneMode zMode)
        {
            // Both arrays are copied, and building later moves entries of coords, so the caller's
            // arrays stay unchanged.
            coords = new double[_coords.Length];
            _coords.CopyTo(coords, 0);
            spacings = new double[_spacing.Length];
            _spacing.CopyTo(spacings, 0);
            BuildFromCoordinates(smooth, zMode);
        }

        /// <summary>
        /// Every array is copied, so the two layouts can be rebuilt independently. All three source
        /// arrays must be set.
        /// </summary>
        public ZoneLayout(ZoneLayout Source)
        {
            length = Source.length;
            spacing = Source.spacing;
            denseLength = Source.denseLength;
            denseSpacing = Source.denseSpacing;
            zoneCount = Source.zoneCount;
            firstZonePosition = Source.firstZonePosition;
            coords = new double[Source.coords.Length];
            Source.coords.CopyTo(coords, 0);
            spacings = new double[Source.spacings.Length];
            Source.spacings.CopyTo(spacings, 0);
            zones = new Primitives.ProfilePoint[Source.zones.Length];
            Source.zones.CopyTo(zones, 0);
        }

        public Primitives.ProfilePoint[] GetZones()
        {
            // Returns the internal array itself, so changes the caller makes alter this layout.
            return zones;
        }

        public ZoneLayout(Primitives.ProfilePoint[] Source)
        {
            length = 0;
            spacing = 0;
            denseLength = 0;
            denseSpacing = 0;
            // The total length is the sum of the zone lengths and the start is the first zone's X.
            // The parameter fields stay zero, and coords and spacings stay unset.
            zoneCount = Source.GetLength(0);
            if (zoneCount > 0)
            {
                zones = new Primitives.ProfilePoint[Source.Length];
                firstZonePosition = Source[0].X;
                Source.CopyTo(zones, 0);
                for (int i = 0; i < zoneCount; i++)
                {
                    length += Source[i].Y;
                }
            }
            else
            {
                zones = new Primitives.ProfilePoint[0];
            }
        }

        public double GetTotalLength()
        {
            return length;
        }

        /// <summary>
        /// With one zone, divisor 2 centres the items: length 10 at spacing 3 gives 4 items
        /// spanning 9, with the start shifted by 0.5. With two zones, zone 0 becomes a dense start
        /// zone and zone 1 the main zone. With three, zone 2 repeats the dense zone at the far end,
        /// and the main zone's leftover is split over both sides.
        /// </summary>
        private void BuildFromParameters()
        {
            zones = new Primitives.ProfilePoint[zoneCount];
            double[] lengths = new double[zoneCount];
            spacings = new double[zoneCount];
            coords = new double[zoneCount];
            int[] counts = new int[zoneCount];
            int mainZone = 0;
            double offset, divisor = 2.0;
            lengths[0] = length;
            spacings[0] = spacing;
            coords[0] = firstZonePosition;
            if (zoneCount > 1)
            {
                mainZone = 1;
                divisor = 1.0;
                lengths[mainZone] = lengths[0];
                spacings[mainZone] = spacings[0];
                lengths[0] = denseLength;
                spacings[0] = denseSpacing;
                // The dense count is rounded to the nearest whole number, and the dense length is
                // snapped to whole spacings so the main zone begins exactly where the dense items
                // end. For example, dense length 3 at spacing 1 gives 4 items over 3.
                counts[0] = (int)(lengths[0] / spacings[0] + 0.5) + 1;
                lengths[0] = (counts[0] - 1) * denseSpacing;
                lengths[mainZone] -= lengths[0];
                coords[mainZone] = coords[0] + lengths[0];
            }
            if (zoneCount > 2)
            {
                divisor = 2.0;
                lengths[2] = lengths[0];
                spacings[2] = spacings[0];
                coords[2] = coords[0] + length - lengths[2];
                counts[2] = counts[0];
                lengths[mainZone] -= lengths[2];
            }
	
            counts[mainZone] = (int) (lengths[mainZone] / spacings[mainZone]) + 1;
            // With end zones on both sides, one item is dropped when count times spacing lands
            // within 0.1 of the main length. For example, length 5.95 at spacing 2 gives 3 items
            // (3×2=6), which is reduced to 2.
            if  ((Math.Abs(counts[mainZone] * spacings[mainZone] - lengths[mainZone]) < 0.1) && (zoneCount > 2))
            {
                counts[mainZone]--;
            }
            offset = (lengths[mainZone] - (counts[mainZone] - 1) * spacings[mainZone]) / divisor;
            if (zoneCount > 1)
            {
                // Items are removed from the main zone until the leftover gap is at least the
                // dense spacing. For example, total 10, spacing 2 and dense 3 at spacing 1 leave a
                // main length of 7 holding 4 items over 6. The gap of 1 equals the dense spacing,
                // so the main zone starts at 4.
                while (offset < spacings[0])
                {
                    offset= (lengths[mainZone]-((--counts[mainZone])-1)*spacings[mainZone])/divisor;
                }
            }
            coords[mainZone] += offset;
            lengths[mainZone] = (counts[mainZone] - 1) * spacings[mainZone];
            if (zoneCount == 2)
            {
                BalanceTwoZones(ref lengths, ref counts);
            }
            for (int i = 0; i < zoneCount; i++)
            {
		        zones[i] = CreateZone(coords[i], lengths[i], spacings[i], counts[i]);
            }
        }

        private void Recalculate()
        {
            Recalculate(true);
        }

        private void Recalculate(bool smooth)
        {
            BuildFromCoordinates(smooth, ZoneLayout.ZoneMode.Smoothed);
        }

        private void BuildFromCoordinates(bool smooth, ZoneLayout.ZoneMode mode)
        {
            zoneCount = spacings.Length;
	        zones = new Primitives.ProfilePoint[zoneCount];
	    
            double []lengths = new double[zoneCount];
            int[]counts = new int[zoneCount];
            double correction = 0;
            if (mode == ZoneLayout.ZoneMode.Compact)
            {
                CompactSpacings();
            }
            // Boundary differences go through SubtractRounded so that float noise in the
            // coordinates does not change item counts.
            this.length = SubtractRounded(coords[zoneCount], coords[0]);
            for (int i = 0; i < zoneCount; i++)
	        {
		        double length = SubtractRounded(coords[i+1],coords[i]);
		        lengths[i] = length;
        		
                // A zone with zero or negative spacing keeps a count of 0 and its full boundary
                // length.
                if (spacings[i] > 0)
                {
                    if (mode == ZoneMode.Compact)
                    {
                        // Compact counts use plain truncation and add one item only on the last
                        // zone. They keep the boundary length as the covered length, because
                        // CompactSpacings has already made the spacings fit.
                        counts[i] = (int)(length / spacings[i]) + ((i == zoneCount - 1) ? 1 : 0);
                    }
                    else
                    {
                        // The 1e-5 nudge keeps an exact fit such as 6/2 from truncating to 2
                        // through rounding error. One item is then added on the last zone, or
                        // whenever count×spacing falls short of the zone length.
                        counts[i] = (int)(length / spacings[i] + 0.00001);
			    
			            if ((i == zoneCount-1) || ((counts[i]*spacings[i])<length)) 
                            counts[i]++;
					    lengths[i] = 1000000 * (counts[i] - 1) * spacings[i] / 1e+06;
			    
                        // Only the last zone's start is corrected. Raw skips the correction and
                        // Fixed computes it but does not apply it. Adjusted and Smoothed shift by
                        // the full leftover, except that Smoothed with a single zone shifts by
                        // half to centre the items. For example, boundaries 0 and 10 at spacing 3
                        // give 4 items over 9 and a start of 0.5.
                        if ((i == zoneCount - 1) && mode != ZoneLayout.ZoneMode.Raw)
                        {
                            correction = length - lengths[i];
                            if (((zoneCount == 1) && (mode == ZoneLayout.ZoneMode.Smoothed)))
                            {
                                correction *= 0.5;
                            }
                            if (mode != ZoneLayout.ZoneMode.Fixed)
				            {
					            coords[i] += correction;
				            }
                        }
                    }
                }
	        }
            if (smooth == true)
            {
                if (zoneCount == 2)
                {
                    BalanceTwoZones(ref lengths, ref counts);
                }
                else if (zoneCount > 2)
                {
                    BalanceInnerZones(ref lengths, ref counts);
                }
            }
            for (int i = 0; i < zoneCount; i++) 
	        {
		        zones[i] = CreateZone(coords[i], lengths[i], spacings[i], counts[i]);
	        }
        }

        /// <summary>
        /// AddRounded and SubtractRounded round each operand to 1e-5 units before combining them.
        /// For example, 0.3 − 0.1 becomes 30000 − 10000 = 20000, which gives exactly 0.2 instead of
        /// a value just below it.
        /// </summary>
        private double AddRounded(double first, double second)
        {
            double d, e;
            d = Math.Round(1e+05 * first);
            e = Math.Round(1e+05 * second);
            return (d + e) / 1e+05;
        }

        private double SubtractRounded(double first, double second)
        {
            double d, e;
            d = Math.Round(1e+05 * first);
            e = Math.Round(1e+05 * second);
            return (d - e) / 1e+05;
        }

        /// <summary>
        /// Adjusts boundaries and spacings in place so that each zone holds whole spacings, for one
        /// to three zones. The first zone's end grows to the next multiple of its spacing unless
        /// that would reach the total. With three zones, the last zone's start moves back the same
        /// way. The spacing of the remaining zone then shrinks so that a whole number of gaps fits.
        /// </summary>
        private void CompactSpacings()
        {
            int iZoneCount = spacings.Length;
            double span, candidate, total;
            int count;
            switch (iZoneCount)
            {
                case 1:
                    span = SubtractRounded(coords[1], coords[0]);
                    count = (int)(span / spacings[0]);
                    if ((count * spacings[0]) < span)
                        spacings[0] = span / (count + 1);
                    return;
                case 2:
                    total = SubtractRounded(coords[2], coords[0]);
                    span = SubtractRounded(coords[1], coords[0]);
                    count = (int)(span / spacings[0]);
                    if ((count * spacings[0]) < span)
                    {
                        candidate = (count + 1) * spacings[0];
                        // For example, boundaries 0, 3.5 and 10 with a first spacing of 1 move the
                        // middle boundary to 4, since 4 is still below the total of 10.
                        coords[1] = AddRounded(coords[0], ((candidate < total) ? candidate : span));
                    }
                    span = SubtractRounded(coords[2], coords[1]);
                    count = (int)(span / spacings[1]);
                    if ((count * spacings[1]) < span)
                        spacings[1] = span / (count + 1);
                    return;
                case 3:
                    total=SubtractRounded(coords[3],coords[0]);
                    span=SubtractRounded(coords[1],coords[0]);
                    count=(int) (span/spacings[0]);
                    if ((count*spacings[0])<(span)) 
                    { 
                        candidate=(count+1)*spacings[0];
                        coords[1] = AddRounded(coords[0], ((candidate < total) ? candidate : span));
                    }
                    // The remaining total excludes the first zone, so the last zone's new start
                    // always stays after the first zone's end.
                    total = SubtractRounded(total, SubtractRounded(coords[1], coords[0]));
                    span=SubtractRounded(coords[3],coords[2]);
                    count=(int) (span/spacings[2]);
                    if ((count*spacings[2])<(span)) 
                    { 
                        candidate=(count+1)*spacings[2];
                        coords[2] = SubtractRounded(coords[3], ((candidate < total) ? candidate : span));
                    }
                    span=SubtractRounded(coords[2],coords[1]);
                    count=(int) (span/spacings[1]);
                    if ((count*spacings[1])<span) 
                        spacings[1]=span/(count+1);
                    break;
            }
        }

        /// <summary>
        /// The gap d runs from the end of zone 0's items to zone 1's start. If it is below the
        /// smaller spacing, one item is dropped from the zone with the smaller spacing, taken from
        /// the front when that zone is zone 1. If it is above the larger spacing, both zones move
        /// inward, splitting the excess by spacing, so the gap shrinks to the larger spacing. For
        /// example, spacings 1 and 2 with a gap of 5 move zone 0 forward by 1 and zone 1 back by 2.
        /// </summary>
        private void BalanceTwoZones(ref double[] lengths, ref int[] counts)
        {
            double c = 0;
            double d = coords[1] - coords[0] - lengths[0];
            if (d < Math.Min(spacings[0], spacings[1]))
            {
                if (spacings[0] < spacings[1])
                {
                    counts[0]--;
                    lengths[0] -= spacings[0];
                }
                else
                {
                    counts[1]--;
                    lengths[1] -= spacings[1];
                    coords[1] += spacings[1];
                }
                d = coords[1] - coords[0] - lengths[0];
            }
            if (d > Math.Max(spacings[0], spacings[1]))
            {
                c = d - Math.Max(spacings[0], spacings[1]);
                coords[0] += c * spacings[0] / (spacings[0] + spacings[1]);
                coords[1] -= c * spacings[1] / (spacings[0] + spacings[1]);
            }
        }

        /// <summary>
        /// Re-centres each inner zone that has items between its neighbours. The free space after
        /// zone i−1's items, minus zone i's length, is split in proportion to spacings i−1 and i+1,
        /// and zone i starts after the left share. While either share is below the smaller spacing
        /// on its side, one item is dropped from the zone with the smaller spacing there, with the
        /// left side checked first, and the split is redone.
        /// </summary>
        private void BalanceInnerZones(ref double[] lengths, ref int[] counts)
        {
            double leftGap = 0, rightGap = 0, gap;
            bool adjusted = false;

            for (int i = 1; i < zoneCount - 1; i++)
            {
                adjusted = false;
                if (counts[i] > 0)
                {
                    do
                    {
                        if (adjusted)
                        {
                            if (leftGap < Math.Min(spacings[i - 1], spacings[i]))
                            {
                                if (spacings[i - 1] < spacings[i])
                                {
                                    counts[i - 1]--;
                                    lengths[i - 1] -= spacings[i - 1];
                                }
                                else
                                {
                                    counts[i]--;
                                    lengths[i] -= spacings[i];
                                }
                            }
                            else
                            {
                                if (spacings[i] < spacings[i + 1])
                                {
                                    counts[i]--;
                                    lengths[i] -= spacings[i];
                                }
                                else
                                {
                                    counts[i + 1]--;
                                    lengths[i + 1] -= spacings[i + 1];
                                }
                            }
                        }
                        adjusted = true;
                        gap = coords[i + 1] - coords[i - 1] - lengths[i - 1] - lengths[i];
                        leftGap = spacings[i - 1] / (spacings[i - 1] + spacings[i + 1]) * gap;
                        rightGap = gap - leftGap;
                        coords[i] = coords[i - 1] + lengths[i - 1] + leftGap;
                    } while ((leftGap < Math.Min(spacings[i - 1], spacings[i])) || (rightGap < Math.Min(spacings[i], spacings[i + 1])));
                }
            }
        }

        private Primitives.ProfilePoint CreateZone(double position, double zoneLength, double zoneSpacing, int count)
        {
            Primitives.ProfilePoint e;
            e.X = position;
            e.Y = zoneLength;
            e.Z = zoneSpacing;
            e.Kind = count;

            return e;
        }
	
		/// <summary>
		/// The layout is: marker int, five parameter doubles, coords length and values, spacings
		/// length and values, zoneCount, then the zone count and Y, Z, X and Kind for each zone. A
		/// null array writes a length of 0. Load must read the same order.
		/// </summary>
		public bool Save(ref BinaryWriter sBWriter) 
		{
			sBWriter.Write(DefaultSpacingCount);
			sBWriter.Write(length); 
			sBWriter.Write(spacing); 
			sBWriter.Write(denseLength); 
			sBWriter.Write(denseSpacing); 
			sBWriter.Write(firstZonePosition); 
			if (coords != null) 
			{
				sBWriter.Write(coords.Length); 
				for (int i=0; i < coords.Length; i++ ) 
				{
					sBWriter.Write(coords[i]); 
				}
			}
			else
			{
				sBWriter.Write(0);
			}
			if (spacings != null) 
			{
				sBWriter.Write(spacings.Length); 
				for (int i=0; i < spacings.Length; i++ ) 
				{
					sBWriter.Write(spacings[i]); 
				}
			}
			else
			{
				sBWriter.Write(0);
			}
			sBWriter.Write(zoneCount); 
			if (zones != null) 
			{
				sBWriter.Write(zones.Length); 
				for (int i=0; i < zones.Length; i++ ) 
				{
					sBWriter.Write(zones[i].Y); 
					sBWriter.Write(zones[i].Z); 
					sBWriter.Write(zones[i].X); 
					sBWriter.Write(zones[i].Kind); 
				}
			}
			else
			{
				sBWriter.Write(0); 
			}
			return true; 
		}
	
		/// <summary>
		/// Returns false and reads nothing more when the marker is zero or less. An array whose
		/// stored length is 0 leaves the current array untouched rather than clearing it.
		/// </summary>
		public bool Load(ref BinaryReader sBReader) 
		{
			int count = sBReader.ReadInt32();
            if (count > 0)
            {
                length = sBReader.ReadDouble();
                spacing = sBReader.ReadDouble();
                denseLength = sBReader.ReadDouble();
                denseSpacing = sBReader.ReadDouble();
                firstZonePosition = sBReader.ReadDouble();
                count = sBReader.ReadInt32();
                if (count > 0)
                {
                    coords = new double[count];
                    for (int i = 0; i < count; i++)
                    {
                        coords[i] = sBReader.ReadDouble();
                    }
                }
                count = sBReader.ReadInt32();
                if (count > 0)
                {
                    spacings = new double[count];
                    for (int i = 0; i < count; i++)
                    {
                        spacings[i] = sBReader.ReadDouble();
                    }
                }
                zoneCount = sBReader.ReadInt32();
                count = sBReader.ReadInt32();
                if (count > 0)
                {
                    zones = new Primitives.ProfilePoint[count];
                    for (int i = 0; i < count; i++)
                    {
                        zones[i].Y = sBReader.ReadDouble();
                        zones[i].Z = sBReader.ReadDouble();
                        zones[i].X = sBReader.ReadDouble();
                        zones[i].Kind = sBReader.ReadInt32();
                    }
                }
                return true;
            }
            return false;
		}
        public enum ZoneMode
        {
            Raw = 0,
            Fixed,
            Adjusted,
            Smoothed,
            Compact
        }
    }
}
