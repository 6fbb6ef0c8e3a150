// Stand-in for the bar and wire-fabric norm tables of the detailing host's reinforcement module
// (Autodesk.SOLRADEX.Reinforcement IRbcrDotBarNormDbCtrl/IRbcrDotBarNormRecordData/IRbcrDotNetNormDbCtrl and the
// COM RBCTCOMSERVERLib IRbcrBarNormDbCtrl/IRbcrBarNormRecordData): in-memory tables kept with the drawing
// database (DrawingDatabase.BarNorm, .NetNorm), filled by the model reader.
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.SOLRADEX.StandIn;

namespace Autodesk.SOLRADEX.StandIn
{
    /// <summary>One row of the bar norm table: a steel grade and diameter with its bending and hook data.</summary>
    public class BarNormRecord
    {
        public string SteelName { get; set; }
        public double Diameter { get; set; }
        public string DiameterName { get; set; }
        public double DiameterReal { get; set; }
        public double Mass { get; set; }
        public double MaxLength { get; set; }
        public double Stress { get; set; }
        public double BarBendDiam { get; set; }
        public double BarHookBendDiam { get; set; }
        public double BarHookLength90 { get; set; }
        public double BarHookLength135 { get; set; }
        public double BarHookLength180 { get; set; }
        public double BarHookLength90Seis { get; set; }
        public double BarHookLength135Seis { get; set; }
        public double BarHookLength180Seis { get; set; }
        public double StirrupBendDiam { get; set; }
        public double StirrupHookBendDiam { get; set; }
        public double StirrupHookLength90 { get; set; }
        public double StirrupHookLength135 { get; set; }
        public double StirrupHookLength180 { get; set; }
        public double StirrupHookLength90Seis { get; set; }
        public double StirrupHookLength135Seis { get; set; }
        public double StirrupHookLength180Seis { get; set; }

        internal void CopyFrom(BarNormRecord r)
        {
            foreach (var p in typeof(BarNormRecord).GetProperties()) p.SetValue(this, p.GetValue(r, null), null);
        }
    }

    public class BarNormTable
    {
        public BarNormTable()
        {
            Records = new List<BarNormRecord>();
            MassUnit = "KG";
            // stresses are kept as force per the database's area unit: the force unit names them
            StressUnit = "N";
            HookLenMode = 1;
        }

        public List<BarNormRecord> Records { get; private set; }
        public string MassUnit { get; set; }
        public string StressUnit { get; set; }
        /// <summary>1: hook lengths are taken from the table; otherwise they are computed from the bend diameter.</summary>
        public int HookLenMode { get; set; }

        internal BarNormRecord Find(string steel, double diameter)
        {
            return Records.Find(r => r.SteelName == steel && Math.Abs(r.Diameter - diameter) < 1e-9);
        }

        internal string DiamName(double diameter)
        {
            BarNormRecord r = Records.Find(x => Math.Abs(x.Diameter - diameter) < 1e-9);
            return r != null && !string.IsNullOrEmpty(r.DiameterName) ? r.DiameterName : CreateDiamName(diameter);
        }

        internal static string CreateDiamName(double diameter)
        {
            return diameter.ToString("0.##", CultureInfo.InvariantCulture);
        }

        internal double Diam(string name)
        {
            BarNormRecord r = Records.Find(x => x.DiameterName == name);
            if (r != null) return r.Diameter;
            double d;
            return double.TryParse(name, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0.0;
        }

        internal void Save(BarNormRecord record)
        {
            BarNormRecord r = Find(record.SteelName, record.Diameter);
            if (r == null) Records.Add(r = new BarNormRecord());
            r.CopyFrom(record);
        }

        internal double Hook(string steel, double diameter, bool stirrup, int angle)
        {
            BarNormRecord r = Find(steel, diameter);
            if (r == null) return 0.0;
            switch (angle)
            {
                case 90: return stirrup ? r.StirrupHookLength90 : r.BarHookLength90;
                case 135: return stirrup ? r.StirrupHookLength135 : r.BarHookLength135;
                default: return stirrup ? r.StirrupHookLength180 : r.BarHookLength180;
            }
        }
    }

    /// <summary>One wire fabric of the fabric norm table; per-side arrays hold two entries.</summary>
    public class NetNormRecord
    {
        public NetNormRecord()
        {
            Diameter = new double[2]; BendDiam = new double[2]; HookBendDiam = new double[2]; Spacing = new double[2];
            Lap = new double[2]; Length = new double[2]; Section = new double[2];
            HookLength90 = new double[2]; HookLength135 = new double[2]; HookLength180 = new double[2];
            EndLength = new double[2, 2];
        }

        public string Name { get; set; }
        public int Adets { get; set; }
        public bool IsChecked { get; set; }
        public bool IsPanel { get; set; }
        public double Weight { get; set; }
        public double WeightTotal { get; set; }
        public double[] Diameter { get; private set; }
        public double[] BendDiam { get; private set; }
        public double[] HookBendDiam { get; private set; }
        public double[] Spacing { get; private set; }
        public double[] Lap { get; private set; }
        public double[] Length { get; private set; }
        public double[] Section { get; private set; }
        public double[] HookLength90 { get; private set; }
        public double[] HookLength135 { get; private set; }
        public double[] HookLength180 { get; private set; }
        public double[,] EndLength { get; private set; }
    }

    public class NetNormTable
    {
        public NetNormTable()
        {
            Nets = new List<NetNormRecord>();
            Steels = new List<string>();
            HookAngles = new List<double> { 90.0, 135.0, 180.0 };
            StressUnit = "N";
        }

        public List<NetNormRecord> Nets { get; private set; }
        public List<string> Steels { get; private set; }
        public List<double> HookAngles { get; private set; }
        public string StressUnit { get; set; }

        internal NetNormRecord Net(string name)
        {
            NetNormRecord n = Nets.Find(x => x.Name == name);
            if (n == null) throw new ArgumentException("No wire fabric " + name);
            return n;
        }
    }
}

namespace Autodesk.SOLRADEX.Reinforcement
{
    public class IRbcrDotBarNormRecordData : BarNormRecord
    {
    }

    public class IRbcrDotBarNormDbCtrl
    {
        private readonly BarNormTable table;
        internal IRbcrDotBarNormDbCtrl(BarNormTable table) { this.table = table; }

        private static IRbcrDotBarNormRecordData Copy(BarNormRecord r)
        {
            if (r == null) return null;
            IRbcrDotBarNormRecordData d = new IRbcrDotBarNormRecordData();
            d.CopyFrom(r);
            return d;
        }

        public int Count { get { return table.Records.Count; } }
        public IRbcrDotBarNormRecordData Item(int index) { return Copy(table.Records[index]); }
        public bool HaveRecord(string steel, double diameter) { return table.Find(steel, diameter) != null; }
        public IRbcrDotBarNormRecordData GetRecord(string steel, double diameter) { return Copy(table.Find(steel, diameter)); }

        public IRbcrDotBarNormRecordData CreateRecordData(string steel, double diameter)
        {
            IRbcrDotBarNormRecordData d = new IRbcrDotBarNormRecordData();
            d.SteelName = steel; d.Diameter = diameter; d.DiameterReal = diameter;
            d.DiameterName = table.DiamName(diameter);
            return d;
        }

        public bool SaveRecord(ref IRbcrDotBarNormRecordData record, bool overwrite)
        {
            if (!overwrite && HaveRecord(record.SteelName, record.Diameter)) return false;
            table.Save(record);
            return true;
        }

        public void Reload() { }
        public string CreateDiamNameFromDiam(double diameter) { return BarNormTable.CreateDiamName(diameter); }
        public string GetDiamNameFromDiam(double diameter) { return table.DiamName(diameter); }
        public double GetDiamFromDiamName(string name) { return table.Diam(name); }
        public double GetHookLength90(string steel, double diameter, bool stirrup) { return table.Hook(steel, diameter, stirrup, 90); }
        public double GetHookLength135(string steel, double diameter, bool stirrup) { return table.Hook(steel, diameter, stirrup, 135); }
        public double GetHookLength180(string steel, double diameter, bool stirrup) { return table.Hook(steel, diameter, stirrup, 180); }
        public string MassUnit() { return table.MassUnit; }
        public string StressUnit() { return table.StressUnit; }
    }

    public class IRbcrDotNetNormDbCtrl
    {
        private readonly NetNormTable table;
        internal IRbcrDotNetNormDbCtrl(NetNormTable table) { this.table = table; }

        public void Reload() { }
        public string StressUnit() { return table.StressUnit; }
        public int GetNetSize() { return table.Nets.Count; }
        public string GetNetName(int index) { return table.Nets[index].Name; }
        public int GetSteelSize() { return table.Steels.Count; }
        public string GetSteelName(int index) { return table.Steels[index]; }
        public int GetHookAngleSize() { return table.HookAngles.Count; }
        public double GetHookAngle(int index) { return table.HookAngles[index]; }
        public bool HaveNet(string name) { return table.Nets.Exists(x => x.Name == name); }
        public int GetNet_Adets(string name) { return table.Net(name).Adets; }
        public bool GetNet_IsChecked(string name) { return table.Net(name).IsChecked; }
        public bool GetNet_IsPanel(string name) { return table.Net(name).IsPanel; }
        public double GetNet_Weight(string name) { return table.Net(name).Weight; }
        public double GetNet_WeightTotal(string name) { return table.Net(name).WeightTotal; }
        public double GetNet_Diameter(string name, int side) { return table.Net(name).Diameter[side]; }
        public double GetNet_BendDiam(string name, int side) { return table.Net(name).BendDiam[side]; }
        public double GetNet_HookBendDiam(string name, int side) { return table.Net(name).HookBendDiam[side]; }
        public double GetNet_Spacing(string name, int side) { return table.Net(name).Spacing[side]; }
        public double GetNet_Lap(string name, int side) { return table.Net(name).Lap[side]; }
        public double GetNet_Length(string name, int side) { return table.Net(name).Length[side]; }
        public double GetNet_Section(string name, int side) { return table.Net(name).Section[side]; }
        public double GetNet_HookLength90(string name, int side) { return table.Net(name).HookLength90[side]; }
        public double GetNet_HookLength135(string name, int side) { return table.Net(name).HookLength135[side]; }
        public double GetNet_HookLength180(string name, int side) { return table.Net(name).HookLength180[side]; }
        public double GetNet_EndLength(string name, int side, int end) { return table.Net(name).EndLength[side, end]; }

        public double GetNet_HookLength(string name, int side, double angle)
        {
            NetNormRecord n = table.Net(name);
            if (Math.Abs(angle - 90.0) < 1e-9) return n.HookLength90[side];
            if (Math.Abs(angle - 135.0) < 1e-9) return n.HookLength135[side];
            return n.HookLength180[side];
        }
    }
}

namespace RBCTCOMSERVERLib
{
    public class IRbcrBarNormRecordData : BarNormRecord
    {
    }

    public class IRbcrBarNormDbCtrl
    {
        private readonly BarNormTable table;
        internal IRbcrBarNormDbCtrl(BarNormTable table) { this.table = table; }

        private static IRbcrBarNormRecordData Copy(BarNormRecord r)
        {
            if (r == null) return null;
            IRbcrBarNormRecordData d = new IRbcrBarNormRecordData();
            d.CopyFrom(r);
            return d;
        }

        public int Count { get { return table.Records.Count; } }
        /// <summary>Rows from 1 to Count.</summary>
        public IRbcrBarNormRecordData this[int index] { get { return Copy(table.Records[index - 1]); } }
        public int HaveRecord(string steel, double diameter) { return table.Find(steel, diameter) != null ? 1 : 0; }
        public IRbcrBarNormRecordData GetRecord(string steel, double diameter) { return Copy(table.Find(steel, diameter)); }

        public IRbcrBarNormRecordData CreateRecordData(string steel, double diameter)
        {
            IRbcrBarNormRecordData d = new IRbcrBarNormRecordData();
            d.SteelName = steel; d.Diameter = diameter; d.DiameterReal = diameter;
            d.DiameterName = table.DiamName(diameter);
            return d;
        }

        public int SaveRecord(IRbcrBarNormRecordData record, int overwrite)
        {
            if (overwrite == 0 && table.Find(record.SteelName, record.Diameter) != null) return 0;
            table.Save(record);
            return 1;
        }

        public void Reload() { }
        public int GetHookLenMode() { return table.HookLenMode; }
        public string CreateDiamNameFromDiam(double diameter) { return BarNormTable.CreateDiamName(diameter); }
        public string GetDiamNameFromDiam(double diameter) { return table.DiamName(diameter); }
        public double GetDiamFromDiamName(string name) { return table.Diam(name); }

        public double GetHookBendDiam(string steel, double diameter, int stirrup)
        {
            BarNormRecord r = table.Find(steel, diameter);
            return r == null ? 0.0 : (stirrup != 0 ? r.StirrupHookBendDiam : r.BarHookBendDiam);
        }

        public double GetHookLength90(string steel, double diameter, int stirrup) { return table.Hook(steel, diameter, stirrup != 0, 90); }
        public double GetHookLength135(string steel, double diameter, int stirrup) { return table.Hook(steel, diameter, stirrup != 0, 135); }
        public double GetHookLength180(string steel, double diameter, int stirrup) { return table.Hook(steel, diameter, stirrup != 0, 180); }
    }
}
