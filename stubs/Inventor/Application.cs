// Stand-in for the mechanical CAD host's API (namespace Inventor), as far as 025_REX's inv2robot calls it:
// the application with its edition, add-ins, active document, file options and file dialog. Not the real
// program: the document holds a plain in-memory frame (FrameModel) that a model reader fills.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Inventor
{
    public enum ApplicationEditionEnum
    {
        kFullInventorApplicationEdition,
        kAdvancedInventorApplicationEdition
    }

    /// <summary>
    /// The program. The first one made while none runs is the running program (Current), with the
    /// frame-analysis add-in installed and activated and no document; every one made while it runs attaches to
    /// it and shares its add-ins, document and options, as a client that reaches the running program through
    /// its ProgId does. A model reader sets ActiveDocument.
    /// </summary>
    [ComVisible(true)]
    [ProgId("Inventor.Application")]
    public class Application
    {
        private static Application s_Current;

        private readonly Application m_Program;
        private readonly SoftwareVersion m_SoftwareVersion = new SoftwareVersion();
        private readonly ApplicationAddIns m_AddIns = new ApplicationAddIns();
        private readonly FileOptions m_FileOptions = new FileOptions();
        private Document m_ActiveDocument;
        private int m_Locale;

        public Application()
        {
            if (s_Current != null)
            {
                m_Program = s_Current;
                return;
            }
            m_Program = this;
            m_Locale = System.Globalization.CultureInfo.CurrentCulture.LCID;
            m_AddIns.Add(new ApplicationAddIn(FrameAnalysisAddIn.ClassIdString, new FrameAnalysisAddIn(), true));
            s_Current = this;
        }

        /// <summary>The running program, or null while none runs.</summary>
        public static Application Current
        {
            get { return s_Current; }
        }

        public SoftwareVersion SoftwareVersion
        {
            get { return m_Program.m_SoftwareVersion; }
        }

        public ApplicationAddIns ApplicationAddIns
        {
            get { return m_Program.m_AddIns; }
        }

        public Document ActiveDocument
        {
            get { return m_Program.m_ActiveDocument; }
            set { m_Program.m_ActiveDocument = value; }
        }

        /// <summary>Culture id of the program's language.</summary>
        public int Locale
        {
            get { return m_Program.m_Locale; }
            set { m_Program.m_Locale = value; }
        }

        public FileOptions FileOptions
        {
            get { return m_Program.m_FileOptions; }
        }

        public void CreateFileDialog(out FileDialog dialog)
        {
            dialog = new FileDialog();
        }
    }

    public class SoftwareVersion
    {
        public SoftwareVersion()
        {
            ProductEdition = ApplicationEditionEnum.kFullInventorApplicationEdition;
        }

        public ApplicationEditionEnum ProductEdition { get; set; }
    }

    /// <summary>The installed add-ins, found by their class id.</summary>
    public class ApplicationAddIns
    {
        private readonly List<ApplicationAddIn> m_Items = new List<ApplicationAddIn>();

        public void Add(ApplicationAddIn addIn)
        {
            m_Items.Add(addIn);
        }

        /// <summary>The add-in with the class id (braces and case ignored), or null.</summary>
        public ApplicationAddIn get_ItemById(string classIdString)
        {
            string wanted = Normalize(classIdString);
            foreach (ApplicationAddIn addIn in m_Items)
            {
                if (Normalize(addIn.ClassIdString) == wanted)
                    return addIn;
            }
            return null;
        }

        private static string Normalize(string id)
        {
            return (id ?? string.Empty).Trim().Trim('{', '}').ToUpperInvariant();
        }
    }

    public class ApplicationAddIn
    {
        private readonly object m_Automation;

        public ApplicationAddIn(string classIdString, object automation, bool activated)
        {
            ClassIdString = classIdString;
            m_Automation = automation;
            Activated = activated;
        }

        public string ClassIdString { get; private set; }

        public bool Activated { get; set; }

        /// <summary>The add-in's automation object; null while the add-in is not activated.</summary>
        public object Automation
        {
            get { return Activated ? m_Automation : null; }
        }
    }

    /// <summary>An open document: its file name and its frame.</summary>
    public class Document
    {
        private readonly FrameModel m_Frame = new FrameModel();

        public Document(string fullFileName)
        {
            FullFileName = fullFileName ?? string.Empty;
        }

        /// <summary>Full path of the document; empty for a document never saved.</summary>
        public string FullFileName { get; private set; }

        public FrameModel Frame
        {
            get { return m_Frame; }
        }
    }

    public class FileOptions
    {
        public FileOptions()
        {
            ProjectsPath = Path.GetTempPath();
        }

        public string ProjectsPath { get; set; }
    }

    /// <summary>
    /// The host's file dialog. There is no user here: ShowSave accepts the proposed name (FileName, put in
    /// InitialDirectory when it has no folder); with no name the dialog counts as cancelled, which throws when
    /// CancelError is set.
    /// </summary>
    public class FileDialog
    {
        public string Filter { get; set; }

        public int FilterIndex { get; set; }

        public string InitialDirectory { get; set; }

        public string FileName { get; set; }

        public bool CancelError { get; set; }

        public void ShowSave()
        {
            if (string.IsNullOrEmpty(FileName))
            {
                if (CancelError)
                    throw new COMException("The file dialog was cancelled.");
                return;
            }
            if (!Path.IsPathRooted(FileName) && !string.IsNullOrEmpty(InitialDirectory))
                FileName = Path.Combine(InitialDirectory, FileName);
        }
    }
}
