namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Shape of pile cap bars; Simple is zero and so is the default.
    /// </summary>
    public enum BarShape
    {
        Simple = 0,
    }
}
