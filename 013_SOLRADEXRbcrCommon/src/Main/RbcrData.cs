using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Reinforcement;

namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Misc static singleton.
    /// </summary>
    public static class RbcrData
    {
        /// <summary>
        /// Loads the bar and the wire-fabric norm tables; false when either cannot be loaded.
        /// </summary>
        internal static bool InitTables()
        {
            return Bars.Create() && WireFabrics.Create();
        }

        #region Public static
        /// <summary>
        /// Bars Labels.
        /// </summary>
        public static class Bars
        {
            /// <summary>
            /// Lazily created by Create and reused by every lookup; null means the tables have not
            /// been loaded yet.
            /// </summary>
            private static IRbcrDotBarNormDbCtrl _rbcrBarLabel;

            /// <summary>
            /// Create all singleton objects.
            /// </summary>
            /// <returns></returns>
            internal static bool Create()
            {
                // Without the host application no table controller can be obtained, so creation
                // reports failure and leaves the field null.
                if (null == RbcrSys.Solradex)
                    return false;
                _rbcrBarLabel = RbcrSys.RbcrService.CreateBarNormDbCtrl();
                if (null == _rbcrBarLabel)
                    return false;
                // The controller is loaded once here; later changes to the table files are seen
                // only after Reload.
                _rbcrBarLabel.Reload();
                return true;
            }
            #region DiamLabel
            #region Methods: Protected.
            /// <summary>
            /// Get labels of tables.
            /// </summary>
            /// <param name="name">Name of a table which we get labels.</param>
            /// <param name="isMainLabel"></param>
            /// <param name="sortLabel">The method will sort labels by.</param>
            /// <param name="col">Labels collection.</param>
            /// <returns>True if success.</returns>
            private static bool Labels(string name, bool isMainLabel, string sortLabel, out List<string> col)
            {
                // Labels, the shared worker behind DiameterLabels and SteelLabels.
                col = null;
                // A null name fails even when isMainLabel is false and the name is ignored; the
                // public "all" overloads pass "" for this reason.
                if(null == name || null == sortLabel)
                {
                    RbcrError.Code = ERbcrErrorCode.ParameterNull;
                    return false;
                }
                try
                {
                    // Creation runs inside the try, so an exception while loading the tables also
                    // ends up as CanNotReadBarsDatabase.
                    if (!createObjects())
                        return false;
                    col = new List<string>();
                    string lbl;
                    string steelName, diamName;
                    // An empty table gives an empty list and still returns true.
                    for (int i = 0; i < _rbcrBarLabel.Count; i++)
                    {
                        steelName = _rbcrBarLabel.Item(i).SteelName;
                        diamName = _rbcrBarLabel.Item(i).DiameterName;
                        if (isMainLabel)
                        {
                            // "byDIAM" filters rows by diameter name and collects steel names; any
                            // other value filters by steel name and collects diameter names. The
                            // match is exact and case-sensitive.
                            if (name != (sortLabel == "byDIAM" ? diamName : steelName))
                                continue;
                        }
                        
                        lbl = sortLabel == "byDIAM" ? steelName : diamName;
                        // Labels keep the order of their first row and appear once; for example
                        // rows (A,10),(B,10),(A,12) with "byDIAM" and name "10" give [A, B].
                        if (!col.Contains(lbl))
                            col.Add(lbl);
                    }
                    return true;
                }
                #region Catch
                catch
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotReadBarsDatabase;
                    return false;
                }
                #endregion
            }
            /// <summary>
            /// Get diam labels of specified table.
            /// </summary>
            /// <param name="name">Specified steel label.</param>
            /// <param name="isMainLabel">If true - get only labels by specifi table.</param>
            /// <param name="col">Collection to be filled with the labels.</param>
            /// <returns></returns>
            private static bool GetDiamLabels(string name, bool isMainLabel, out List<string> col)
            {
                // The out value is overwritten by Labels; it is set here only because the compiler
                // requires it.
                col = null; // Col.
                return Labels(name, isMainLabel, "bySTEEL", out col); // IsMainLabel, Column
            }
            #endregion

            #region Methods: Public.
            /// <summary>
            /// Get diam labels of specified table.
            /// </summary>
            /// <param name="steel">Specified steel label.</param>
            /// <param name="col">Collection to be filled with the labels.</param>
            /// <returns></returns>
            public static bool DiameterLabels(string steel, out List<string> col)
            {
                col = null; // The Collection.
                return GetDiamLabels(steel, true, out col); // Get diam labels by steel.
            }
            /// <summary>
            /// Get diam labels of all table.
            /// </summary>
            /// <param name="col">Collection to be filled with the labels.</param>
            /// <returns></returns>
            public static bool DiameterLabels(out List<string> col)
            {
                col = null; // The Collection.
                // Passing false makes Labels ignore the name, so every distinct diameter name in
                // the table is returned.
                return GetDiamLabels("", false, out col); // Get diam labels of all.
            }
            #endregion
            #endregion
            #region SteelLabels
            #region Methods: Protected.
            /// <summary>
            /// Get steel labels of specified table.
            /// </summary>
            /// <param name="diameter">Specified diam label.</param>
            /// <param name="isMainLabel">If true - get only labels by specifi table.</param>
            /// <param name="col">Collection to be filled with the labels.</param>
            /// <returns></returns>
            private static bool GetSteelLabels(string diameter, bool isMainLabel, out List<string> col)
            {
                col = null; // The Collection.
                // "byDIAM" means the filter key is the diameter, so the result is steel names.
                return Labels(diameter, isMainLabel, "byDIAM", out col); // Get steel labels by diameter.
            }
            #endregion
            #region Methods: Public.
            /// <summary>
            /// Get steel labels of specified table.
            /// </summary>
            /// <param name="diameter">Specified diam label.</param>
            /// <param name="col">Collection to be filled with the labels.</param>
            /// <returns></returns>
            public static bool SteelLabels(string diameter, out List<string> col)
            {
                col = null; // The Collection.
                return GetSteelLabels(diameter, true, out col); // Get steel labels by diam.
            }
            /// <summary>
            /// Get steel labels of all tables.
            /// </summary>
            /// <param name="col">Collection to be filled with the labels.</param>
            /// <returns></returns>
            public static bool SteelLabels(out List<string> col)
            {
                col = null; // The Collection.
                // Every distinct steel name in the table, in order of first appearance.
                return GetSteelLabels("", false, out col); // Get steel labels of all.
            }
            #endregion
            #endregion
            #region Record
            /// <summary>
            /// Get the record.
            /// Returns true if the record exist.
            /// </summary>
            /// <param name="steel"></param>
            /// <param name="diameter"></param>
            /// <param name="record"></param>
            /// <returns></returns>
            public static bool GetRecord(string steel, string diameter,
                out IRbcrDotBarNormRecordData record)
            {
                record = null;
                // Unlike Labels, creation here is outside the try, so an exception while loading
                // the tables reaches the caller.
                if (!createObjects())
                    return false;
                try
                {
                    // The diameter label is turned into the numeric diameter that keys the table;
                    // steel and diameter together identify a record.
                    record = _rbcrBarLabel.GetRecord(steel, _rbcrBarLabel.GetDiamFromDiamName(diameter));
                    // A missing record gives false with no error code set; only exceptions set
                    // CanNotReadBarsDatabase.
                    return null != record;
                }
                #region Catch
                catch
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotReadBarsDatabase;
                    return false;
                }
                #endregion
            }
            /// <summary>
            /// Creates a new record.
            /// The method do not insert it in the database.
            /// </summary>
            /// <param name="steel"></param>
            /// <param name="diameter"></param>
            /// <param name="record"></param>
            /// <returns></returns>
            public static bool NewRecord(string steel, double diameter, 
                out IRbcrDotBarNormRecordData record)
            {
                record = null;
                if (!createObjects())
                    return false;
                try
                {
                    // The record only exists in memory; InsertRecord is needed to store it.
                    record = _rbcrBarLabel.CreateRecordData(steel, diameter);
                    // DiameterReal keeps the diameter that was asked for before Diameter is
                    // snapped to the value behind its label.
                    record.DiameterReal = record.Diameter;
                    record.DiameterName = 
                        _rbcrBarLabel.GetDiamNameFromDiam(record.Diameter);
                    // When no label exists for this diameter, a new label is made from the number.
                    if ("" == record.DiameterName)
                        record.DiameterName = 
                            _rbcrBarLabel.CreateDiamNameFromDiam(record.Diameter);
                    // Diameter becomes the value the label stands for, so it matches what
                    // GetDiamFromDiamName returns for later lookups.
                    record.Diameter = 
                        _rbcrBarLabel.GetDiamFromDiamName(record.DiameterName);
                    
                    // Error.
                    if (record.Diameter < RbcrGeom.EpsylonPoint)
                        record.Diameter = record.DiameterReal;

                    return true;
                }
                #region Catch
                catch
                {
                    // No error code is set here, so RbcrError.Code may still hold an older value
                    // after this fails.
                    return false;
                }
                #endregion
            }
            /// <summary>
            /// Inserts a specified record in the database.
            /// If the record such as a specified one is already exist
            /// or if the steel is already exist the changed steel will be set.
            /// </summary>
            /// <param name="record"></param>
            /// <param name="changedSteel"></param>
            /// <returns></returns>
            public static bool InsertRecord(ref IRbcrDotBarNormRecordData record, out bool changedSteel)
            {
                // The record is taken by ref because its SteelName may be replaced; the caller
                // sees the new name through record.
                changedSteel = false;
                if (!createObjects())
                    return false;

                if (null == record)
                {
                    RbcrError.Code = ERbcrErrorCode.ParameterNull;
                    return false;
                }
                if (null == record.SteelName ||
                    "" == record.SteelName)
                {
                    RbcrError.Code = ERbcrErrorCode.ParameterNull;
                    return false;
                }

                // An identical record already stored counts as success and nothing is saved.
                if (equalRecords(record))
                    return true;

                string st = record.SteelName;
                bool success = false;
                // While the steel and diameter pair is taken by a record with different values,
                // the steel is renamed; the loop ends at the first free name.
                for (int ii = 0; _rbcrBarLabel.HaveRecord(record.SteelName, record.Diameter); )
                {
                    // Suffixes always build on the original name: "S" is tried as "S_1", "S_2",
                    // and so on, never "S_1_2".
                    record.SteelName = st + "_" + (++ii).ToString();
                    changedSteel = true;

                    // If an earlier rename already holds identical values, that record is reused
                    // instead of saving a duplicate.
                    if (equalRecords(record))
                    {
                        success = true;
                        break;
                    }
                }
                if(success)
                    return true;

                // Reached only when the current SteelName is free, or when the first check found
                // no record for the original name.
                return _rbcrBarLabel.SaveRecord(ref record, false);
            }
            #endregion
            #region Hook
            /// <summary>
            /// Get labels of hook angle.
            /// </summary>
            /// <param name="col">Labels.</param>
            /// <returns>True if success.</returns>
            public static bool HookLabels(out List<string> col)
            {
                col = null;
                try
                {
                    col = new List<string>();
                    // The list order is the order shown to users; GetHookLength reads only the
                    // trailing digits of each entry.
                    col.Add("0");
                    col.Add("90");
                    col.Add("-90");
                    col.Add("135");
                    col.Add("-135");
                    col.Add("180");
                    col.Add("-180");
                    return true;
                }
                #region Catch
                catch
                {
                    return false;
                }
                #endregion
            }
            /// <summary>
            /// Get hook length.
            /// </summary>
            /// <param name="steel">The steel.</param>
            /// <param name="diameter">The diam label.</param>
            /// <param name="hook">The hook.</param>
            /// <param name="isStirrup">Return hook length for stirrup or bar.</param>
            /// <param name="length">The length.</param>
            /// <returns>True if success.</returns>
            public static bool GetHookLength(string steel, string diameter, string hook, bool isStirrup, out double length)
            {
                length = 0;
                if (!createObjects())
                    return false;
                try
                {
                    // EndsWith makes "90" and "-90" give the same length; "0" or any other text
                    // gives length 0 and still returns true.
                    if (hook.EndsWith("90"))
                    {
                        // The diameter label is turned into a number first, as the table is keyed
                        // by the numeric diameter.
                        length = _rbcrBarLabel.GetHookLength90(steel, _rbcrBarLabel.GetDiamFromDiamName(diameter), isStirrup);
                    }
                    else if (hook.EndsWith("135"))
                    {
                        length = _rbcrBarLabel.GetHookLength135(steel, _rbcrBarLabel.GetDiamFromDiamName(diameter), isStirrup);
                    }
                    else if (hook.EndsWith("180"))
                    {
                        length = _rbcrBarLabel.GetHookLength180(steel, _rbcrBarLabel.GetDiamFromDiamName(diameter), isStirrup);
                    }
                    return true;
                }
                catch
                {
                    // A null hook throws here, so it ends as false with length 0.
                    length = 0;
                    return false;
                }
            }
            #endregion

            /// <summary>
            /// Cause the tables are reloaded from the file
            /// </summary>
            /// <returns></returns>
            public static bool Reload()
            {
                // Create the objects as needed.
                if (!createObjects())
                    return false;
                // Reload.
                try
                {
                    // Fresh data is read into the existing controller; the object is not replaced.
                    _rbcrBarLabel.Reload();
                    return true;
                }
                catch
                {
                    return false;
                }
            }
            #region Private (depended) methods.

            /// <summary>
            /// Creates all singleton's objects.
            /// </summary>
            /// <returns></returns>
            private static bool createObjects()
            {
                // If _rbcrBarLabel is not null it is ready, otherwise create it.
                return null != _rbcrBarLabel ||
                    Create();
            }
            /// <summary>
            /// Whether the database holds a record equal to the specified one.
            /// </summary>
            /// <param name="rec"></param>
            /// <returns></returns>
            private static bool equalRecords(IRbcrDotBarNormRecordData rec)
            {
                #region Catch
                try
                {
                    // A missing key means not equal, and InsertRecord treats that pair as free.
                    if (!_rbcrBarLabel.HaveRecord(rec.SteelName, rec.Diameter))
                        return false;
                    // Records are equal when every numeric field differs by no more than
                    // EpsylonPoint; the text fields are not compared.
                    IRbcrDotBarNormRecordData recBase =
                        _rbcrBarLabel.GetRecord(rec.SteelName, rec.Diameter);

                    if (System.Math.Abs(recBase.DiameterReal - rec.DiameterReal) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarBendDiam - rec.BarBendDiam) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookBendDiam - rec.BarHookBendDiam) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookLength135 - rec.BarHookLength135) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookLength135Seis - rec.BarHookLength135Seis) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookLength180 - rec.BarHookLength180) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookLength180Seis - rec.BarHookLength180Seis) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookLength90 - rec.BarHookLength90) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.BarHookLength90Seis - rec.BarHookLength90Seis) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.Mass - rec.Mass) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.MaxLength - rec.MaxLength) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupBendDiam - rec.StirrupBendDiam) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookBendDiam - rec.StirrupHookBendDiam) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookLength135 - rec.StirrupHookLength135) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookLength135Seis - rec.StirrupHookLength135Seis) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookLength180 - rec.StirrupHookLength180) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookLength180Seis - rec.StirrupHookLength180Seis) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookLength90 - rec.StirrupHookLength90) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.StirrupHookLength90Seis - rec.StirrupHookLength90Seis) > RbcrGeom.EpsylonPoint)
                        return false;
                    if (System.Math.Abs(recBase.Stress - rec.Stress) > RbcrGeom.EpsylonPoint)
                        return false;
                    return true;
                }
                catch
                {
                    // Any read error counts as "not equal", so InsertRecord goes on to rename or
                    // save.
                    return false;
                }
                #endregion
            }
            #endregion
        }
        /// <summary>
        /// Nets (Wire Fabrics).
        /// </summary>
        public static class WireFabrics
        {
            /// <summary>
            /// Lazily created by Create and reused by every lookup; null means the fabric tables
            /// have not been loaded yet.
            /// </summary>
            private static IRbcrDotNetNormDbCtrl _rbcrWireFabricLabel;

            #region Create
            /// <summary>
            /// Create all singleton objects.
            /// </summary>
            /// <returns></returns>
            internal static bool Create()
            {
                if (null == RbcrSys.Solradex)
                    return false;
                _rbcrWireFabricLabel = RbcrSys.RbcrService.CreateNetNormDbCtrl();
                if (null == _rbcrWireFabricLabel)
                    return false;
                _rbcrWireFabricLabel.Reload();
                return true;
            }
            #endregion
            #region Record
            /// <summary>
            /// Get wire fabric.
            /// </summary>
            /// <param name="name">Wire fabric name.</param>
            /// <param name="record">Wire fabric strict.</param>
            /// <returns>True if success.</returns>
            public static bool GetRecord(string name, 
                out SOLRADEX.RbcrCommon.Types.IRbcrDotFabricNormRecordData record)
            {
                record = null;
                if (!createObjects())
                    return false;
                // An unknown name returns false with no error code set; this check is outside the
                // try, so an exception while loading can reach the caller.
                if (!_rbcrWireFabricLabel.HaveNet(name))
                    return false;
                try
                {
                    record = new SOLRADEX.RbcrCommon.Types.IRbcrDotFabricNormRecordData
                    {
                        Name = name,
                        Adets = _rbcrWireFabricLabel.GetNet_Adets(name),
                        IsChecked = _rbcrWireFabricLabel.GetNet_IsChecked(name),
                        IsPanel = _rbcrWireFabricLabel.GetNet_IsPanel(name),
                        Weight = _rbcrWireFabricLabel.GetNet_Weight(name),
                        WeightPerArea = _rbcrWireFabricLabel.GetNet_WeightTotal(name)
                    };
                    // Hook angle.
                    record.HookAngle = new double[_rbcrWireFabricLabel.GetHookAngleSize()];
                    // The hook angle list is shared by all fabrics; it is not per fabric.
                    for (int i = 0; i < record.HookAngle.Length; i++)
                        record.HookAngle[i] = _rbcrWireFabricLabel.GetHookAngle(i);

                    // The loop runs once for each side of the fabric, up to SideNum.
                    for (int i = 0; i < record.SideNum; i++)
                    {
                        record.BendingDiameter[i] = _rbcrWireFabricLabel.GetNet_BendDiam(name, i);
                        record.Diameter[i] = _rbcrWireFabricLabel.GetNet_Diameter(name, i);
                        // Two end lengths are read for each side.
                        record.EndLength[i] = new double[2];
                        for (int j = 0; j < 2; j++)
                            record.EndLength[i][j] = _rbcrWireFabricLabel.GetNet_EndLength(name, i, j);
                        record.HookBendingDiameter[i] = _rbcrWireFabricLabel.GetNet_HookBendDiam(name, i);
                        // Hook angle.
                        record.HookLength[i] = new double[record.HookAngle.Length];
                        for (int j = 0; j < record.HookLength[i].Length; j++)
                            record.HookLength[i][j] = _rbcrWireFabricLabel.GetNet_HookLength(name, i, record.HookAngle[j]);

                        record.HookLength135[i] = _rbcrWireFabricLabel.GetNet_HookLength135(name, i);
                        record.HookLength180[i] = _rbcrWireFabricLabel.GetNet_HookLength180(name, i);
                        record.HookLength90[i] = _rbcrWireFabricLabel.GetNet_HookLength90(name, i);
                        record.Lap[i] = _rbcrWireFabricLabel.GetNet_Lap(name, i);
                        record.Length[i] = _rbcrWireFabricLabel.GetNet_Length(name, i);
                        record.Section[i] = _rbcrWireFabricLabel.GetNet_Section(name, i);
                        record.Spacing[i] = _rbcrWireFabricLabel.GetNet_Spacing(name, i);
                        // LapBarsNum is the lap divided by the spacing, rounded down: lap 500 with
                        // spacing 150 gives 3. A spacing near zero gives 0 rather than a division
                        // by zero.
                        record.LapBarsNum[i] = (System.Math.Abs(record.Spacing[i]) > RbcrGeom.EpsylonPoint) ?
                            (int)(record.Lap[i] / record.Spacing[i]) : 0;
                    }
                    return true;
                }
                #region Catch
                catch
                {
                    return false;
                }
                #endregion
            }
            #endregion
            #region Label methods.
            /// <summary>
            /// Get all tables labels.
            /// </summary>
            /// <param name="col">Labels collection if success.</param>
            /// <returns>True if success.</returns>
            public static bool SteelLabels(out List<string> col)
            {
                col = null;
                try
                {
                    if (!createObjects())
                        return false;
                    col = new List<string>();
                    // The size is read once before the loop, so the count is fixed for the whole
                    // pass.
                    for (int sz1 = _rbcrWireFabricLabel.GetSteelSize(), i = 0; i < sz1; i++)
                        col.Add(_rbcrWireFabricLabel.GetSteelName(i));
                    return true;
                }
                #region Catch
                catch
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotReadWireFabricsDatabase;
                    return false;
                }
                #endregion
            }
            /// <summary>
            /// Get wire fabrics names labels of all tables.
            /// </summary>
            /// <param name="col">Labels collection if success.</param>
            /// <returns>True if success.</returns>
            public static bool Names(out List<string> col)
            {
                col = null;
                try
                {
                    if (!createObjects())
                        return false;
                    col = new List<string>();
                    // Names follow the table order; an empty table gives an empty list and true.
                    for (int sz1 = _rbcrWireFabricLabel.GetNetSize(), i = 0; i < sz1; i++)
                        col.Add(_rbcrWireFabricLabel.GetNetName(i));
                    return true;
                }
                #region Catch
                catch
                {
                    RbcrError.Code = ERbcrErrorCode.CanNotReadWireFabricsDatabase;
                    return false;
                }
                #endregion
            }
            #endregion
            #region Private (depended) methods.
            /// <summary>
            /// Creates all singleton's objects.
            /// </summary>
            /// <returns></returns>
            private static bool createObjects()
            {
                // If _rbcrWireFabricLabel is not null it is ready, otherwise create it.
                return null != _rbcrWireFabricLabel ||
                    Create();
            }
            #endregion
        }

        #endregion
        #region Internal- global and access
        /// <summary>
        /// Create all singleton objects.
        /// </summary>
        /// <returns></returns>
        internal static bool Create()
        {
            // Bars
            if (!Bars.Create())
                return false;
            // Nets
            if (!WireFabrics.Create())
                return false;
            // Bars are created before wire fabrics; if bars fail, wire fabrics are skipped here,
            // but each class still creates itself on first use.
            return true;
        }
        #endregion
    }
}
