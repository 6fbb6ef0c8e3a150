namespace REX.DReinfBeam
{
    /// <summary>
    /// Kind of a beam support as drawn: Neither (zero) and Free draw no support body, Beam is a
    /// supporting beam, Connected and ConnectedBoth are monolithic supports (ConnectedBoth goes on
    /// above the beam), NotConnected is a wall the beam rests on.
    /// </summary>
    public enum eBeamSupport
    {
        Neither = 0,
        Free = 1,
        Beam = 2,
        Connected = 3,
        ConnectedBoth = 4,
        NotConnected = 5
    }
}
