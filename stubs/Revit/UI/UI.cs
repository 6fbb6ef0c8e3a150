// Stand-in for the BIM host's API: Autodesk.Revit.UI (the external command interface,
// the command data, the UI application and document, the selection, the task dialog).
using System;
using Autodesk.Revit.Collections;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Events;

namespace Autodesk.Revit.UI
{
    public enum Result { Failed = -1, Succeeded = 0, Cancelled = 1 }

    public interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }

    /// <summary>What the host hands an external command: the application, and through it the active document.</summary>
    public class ExternalCommandData
    {
        public ExternalCommandData(UIApplication application)
        {
            Application = application;
            Data = new StringStringMap();
        }

        public UIApplication Application { get; private set; }

        /// <summary>The journal data of the command.</summary>
        public StringStringMap Data { get; private set; }
    }

    public class UIApplication
    {
        public UIApplication(Autodesk.Revit.ApplicationServices.Application application) { Application = application; }

        public Autodesk.Revit.ApplicationServices.Application Application { get; private set; }

        // one active document a running host: every UI application of it shows the same one
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<Autodesk.Revit.ApplicationServices.Application, UIDocument[]> activeDocuments =
            new System.Runtime.CompilerServices.ConditionalWeakTable<Autodesk.Revit.ApplicationServices.Application, UIDocument[]>();
        private UIDocument m_activeUIDocument;

        /// <summary>The active document (set by the host).</summary>
        public UIDocument ActiveUIDocument
        {
            get { return Application == null ? m_activeUIDocument : activeDocuments.GetValue(Application, a => new UIDocument[1])[0]; }
            set { if (Application == null) m_activeUIDocument = value; else activeDocuments.GetValue(Application, a => new UIDocument[1])[0] = value; }
        }

        public event EventHandler<DialogBoxShowingEventArgs> DialogBoxShowing;

        /// <summary>Raises DialogBoxShowing (what the host does before it shows a dialog).</summary>
        public void RaiseDialogBoxShowing(DialogBoxShowingEventArgs e)
        {
            EventHandler<DialogBoxShowingEventArgs> handler = DialogBoxShowing;
            if (handler != null) handler(this, e);
        }
    }

    public class UIDocument
    {
        // one selection a document: every UI document of it shows the user's one selection
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<Document, Autodesk.Revit.UI.Selection.Selection> selections =
            new System.Runtime.CompilerServices.ConditionalWeakTable<Document, Autodesk.Revit.UI.Selection.Selection>();

        public UIDocument(Document document)
        {
            Document = document;
            Selection = document == null ? new Autodesk.Revit.UI.Selection.Selection() : selections.GetValue(document, d => new Autodesk.Revit.UI.Selection.Selection());
        }

        public Document Document { get; private set; }

        public Autodesk.Revit.UI.Selection.Selection Selection { get; private set; }

        /// <summary>The elements last asked to be shown.</summary>
        public ElementSet ShownElements { get; private set; }

        public void ShowElements(ElementSet elements) { ShownElements = elements; }
    }

    public enum TaskDialogResult { None = 0, Ok = 1, CommandLink2 = 1002 }
}

namespace Autodesk.Revit.UI.Selection
{
    /// <summary>The elements the user has selected.</summary>
    public class Selection
    {
        public Selection() { Elements = new ElementSet(); }

        public ElementSet Elements { get; private set; }
    }
}
