/*
 * Names single-bit flags and a zero default, whose sums form BDataSerializationType values.
 */
namespace REX.Bridges.Common.Extension
{
    public enum BDataSerializationTypes
    {
        DefaultName = 0,
        CommonName = 1,
        File = 2,
        RoadHost = 4,
        BElementHosts = 8,
        BDataBridge = 16,
        BDataRoad = 32,
        BDataRoadHostId = 64,
        BDataOther = 128
    }
}
