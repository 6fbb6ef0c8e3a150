// Stand-in for the BIM host's API: the event arguments and failure handling of Autodesk.Revit.DB,
// Autodesk.Revit.DB.Events and Autodesk.Revit.UI.Events.
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB
{
    public enum FailureProcessingResult { Continue }

    /// <summary>The failures posted in a transaction (the stand-in posts none).</summary>
    public class FailuresAccessor
    {
        private readonly List<string> m_messages = new List<string>();

        public void DeleteAllWarnings() { m_messages.Clear(); }
    }

    public interface IFailuresPreprocessor
    {
        FailureProcessingResult PreprocessFailures(FailuresAccessor failuresAccessor);
    }

    public class FailureHandlingOptions
    {
        internal IFailuresPreprocessor FailuresPreprocessor { get; private set; }

        public FailureHandlingOptions SetFailuresPreprocessor(IFailuresPreprocessor preprocessor)
        {
            FailuresPreprocessor = preprocessor;
            return this;
        }
    }
}

namespace Autodesk.Revit.DB.Events
{
    public class FailuresProcessingEventArgs : EventArgs
    {
        private readonly FailuresAccessor m_accessor;

        public FailuresProcessingEventArgs(FailuresAccessor accessor) { m_accessor = accessor; }

        public FailuresAccessor GetFailuresAccessor() { return m_accessor; }
    }
}

namespace Autodesk.Revit.UI.Events
{
    /// <summary>A dialog the host is about to show, by its help id; a handler may answer it with OverrideResult.</summary>
    public class DialogBoxData : EventArgs
    {
        public DialogBoxData(int helpId) { HelpId = helpId; }

        public int HelpId { get; private set; }

        /// <summary>The answer set by a handler, or null.</summary>
        public int? OverriddenResult { get; private set; }

        public bool OverrideResult(int result)
        {
            OverriddenResult = result;
            return true;
        }
    }

    public class DialogBoxShowingEventArgs : DialogBoxData
    {
        public DialogBoxShowingEventArgs(int helpId) : base(helpId) { }
    }

    public class TaskDialogShowingEventArgs : DialogBoxShowingEventArgs
    {
        public TaskDialogShowingEventArgs(int helpId, string message) : base(helpId) { Message = message; }

        public string Message { get; private set; }
    }
}
