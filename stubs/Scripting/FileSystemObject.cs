// Stand-in for the operating system's scripting runtime's file system object (Scripting.FileSystemObject with its
// IFileSystem3 interface), as far as 016_REX calls it: file and folder checks, path parts and file deletion over
// System.IO. Backslashes count as separators everywhere; on Unix they are turned into '/' before the disk is asked.
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Scripting
{
    [ComVisible(true)]
    public interface IFileSystem3
    {
        bool FileExists(string fileSpec);

        bool FolderExists(string folderSpec);

        string GetAbsolutePathName(string path);

        string GetBaseName(string path);

        string GetParentFolderName(string path);

        void DeleteFile(string fileSpec, bool force);
    }

    [ComVisible(true)]
    [ProgId("Scripting.FileSystemObject")]
    public class FileSystemObject : IFileSystem3
    {
        private static readonly char[] Separators = new char[] { '\\', '/' };

        public bool FileExists(string fileSpec)
        {
            return !string.IsNullOrEmpty(fileSpec) && File.Exists(Native(fileSpec));
        }

        public bool FolderExists(string folderSpec)
        {
            return !string.IsNullOrEmpty(folderSpec) && Directory.Exists(Native(folderSpec));
        }

        public string GetAbsolutePathName(string path)
        {
            return Path.GetFullPath(Native(string.IsNullOrEmpty(path) ? "." : path));
        }

        /// <summary>The last part of the path without its extension ("" for an empty path).</summary>
        public string GetBaseName(string path)
        {
            string name = LastPart(path);
            int dot = name.LastIndexOf('.');
            return dot > 0 ? name.Substring(0, dot) : name;
        }

        /// <summary>The path without its last part ("" when there is no folder part).</summary>
        public string GetParentFolderName(string path)
        {
            string trimmed = TrimEnd(path);
            int sep = trimmed.LastIndexOfAny(Separators);
            if (sep < 0)
                return string.Empty;
            string parent = trimmed.Substring(0, sep);
            if (parent.Length == 0 || parent.EndsWith(":"))
                return trimmed.Substring(0, sep + 1);
            return parent;
        }

        /// <summary>Deletes the file, or the files that match wildcards in the last part; none found is an error.</summary>
        public void DeleteFile(string fileSpec, bool force)
        {
            string native = Native(fileSpec);
            string name = Path.GetFileName(native);
            string[] files;
            if (name.IndexOfAny(new char[] { '*', '?' }) >= 0)
            {
                string folder = Path.GetDirectoryName(native);
                files = Directory.Exists(string.IsNullOrEmpty(folder) ? "." : folder)
                    ? Directory.GetFiles(string.IsNullOrEmpty(folder) ? "." : folder, name)
                    : new string[0];
            }
            else
            {
                files = File.Exists(native) ? new string[] { native } : new string[0];
            }
            if (files.Length == 0)
                throw new FileNotFoundException("File not found.", fileSpec);
            foreach (string file in files)
            {
                FileAttributes attributes = File.GetAttributes(file);
                if ((attributes & FileAttributes.ReadOnly) != 0)
                {
                    if (!force)
                        throw new UnauthorizedAccessException("Permission denied: " + file);
                    File.SetAttributes(file, attributes & ~FileAttributes.ReadOnly);
                }
                File.Delete(file);
            }
        }

        private static string TrimEnd(string path)
        {
            if (string.IsNullOrEmpty(path))
                return string.Empty;
            string trimmed = path.TrimEnd(Separators);
            return trimmed.Length == 0 ? path.Substring(0, 1) : trimmed;
        }

        private static string LastPart(string path)
        {
            string trimmed = TrimEnd(path);
            int sep = trimmed.LastIndexOfAny(Separators);
            return sep < 0 ? trimmed : trimmed.Substring(sep + 1);
        }

        private static string Native(string path)
        {
            return Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;
        }
    }
}
