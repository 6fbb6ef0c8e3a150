// Stand-in for the CAD host's application API (Autodesk.AutoCAD.ApplicationServices): the open documents,
// each with its in-memory Database and Editor. Not the real program.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.ApplicationServices
{
    /// <summary>The running program: a model reader sets DocumentManager.MdiActiveDocument.</summary>
    public static class Application
    {
        private static readonly DocumentCollection s_Documents = new DocumentCollection();

        public static DocumentCollection DocumentManager
        {
            get { return s_Documents; }
        }
    }

    public class DocumentCollection
    {
        /// <summary>The active drawing; null until a model reader sets one.</summary>
        public Document MdiActiveDocument { get; set; }
    }

    /// <summary>An open drawing: its Database and its Editor.</summary>
    public class Document
    {
        private readonly Database m_Database;
        private readonly Editor m_Editor;

        public Document(Database database)
        {
            m_Database = database;
            m_Editor = new Editor(this);
        }

        public Database Database
        {
            get { return m_Database; }
        }

        public Editor Editor
        {
            get { return m_Editor; }
        }
    }
}
