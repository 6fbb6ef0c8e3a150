/*
 * Lists six comparison operators for parameter checks, with explicit values 0 to 5. Each
 * Description attribute holds the operator's symbol.
 */
using System.ComponentModel;
using REX.Bridges.Common.Collections;
using REX.Common;

namespace REX.Bridges.Common.Bridge.Validation
{
    public enum BParameterComparisonType
    {
        [Description("==")]
        Equal = 0,
        [Description("!=")]
        NotEqual = 1,
        [Description("<")]
        LessThan = 2,
        [Description("<=")]
        LessThanOrEqual = 3,
        [Description(">")]
        GreaterThan = 4,
        [Description(">=")]
        GreaterThanOrEqual = 5
    }
}
