namespace REX.Bridges.Common.Extension
{
    /// <summary>
    /// Each value is a sum of BDataSerializationTypes flags, for example RoadAnbrinoZa 53 = 1 + 4 +
    /// 16 + 32.
    /// </summary>
    public enum BDataSerializationType
    {
        Other = 128,
        RoadAnbrinoZa = 53,
        BridgeElements = 72,
        RoadFile = 34,
        BridgeTemplate = 18,
        RoadAnbrinoZaFile = 51
    }
}
