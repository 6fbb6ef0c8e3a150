/*
 * Appends time-stamped lines to one log file, shared through a single static instance. Initialize
 * must run first: it stores the path and creates the file empty. Until then Log has an empty path,
 * so it writes nothing. Every failure is swallowed.
 */
using System;
using System.IO;

namespace Logging
{
  class DumpLogger
  {
    private static DumpLogger _instance = new DumpLogger();

    private DumpLogger()
    {

    }

    internal static DumpLogger GetInstance()
    {
      return _instance;
    }

    public void Initialize( string filePath )
    {
      try
      {
        _filePath = filePath;
        File.Create( filePath ).Close();
      }
      catch
      {
      }
    }

    public void Log( string str )
    {
      try
      {
        // The file is opened in append mode and closed again for each line.
        using( System.IO.StreamWriter loggerSW = new StreamWriter( _filePath, true ) )
        {
          string toSave = DateTime.Now.ToString() + ": " + str;

          loggerSW.WriteLine( toSave );
        }
      }
      catch
      {
      }
    }

    private string _filePath = "";
  }
}
