namespace REX.DInventor2Robot
{
    /// <summary>
    /// The corrections chosen in the options dialog for a transfer: the model correction and the
    /// Z-axis correction that the analysis program applies when it merges the frame. Kept for the
    /// length of one execute, so a second dialog of the same run starts from the first choice.
    /// </summary>
    public class ParamsInfo
    {
        public bool modelCorrect = false;
        public bool modelZAxisCorrect = false;
    }
}
