namespace App.Steps
{
    /// <summary>
    /// The numbering starts at one, so a default-initialised field holds no named step.
    /// </summary>
    enum StepKind
    {
        Start = 1,
        Middle = 2,
        Review = 3,
        Finish = 4
    }
}
