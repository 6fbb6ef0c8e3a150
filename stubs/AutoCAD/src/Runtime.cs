// Stand-in for the CAD host's runtime namespace (Autodesk.AutoCAD.Runtime): the error the stand-in database
// throws when an object cannot be opened.
namespace Autodesk.AutoCAD.Runtime
{
    public class Exception : System.Exception
    {
        public Exception(string message)
            : base(message)
        {
        }
    }
}
