namespace REX.DReinfBeam
{
    /// <summary>
    /// The kind of host object the design data was read from; no_type until a beam is read.
    /// </summary>
    public enum eObjectType
    {
        no_type = 0
    }
}
