// Stand-in for the CAD host's user-input API (Autodesk.AutoCAD.EditorInput): selection prompts answered from
// a list of picked objects that a model reader (or test) sets in advance.
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus
    {
        OK = 0,
        Cancel = 1,
        Error = 2
    }

    public class Editor
    {
        private readonly Document m_Document;
        private readonly List<ObjectId> m_Picks = new List<ObjectId>();

        internal Editor(Document document)
        {
            m_Document = document;
        }

        /// <summary>The objects the user will pick at the next selection prompt (empty: the prompt is cancelled).</summary>
        public List<ObjectId> Picks
        {
            get { return m_Picks; }
        }

        public PromptSelectionResult GetSelection(PromptSelectionOptions options)
        {
            List<SelectedObject> picked = new List<SelectedObject>();
            foreach (ObjectId id in m_Picks)
            {
                picked.Add(new SelectedObject(id));
                if (options != null && options.SingleOnly)
                    break;
            }
            if (picked.Count == 0)
                return new PromptSelectionResult(PromptStatus.Cancel, null);
            return new PromptSelectionResult(PromptStatus.OK, new SelectionSet(picked.ToArray()));
        }
    }

    public class PromptSelectionOptions
    {
        public bool SingleOnly { get; set; }
    }

    public class PromptSelectionResult
    {
        internal PromptSelectionResult(PromptStatus status, SelectionSet value)
        {
            Status = status;
            Value = value;
        }

        public PromptStatus Status { get; private set; }

        /// <summary>The picked objects; null when the prompt was cancelled.</summary>
        public SelectionSet Value { get; private set; }
    }

    public class SelectionSet : IEnumerable
    {
        private readonly SelectedObject[] m_Items;

        internal SelectionSet(SelectedObject[] items)
        {
            m_Items = items;
        }

        public IEnumerator GetEnumerator()
        {
            return m_Items.GetEnumerator();
        }
    }

    public class SelectedObject
    {
        internal SelectedObject(ObjectId id)
        {
            ObjectId = id;
        }

        public ObjectId ObjectId { get; private set; }
    }
}
