/*
 * Converts beam reinforcement data held as bar groups and bar items into RCAD structures.
 * BuildDistrZones converts each group's begin offset, end offset and spacing between units and
 * chains the groups into consecutive distribution zones. BuildDistrZonesFromGroups first flattens
 * a jagged array of groups and then hands it to BuildDistrZones. BuildBarNorm looks up the
 * bar-norm record for a steel grade and bar length, then fills in hook angles, corrected hook
 * lengths and bend diameters; CreateBarNorm is the same call with the seismic flag off. ToRcadBars
 * copies the resulting lengths, scaled to millimetres, and steel names into RCAD bar records.
 */
using System;
using System.Text;
using Rcad.Common.Reinforcement;
using Rcad.Common;
using BarGroups;
using BarItems;
using BarNorms;
using RebarHooks;

namespace RcadConversion
{
    internal static class REXAbsBeamReinforcement
    {
        /// <summary>
        /// Zoniranje za konstrukciju - RCADDistrZone[]
        /// </summary>
        /// <param name="AbsZones"></param>
        /// <param name="rcadSystem"></param>
        /// <param name="rebarLength"></param>
        /// <param name="inputUnit"></param>
        /// <param name="outputUnit"></param>
        /// <returns></returns>
        internal static RCADDistrZone[] BuildDistrZones(object AbsZones, Rcad.Common.RCADSystem rcadSystem, double rebarLength, Rcad.Common.EUnit inputUnit, Rcad.Common.EUnit outputUnit)
        {
            // The untyped argument must actually be a BarGroup array, otherwise the cast throws
            // InvalidCastException.
            BarGroup[] BeamZones = (BarGroup[])AbsZones;
            RCADDistrZone[] Result = new RCADDistrZone[BeamZones.Length];
            // Holds the end position of the previous zone, so each zone's begin offset is measured
            // from where the last zone ended.
            double d_bez_off = 0;
            for (int i = 0; i < Result.Length; i++)
            {
                double d_start = rcadSystem.Pref.Convert(BeamZones[i].dOffsetBeg , inputUnit,outputUnit);
                double d_end = rcadSystem.Pref.Convert(BeamZones[i].dOffsetEnd , inputUnit,outputUnit) ;
                // Trace: group A begins at 0.1 with end offset 0.5 gives offset 0.1 and end 0.6;
                // group B begins at 0.8 with end offset 0.4 gives offset 0.8-0.6=0.2 and end 1.2.
                Result[i].dOffsetBeg = d_start - d_bez_off;
                Result[i].dEnd = d_start + d_end;
                Result[i].dOffsetEnd = 0;
                Result[i].dSpace = rcadSystem.Pref.Convert(BeamZones[i].dSpace, inputUnit,outputUnit);
                // The bar count is copied as is, since a count has no unit.
                Result[i].nBar = BeamZones[i].nBar;
                d_bez_off = Result[i].dEnd;


            }
            return Result;
        }
        /// <summary>
        /// Zonirnaje za prikaz u zoni - RCADDistrZone[]
        /// </summary>
        /// <param name="AbsZones2"></param>
        /// <param name="rcadSystem"></param>
        /// <param name="rebarLength"></param>
        /// <param name="inputUnit"></param>
        /// <param name="outputUnit"></param>
        /// <returns></returns>
        internal static RCADDistrZone[] BuildDistrZonesFromGroups(object AbsZones2, Rcad.Common.RCADSystem rcadSystem, double rebarLength, Rcad.Common.EUnit inputUnit, Rcad.Common.EUnit outputUnit)
        {
            BarGroup[][] Stirrups = (BarGroup[][])AbsZones2;

            // The first pass counts the groups in all non-null inner arrays so the flat array can
            // be sized exactly.
            int nr = 0;
            for (int k = 0; k < Stirrups.Length; k++)
            {
                if (Stirrups[k] != null)
                {
                    nr = nr + Stirrups[k].Length;
                }

            }
            BarGroup[] BeamZones = new BarGroup[nr];
            int nrr = 0;
            int br = 0;
            for (; nrr < Stirrups.Length; nrr++)
            {
                if (Stirrups[nrr] != null)
                {
                    for (int kkl =0; kkl< Stirrups[nrr].Length;kkl++)
                    {
                        // Inner arrays are copied in order and null ones are skipped, so the zones
                        // of every group are chained one after another in a single sequence.
                        BeamZones[br++] = Stirrups[nrr][kkl];
                    }
                }

            }

            return BuildDistrZones(BeamZones, rcadSystem, rebarLength, inputUnit, outputUnit);
        }

        internal static BarNormResult CreateBarNorm(RCADSystem rcadSystem, string steel, BarItem zoneDiam, HookItem keyBeg, HookItem keyEnd, bool IsStirrup )
        {
            return BuildBarNorm(rcadSystem, steel, zoneDiam, keyBeg, keyEnd, IsStirrup, false);
        }

        internal static BarNormResult BuildBarNorm(RCADSystem rcadSystem, string steel, BarItem zoneDiam, HookItem keyBeg, HookItem keyEnd, bool IsStirrup, bool IsSeis)
        {
            BarNormResult zone;


            zone = new BarNormResult();

            // A null bar item or a missing norm record both return a default result with no
            // length, steel or hook data set.
            if (null == zoneDiam)
            {
                return zone;
            }
            // The bar length is taken in metres and converted to the work unit, because the bar
            // database is queried in that unit.
            double workLength =   rcadSystem.Pref.Convert( zoneDiam.Length() , Rcad.Common.EUnit.M, rcadSystem.Pref.Unit.Work); 
            RBCTCOMSERVERLib.IRbcrBarNormRecordData data = rcadSystem.Database.GetBarDatabase().GetBarRecord(steel, workLength);
            if (null == data) return zone;

            zone.dLength = zoneDiam.Length();
            zone.steel = steel;
            if (null != keyBeg)
            {
                // The hook angle is converted from radians to whole degrees, e.g. π/2 gives 90,
                // because GetBarHook matches exact degree values.
                zone.nAngleBeg = (int)System.Math.Round((180 * keyBeg.GetAngle() / System.Math.PI));
            }
            if (null != keyEnd)
            {
                zone.nAngleEnd = (int)System.Math.Round((180 * keyEnd.GetAngle() / System.Math.PI));
            }

            // The hook length for the angle is corrected by the database for steel, length and
            // angle in work units, then converted back to metres.
            zone.dHookLenBeg = rcadSystem.Pref.Convert(rcadSystem.Database.GetBarDatabase().ApplyHookGabaritCorrection(GetBarHook(data, zone.nAngleBeg, IsStirrup, IsSeis), steel, workLength, IsStirrup, zone.nAngleBeg), rcadSystem.Pref.Unit.Work, EUnit.M);
            zone.dHookLenEnd = rcadSystem.Pref.Convert(rcadSystem.Database.GetBarDatabase().ApplyHookGabaritCorrection(GetBarHook(data, zone.nAngleEnd, IsStirrup, IsSeis), steel, workLength, IsStirrup, zone.nAngleEnd), rcadSystem.Pref.Unit.Work, EUnit.M);

            // Stirrups and ordinary bars use separate bend and hook-bend diameters from the same
            // record, both converted to metres.
            if (IsStirrup)
            {
                zone.bendDiam = rcadSystem.Pref.Convert(data.StirrupBendDiam, rcadSystem.Pref.Unit.Work, EUnit.M);
                zone.hookBendDiam = rcadSystem.Pref.Convert(data.StirrupHookBendDiam, rcadSystem.Pref.Unit.Work, EUnit.M);
            }
            else
            {
                zone.bendDiam = rcadSystem.Pref.Convert(data.BarBendDiam, rcadSystem.Pref.Unit.Work, EUnit.M);
                zone.hookBendDiam = rcadSystem.Pref.Convert(data.BarHookBendDiam, rcadSystem.Pref.Unit.Work, EUnit.M);
            }

            zone.keyStart = keyBeg;
            zone.keyEnd = keyEnd;
            zone.zoneDiam = zoneDiam;



            return zone;
        }

        /// <summary>
        /// Odabir kuke ovisno o kutu 
        /// </summary>
        /// <param name="data"></param>
        /// <param name="angle"></param>
        /// <returns></returns>
        private static double GetBarHook(RBCTCOMSERVERLib.IRbcrBarNormRecordData data, int angle, bool IsStirrup, bool IsSeis)
        {
            // Only 90, 135 and 180 degrees have table values; each picks the stirrup or bar
            // column, and within that the seismic or normal one.
            switch (angle)
            {
                case 90:
                    if (IsStirrup)
                    {
                        if (!IsSeis)
                        {
                            return data.StirrupHookLength90;
                        }
                        else
                        {
                            return data.StirrupHookLength90Seis;
                        }

                    }
                    else
                    {
                        if (!IsSeis)
                        {
                            return data.BarHookLength90;
                        }
                        else
                        {
                            return data.BarHookLength90Seis;
                        }
                    }
                case 180:
                    if (IsStirrup)
                    {
                        if (!IsSeis)
                        {
                            return data.StirrupHookLength180;
                        }
                        else
                        {
                            return data.StirrupHookLength180Seis;
                        }

                    }
                    else
                    {
                        if (!IsSeis)
                        {
                            return data.BarHookLength180;
                        }
                        else
                        {
                            return data.BarHookLength180Seis;
                        }
                    }
                case 135:
                    if (IsStirrup)
                    {
                        if (!IsSeis)
                        {
                            return data.StirrupHookLength135;
                        }
                        else
                        {
                            return data.StirrupHookLength135Seis;
                        }

                    }
                    else
                    {
                        if (!IsSeis)
                        {
                            return data.BarHookLength135;
                        }
                        else
                        {
                            return data.BarHookLength135Seis;
                        }
                    }
            }
            // Any other angle, for example an end without a hook, gives a hook length of 0.
            return 0;
        }
        internal static Rcad.Common.RCAD_DB_Bar[] ToRcadBars(BarNormResult[] zones)
        {
            // A null input gives null rather than an empty array.
            if (null == zones) return null;

            Rcad.Common.RCAD_DB_Bar[] barsDetailsTbl = new RCAD_DB_Bar[zones.Length];
            for (int i = 0; i < barsDetailsTbl.Length; i++)
            {
                // The stored length in metres is multiplied by 1000, e.g. 0.012 becomes 12
                // millimetres.
                barsDetailsTbl[i].Diameter = zones[i].dLength * 1000;//1.Prevodi u mm
                barsDetailsTbl[i].Steel = zones[i].steel;
            }
            return barsDetailsTbl;
        }



    }

}
