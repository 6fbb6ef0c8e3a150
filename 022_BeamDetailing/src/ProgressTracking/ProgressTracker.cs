namespace ProgressTracking
{
    /// <summary>
    /// The progress of one import or generation, handed from the handler to the collection and
    /// import steps that report on it. A step that gets null reports no progress.
    /// </summary>
    internal class ProgressTracker
    {
        /// <summary>
        /// The concrete material of the import (ImportSession.CreateTracker); null without one.
        /// </summary>
        public Materials.MaterialData Material;
    }
}
