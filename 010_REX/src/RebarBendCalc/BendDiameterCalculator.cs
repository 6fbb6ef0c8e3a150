/*
 * Looks up bend diameters and hook lengths for reinforcing bars in a bar-norm database and caches
 * the results. LoadSteel must succeed before any lookup. Until then, or after Reset, every lookup
 * returns false or zero. The public length getters all go through CalculateBend. It finds the
 * steel, the nearest table diameter and the hook angle, scales the table values to the caller's
 * unit, and stores them per input combination. CalculateBend sets the stirrup and seismic flags on
 * the shared database object before each uncached query.
 */
using ROBarNormDbLib;
using System;
using System.Collections.Generic;

namespace RebarBendCalc
{
    internal class BendDiameterCalculator
    {
        public const double DistanceTolerance = 0.0001;
        /// <summary>
        /// Scales inch table values: a table diameter of 0.5 becomes 0.5 * 0.0254 = 0.0127.
        /// </summary>
        public const double InchFactor = 0.0254;
        /// <summary>
        /// Scales millimetre table values when the database reports metric: 12 becomes 0.012.
        /// </summary>
        public const double MillimeterFactor = 0.001;
        private bool isLoaded;
        /// <summary>
        /// Holds one BendValues per distinct combination of CalculateBend inputs. Only Reset
        /// empties it, so entries survive a later LoadSteel.
        /// </summary>
        private Dictionary<string, BendValues> cache;
        public BarNormDbAccess SteelDb;

        public BendDiameterCalculator()
        {
            this.cache = new Dictionary<string, BendValues>();
            // Cast with as, so SteelDb is null if the created object does not implement
            // BarNormDbAccess.
            this.SteelDb = new BarNormDbAccessClass() as BarNormDbAccess;
        }

        public bool IsLoaded
        {
            get
            {
                return this.isLoaded;
            }
            set
            {
                this.isLoaded = value;
            }
        }

        /// <summary>
        /// Returns the plain flag of the first steel whose name matches, read from its first
        /// diameter entry. It returns false when nothing is loaded or no name matches.
        /// </summary>
        public bool IsPlainSteel(string steel)
        {
            if (this.IsLoaded)
            {
                int steelCount = this.SteelDb.SteelSize();
                for (int index = 0; index < steelCount; ++index)
                {
                    string steelName = this.SteelDb.GetSteel(index);
                    if (steelName == steel)
                    {
                        bool flag = !(this.SteelDb.GetSteelDiam_IsPlain(index, 0) == 0);
                        return flag;
                    }
                }
            }
            return false;
        }

        public bool LoadSteel(string fileName)
        {
            // A negative result from Load means failure; zero or more counts as loaded.
            this.isLoaded = this.SteelDb.Load(fileName) >= 0;
            return this.isLoaded;
        }

        public void Reset()
        {
            this.isLoaded = false;
            this.cache.Clear();
        }

        /// <summary>
        /// Inverts isDeformed because the database flags plain steel. The success flag of
        /// CalculateBend is dropped, so a failed lookup also yields 0.
        /// </summary>
        public double GetBendLength(string steel, bool isDeformed, double diameter, double hookAngle)
        {
            double num = 0.0;
            double l;
            this.CalculateBend(steel, !isDeformed, false, diameter, hookAngle, out num, out l, false, true);
            return num;
        }

        public double GetHookLength(string steel, bool isDeformed, double diameter, double hookAngle)
        {
            double num = 0.0;
            double l;
            this.CalculateBend(steel, !isDeformed, false, diameter, hookAngle, out l, out num, false, true);
            return num;
        }

        public double GetStirrupHookLength(string steel, bool isDeformed, double diameter, double hookAngle)
        {
            double num = 0.0;
            double l;
            this.CalculateBend(steel, !isDeformed, true, diameter, hookAngle, out l, out num, false, true);
            return num;
        }

        public double GetStirrupBendLength(string steel, bool isDeformed, double diameter, double hookAngle)
        {
            double num = 0.0;
            double l;
            this.CalculateBend(steel, !isDeformed, true, diameter, hookAngle, out num, out l, false, true);
            return num;
        }

        /// <summary>
        /// Passes isHook as false, so the plain bend-diameter column is read instead of the hook
        /// bend diameter.
        /// </summary>
        public double GetSimpleBendLength(string steel, bool isDeformed, double diameter, double hookAngle)
        {
            double num = 0.0;
            double l;
            this.CalculateBend(steel, !isDeformed, false, diameter, hookAngle, out num, out l, false, false);
            return num;
        }

        /// <summary>
        /// Returns true only when a cached entry exists and has a non-zero bend diameter or hook
        /// length.
        /// </summary>
        private bool CalculateBend(string steel, bool isPlain, bool isStirrup, double diameter, double hookAngle, out double bendLength, out double hookLength, bool isSeismic, bool isHook)
        {
            hookLength = 0.0;
            bendLength = 0.0;
            if (this.IsLoaded)
            {
                bool isMetric = !(this.SteelDb.IsMetric() == 0);
                // Joins the inputs' string forms: B500, True, 0.012, 90, False, False, True give
                // B500True0.01290FalseFalseTrue. The doubles are formatted in the current culture.
                string key = steel.ToString() + isPlain + diameter + hookAngle + isSeismic + isStirrup + isHook;
                if (!this.cache.ContainsKey(key))
                {
                    int steelCount = this.SteelDb.SteelSize();
                    if (steelCount > 0)
                    {
                        int steelIndex;
                        // Both the name and the plain flag must match, since one steel name may be
                        // listed as plain and as deformed.
                        for (steelIndex = 0; steelIndex < steelCount; ++steelIndex)
                        {
                            string steelName = this.SteelDb.GetSteel(steelIndex);
                            bool steelIsPlain = !(this.SteelDb.GetSteelDiam_IsPlain(steelIndex, 0) == 0);
                            if (steelIsPlain == isPlain && steelName == steel)
                                break;
                        }
                        // An unknown steel falls back to the first steel in the table.
                        if (steelIndex == steelCount)
                            steelIndex = 0;
                        // The database takes -1 for true and 0 for false. These flags stay set on
                        // SteelDb after the call.
                        this.SteelDb.SetIsStirrup(isStirrup ? -1 : 0);
                        this.SteelDb.SetIsSeismic(isSeismic ? -1 : 0);
                        int diameterCount = this.SteelDb.Steel_DiamSize(steelIndex);
                        if (diameterCount > 0)
                        {
                            int closestIndex = -1;
                            double closestDiameter = 0.0;
                            int diameterIndex;
                            for (diameterIndex = 0; diameterIndex < diameterCount; ++diameterIndex)
                            {
                                // Scales each table diameter before comparing: a metric 12 becomes
                                // 0.012 and matches if within 0.0001 of the request.
                                double tableDiameter = this.SteelDb.GetSteelDiam(steelIndex, diameterIndex) * (isMetric ? MillimeterFactor : InchFactor);
                                if (Math.Abs(tableDiameter - diameter) < 0.0001)
                                    break;
                                // Tracks the nearest entry: a request of 0.013 against 0.012 and
                                // 0.016 keeps 0.012 when nothing matches exactly.
                                if (closestIndex == -1 || Math.Abs(tableDiameter - diameter) < Math.Abs(closestDiameter - diameter))
                                {
                                    closestDiameter = tableDiameter;
                                    closestIndex = diameterIndex;
                                }
                            }
                            if (diameterIndex == diameterCount)
                                diameterIndex = closestIndex;
                            double factor = isMetric ? MillimeterFactor : InchFactor;
                            if (!isHook)
                            {
                                BendValues values = new BendValues(this.SteelDb.GetSteelDiam_BendDiam(steelIndex, diameterIndex) * factor);
                                this.cache[key] = values;
                            }
                            else
                            {
                                int hookAngleCount = this.SteelDb.HookAngleSize();
                                if (hookAngleCount > 0)
                                {
                                    int hookAngleIndex;
                                    for (hookAngleIndex = 0; hookAngleIndex < hookAngleCount; ++hookAngleIndex)
                                    {
                                        double tableAngle = this.SteelDb.GetHookAngle(hookAngleIndex);
                                        // Compares angles after rounding, so 89.6 matches a table
                                        // angle of 90. An unmatched angle falls back to the first
                                        // table angle.
                                        if (Math.Round(tableAngle) == Math.Round(hookAngle))
                                            break;
                                    }
                                    if (hookAngleIndex == hookAngleCount)
                                        hookAngleIndex = 0;
                                    BendValues values = new BendValues(this.SteelDb.GetSteelDiam_HookBendDiam(steelIndex, diameterIndex) * factor,
                                        this.SteelDb.GetSteelDiam_HookLength(steelIndex, diameterIndex, hookAngleIndex) * factor);
                                    if (this.SteelDb.GetHookLenMode() == 1)
                                        values.HookLength = values.HookLength - (values.BendDiameter * 0.5 + diameter);
                                    this.cache[key] = values;
                                }
                            }
                        }
                    }
                }
                // If the database has no steels, diameters or hook angles, nothing is stored under
                // this key and false is returned with zero lengths.
                BendValues cached;
                if (!this.cache.TryGetValue(key, out cached))
                    return false;
                double bendDiameter = cached.BendDiameter;
                // Bend length is the bend diameter plus one bar diameter, e.g. 0.048 + 0.012 =
                // 0.06.
                double total = bendDiameter + diameter;
                bendLength = total;
                hookLength = cached.HookLength;
                return cached.BendDiameter != 0.0 || cached.HookLength != 0.0;
            }
            else
                return false;
        }

        /// <summary>
        /// Cached result for one input combination, already in the caller's unit. HookLength stays
        /// 0 for non-hook lookups.
        /// </summary>
        private struct BendValues
        {
            public double BendDiameter;
            public double HookLength;

            public BendValues(double bendDiameter)
            {
                this.BendDiameter = bendDiameter;
                this.HookLength = 0.0;
            }

            public BendValues(double bendDiameter, double hookLength)
            {
                this.BendDiameter = bendDiameter;
                this.HookLength = hookLength;
            }
        }
    }
}
