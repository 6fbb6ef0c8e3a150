// Stand-in for syspathsLib, the analysis program's system-path library, as far as 016_REX calls it (ISysn, IREP,
// SYSNPaths, SYSNProductEnum, SYSNPathTypeDummy): a product set up by name and version whose system paths
// are folders under a settable base folder. Plain in-memory work over System.IO.
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace syspathsLib
{
    /// <summary>The products a path set can be made for.</summary>
    public enum SYSNProductEnum
    {
        AnalysisProgram = 0
    }

    /// <summary>Kind of path asked for; callers pass 0.</summary>
    public enum SYSNPathTypeDummy
    {
        Default = 0
    }

    /// <summary>The system paths callers ask for, by the numbers they pass.</summary>
    public enum SYSNPaths
    {
        ProjectFiles = 9,
        ModelFiles = 26
    }

    /// <summary>The library's entry object.</summary>
    [ComVisible(true)]
    public interface ISysn
    {
        IREP REP { get; }
    }

    /// <summary>The product's path set: set up with InitProductByEnum, SetRegistryPath, InitProductVersion, Init.</summary>
    [ComVisible(true)]
    public interface IREP
    {
        void InitProductByEnum(SYSNProductEnum product);

        void SetRegistryPath(string registryPath);

        string CreateProductAppRegPath(string productName, string configuration, string subKey);

        void InitProductVersion(string productName, string pathName, string productVersion, long majorVersion);

        void Init();

        /// <summary>The folder (ending with a separator) for the path; it is created when missing.</summary>
        string GetSystemPath(SYSNPathTypeDummy pathType, SYSNPaths path);
    }

    [ComVisible(true)]
    public class SysnClass : ISysn
    {
        private readonly REPClass m_Rep = new REPClass();

        public IREP REP
        {
            get { return m_Rep; }
        }
    }

    /// <summary>
    /// Paths are BaseFolder / path name (from InitProductVersion) / version / path kind. BaseFolder defaults to
    /// a "syspaths" folder in the temporary folder; a model reader or test sets it.
    /// </summary>
    [ComVisible(true)]
    public class REPClass : IREP
    {
        private static string s_BaseFolder = Path.Combine(Path.GetTempPath(), "syspaths");

        private bool m_ProductSet;
        private bool m_Initialized;
        private SYSNProductEnum m_Product;
        private string m_RegistryPath = string.Empty;
        private string m_PathName = string.Empty;
        private string m_Version = string.Empty;
        private long m_MajorVersion;

        public static string BaseFolder
        {
            get { return s_BaseFolder; }
            set
            {
                if (string.IsNullOrEmpty(value))
                    throw new ArgumentException("The base folder must be given.");
                s_BaseFolder = value;
            }
        }

        public void InitProductByEnum(SYSNProductEnum product)
        {
            m_Product = product;
            m_ProductSet = true;
        }

        public void SetRegistryPath(string registryPath)
        {
            m_RegistryPath = registryPath ?? string.Empty;
        }

        /// <summary>Joins the non-empty parts with backslashes, as a registry key path.</summary>
        public string CreateProductAppRegPath(string productName, string configuration, string subKey)
        {
            string path = "Software\\" + productName;
            if (!string.IsNullOrEmpty(configuration))
                path += "\\" + configuration;
            if (!string.IsNullOrEmpty(subKey))
                path += "\\" + subKey;
            return path;
        }

        public void InitProductVersion(string productName, string pathName, string productVersion, long majorVersion)
        {
            m_PathName = string.IsNullOrEmpty(pathName) ? (productName ?? string.Empty) : pathName;
            m_Version = productVersion ?? string.Empty;
            m_MajorVersion = majorVersion;
        }

        public void Init()
        {
            if (!m_ProductSet)
                throw new InvalidOperationException("InitProductByEnum must come before Init.");
            m_Initialized = true;
        }

        public string GetSystemPath(SYSNPathTypeDummy pathType, SYSNPaths path)
        {
            if (!m_Initialized)
                throw new InvalidOperationException("The path set is not initialized.");
            string folder = s_BaseFolder;
            foreach (string part in new string[] { m_PathName, m_Version, path.ToString() })
            {
                if (!string.IsNullOrEmpty(part))
                    folder = Path.Combine(folder, Clean(part));
            }
            Directory.CreateDirectory(folder);
            return folder + Path.DirectorySeparatorChar;
        }

        private static string Clean(string part)
        {
            foreach (char c in Path.GetInvalidFileNameChars())
                part = part.Replace(c, '_');
            return part;
        }
    }
}
