// The engine's reinforcement settings that a reinforcement module (010 column, 014 spread footing,
// 022 beam) exchanges with its caller through the run context: when the module runs for the
// analysis program ("Robot" or "RCad" run context) it reads what the caller put there, fills in
// its bar and shape databases, code, diameters and bar types, and writes them back for the caller.
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;

namespace REX.Common.Robot
{
    /// <summary>
    /// Reinforcement settings kept in the run context's extension references, each under
    /// "REX_" + its name (as the engine keeps REX_RunContext and REX_NoUI there). Read takes the
    /// values the context holds and leaves the others as they are; Write puts all of them there.
    /// </summary>
    public class RobotReinfSettings
    {
        private const string Prefix = "REX_";

        // What the caller says about the run.
        public bool FromRobot;
        public bool IsFreezed;
        public bool IsReinfObject;
        public bool DontUseSelecton;
        public bool FormworkOnly;
        public List<int> ElementIDs = new List<int>();

        // The module's databases, code and culture.
        public string BarDbName = "";
        public string ShapeDbName = "";
        public string ReinfCode = "";
        public string CultureInfoName = "";

        // Steel grades.
        public string LongSteelName = "";
        public string TranSteelName = "";
        public double LongSteelStrength;
        public double TranSteelStrength;
        public bool IsLongSteelRibbed;
        public bool IsTranSteelRibbed;

        // Bar diameters: the module's, and the analysis program's at the same index.
        public List<double> REXdiams = new List<double>();
        public List<double> ROBOTdiams = new List<double>();

        // Bar types of the BIM host for main bars and stirrups, and the descriptions they are
        // chosen by.
        public List<string> BarFuncDesc = new List<string>();
        public List<string> StirFuncDesc = new List<string>();
        public List<int> RstBarRebarBarFamilyId = new List<int>();
        public List<int> RstStirRebarBarFamilyId = new List<int>();

        // Diameter names and steels of the analysis program for main bars and stirrups.
        public List<string> RsaBarDiamName = new List<string>();
        public List<string> RsaBarSteel = new List<string>();
        public List<string> RsaStirDiamName = new List<string>();
        public List<string> RsaStirSteel = new List<string>();

        public void Read(ref REXContext Context)
        {
            if (Context == null)
                return;
            Dictionary<string, object> refs = Context.Extension.References;
            ReadBool(refs, "FromRobot", ref FromRobot);
            ReadBool(refs, "IsFreezed", ref IsFreezed);
            ReadBool(refs, "IsReinfObject", ref IsReinfObject);
            ReadBool(refs, "DontUseSelecton", ref DontUseSelecton);
            ReadBool(refs, "FormworkOnly", ref FormworkOnly);
            ReadList(refs, "ElementIDs", ref ElementIDs);
            ReadString(refs, "BarDbName", ref BarDbName);
            ReadString(refs, "ShapeDbName", ref ShapeDbName);
            ReadString(refs, "ReinfCode", ref ReinfCode);
            ReadString(refs, "CultureInfoName", ref CultureInfoName);
            ReadString(refs, "LongSteelName", ref LongSteelName);
            ReadString(refs, "TranSteelName", ref TranSteelName);
            ReadDouble(refs, "LongSteelStrength", ref LongSteelStrength);
            ReadDouble(refs, "TranSteelStrength", ref TranSteelStrength);
            ReadBool(refs, "IsLongSteelRibbed", ref IsLongSteelRibbed);
            ReadBool(refs, "IsTranSteelRibbed", ref IsTranSteelRibbed);
            ReadList(refs, "REXdiams", ref REXdiams);
            ReadList(refs, "ROBOTdiams", ref ROBOTdiams);
            ReadList(refs, "BarFuncDesc", ref BarFuncDesc);
            ReadList(refs, "StirFuncDesc", ref StirFuncDesc);
            ReadList(refs, "RstBarRebarBarFamilyId", ref RstBarRebarBarFamilyId);
            ReadList(refs, "RstStirRebarBarFamilyId", ref RstStirRebarBarFamilyId);
            ReadList(refs, "RsaBarDiamName", ref RsaBarDiamName);
            ReadList(refs, "RsaBarSteel", ref RsaBarSteel);
            ReadList(refs, "RsaStirDiamName", ref RsaStirDiamName);
            ReadList(refs, "RsaStirSteel", ref RsaStirSteel);
        }

        public void Write(ref REXContext Context)
        {
            if (Context == null)
                return;
            Dictionary<string, object> refs = Context.Extension.References;
            refs[Prefix + "FromRobot"] = FromRobot;
            refs[Prefix + "IsFreezed"] = IsFreezed;
            refs[Prefix + "IsReinfObject"] = IsReinfObject;
            refs[Prefix + "DontUseSelecton"] = DontUseSelecton;
            refs[Prefix + "FormworkOnly"] = FormworkOnly;
            refs[Prefix + "ElementIDs"] = new List<int>(ElementIDs);
            refs[Prefix + "BarDbName"] = BarDbName;
            refs[Prefix + "ShapeDbName"] = ShapeDbName;
            refs[Prefix + "ReinfCode"] = ReinfCode;
            refs[Prefix + "CultureInfoName"] = CultureInfoName;
            refs[Prefix + "LongSteelName"] = LongSteelName;
            refs[Prefix + "TranSteelName"] = TranSteelName;
            refs[Prefix + "LongSteelStrength"] = LongSteelStrength;
            refs[Prefix + "TranSteelStrength"] = TranSteelStrength;
            refs[Prefix + "IsLongSteelRibbed"] = IsLongSteelRibbed;
            refs[Prefix + "IsTranSteelRibbed"] = IsTranSteelRibbed;
            refs[Prefix + "REXdiams"] = new List<double>(REXdiams);
            refs[Prefix + "ROBOTdiams"] = new List<double>(ROBOTdiams);
            refs[Prefix + "BarFuncDesc"] = new List<string>(BarFuncDesc);
            refs[Prefix + "StirFuncDesc"] = new List<string>(StirFuncDesc);
            refs[Prefix + "RstBarRebarBarFamilyId"] = new List<int>(RstBarRebarBarFamilyId);
            refs[Prefix + "RstStirRebarBarFamilyId"] = new List<int>(RstStirRebarBarFamilyId);
            refs[Prefix + "RsaBarDiamName"] = new List<string>(RsaBarDiamName);
            refs[Prefix + "RsaBarSteel"] = new List<string>(RsaBarSteel);
            refs[Prefix + "RsaStirDiamName"] = new List<string>(RsaStirDiamName);
            refs[Prefix + "RsaStirSteel"] = new List<string>(RsaStirSteel);
        }

        // A caller may hand the values as they are or as text (a flag "true", a number "500").
        private static void ReadBool(Dictionary<string, object> refs, string name, ref bool value)
        {
            object item;
            if (refs.TryGetValue(Prefix + name, out item) && item != null)
                value = Convert.ToBoolean(item, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static void ReadDouble(Dictionary<string, object> refs, string name, ref double value)
        {
            object item;
            if (refs.TryGetValue(Prefix + name, out item) && item != null)
                value = Convert.ToDouble(item, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static void ReadString(Dictionary<string, object> refs, string name, ref string value)
        {
            object item;
            if (refs.TryGetValue(Prefix + name, out item) && item != null)
                value = Convert.ToString(item, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static void ReadList<T>(Dictionary<string, object> refs, string name, ref List<T> value)
        {
            object item;
            if (!refs.TryGetValue(Prefix + name, out item) || item == null)
                return;
            List<T> list = new List<T>();
            System.Collections.IEnumerable items = item as System.Collections.IEnumerable;
            if (items == null || item is string)
                items = new object[] { item };
            foreach (object entry in items)
                list.Add((T)Convert.ChangeType(entry, typeof(T), System.Globalization.CultureInfo.InvariantCulture));
            value = list;
        }
    }
}
