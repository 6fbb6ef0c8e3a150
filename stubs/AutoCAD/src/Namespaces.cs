// Stand-in namespaces that the calling files import but from which they call no type: the CAD host's graphics
// namespace (Autodesk.AutoCAD.GraphicsInterface, imported by 006) and the CAD host's COM type library
// (namespace AutoCAD, imported by 015). A namespace exists only through a type, hence the internal markers.
namespace Autodesk.AutoCAD.GraphicsInterface
{
    internal static class NamespaceMarker
    {
    }
}

namespace AutoCAD
{
    internal static class NamespaceMarker
    {
    }
}
