using System;
using REX.ModelSynch.Model;

namespace REX.ModelSynch.Data
{
    /// <summary>
    /// A height given as a level of the reference model plus an offset above it.
    /// </summary>
    [Serializable]
    public class DataLevel
    {
        public RefLevel LevelRef;

        public double Offset;
    }

    /// <summary>
    /// What a DataParameter holds. Parts name the kinds differently: ePtrLevel and LevelReference
    /// are a level, eInt and fixVal a host-specific integer setting.
    /// </summary>
    public enum ParamType
    {
        eNone = 0,
        ePtrLevel = 1,
        LevelReference = ePtrLevel,
        eInt = 2,
        fixVal = eInt
    }

    /// <summary>
    /// A setting that is either a level (with an offset) or a host-specific integer, e.g. a wall's
    /// top constraint or a projection of an analytical model.
    /// </summary>
    [Serializable]
    public class DataParameter
    {
        public ParamType type = ParamType.eNone;

        public int Int;

        public DataLevel Level = new DataLevel();

        public void SetParameter(int value)
        {
            type = ParamType.eInt;
            Int = value;
        }

        public void SetParameter(RefLevel level)
        {
            type = ParamType.ePtrLevel;
            Level.LevelRef = level;
        }
    }

    /// <summary>
    /// Justification of a member's section against its axis: a host-specific kind and a distance.
    /// </summary>
    [Serializable]
    public class DataJustification
    {
        public int justType;

        public double dJust;
    }
}
