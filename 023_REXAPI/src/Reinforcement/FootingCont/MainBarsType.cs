namespace REX.API.Reinforcement.FootingCont
{
    /// <summary>
    /// Main bar kinds of a continuous footing; Stirrup is zero and so is the default.
    /// </summary>
    public enum MainBarsType
    {
        Stirrup = 0,
    }
}
