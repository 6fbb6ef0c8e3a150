/*
 * A process-wide singleton log that appends timestamped lines to a text file and swallows every
 * I/O exception, because it has no channel for reporting its own errors. Init records the path and
 * creates the file, and each later Log call writes to that path, so Init has to run before Log.
 */
using System;
using System.IO;

namespace DRevitTestDump
{
    class DumperInternalLog
    {
        /// <summary>
        /// Created eagerly when the type is first used, so Instance never returns null and every
        /// caller shares one path.
        /// </summary>
        static DumperInternalLog instance = new DumperInternalLog();

        private string _path = @"";

        private DumperInternalLog()
        {            
        }

        internal static DumperInternalLog Instance
        {
            get
            {
                return instance;
            }
        }        

        public void Init(string path)
        {
            try
            {
                _path = path;
                // File.Create truncates an existing file to zero length, so each Init starts an
                // empty log; the using block only closes the handle again.
                using (FileStream _fs = File.Create(path))
                {
                    // file open, close 
                }
            }
            catch (Exception)
            {
                // there is no way how to report errors
            }            
        }

        public void Log(string text)
        {

            try
            {
                // The append flag keeps earlier lines, and opening the file per call means no
                // handle stays open between Log calls.
                using (StreamWriter _writer = new StreamWriter(_path, true))
                {
                    // 2012/08/15 11:12:42
                    string dated = DateTime.Now.ToString() + ": " + text;

                    _writer.WriteLine(dated);
                }
            }
            catch (Exception)
            {
                // there is no way how to report errors
            }
        }
    }
}
