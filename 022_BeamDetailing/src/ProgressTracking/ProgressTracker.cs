namespace ProgressTracking
{
    /// <summary>
    /// The progress of one import or generation, handed from the handler to the collection and
    /// import steps that report on it. A step that gets null reports no progress.
    /// </summary>
    internal class ProgressTracker
    {
    }
}
