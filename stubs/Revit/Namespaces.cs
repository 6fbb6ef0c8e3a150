// Stand-in for the BIM host's API: namespaces that this project imports and from which it uses no type
// beyond those declared in the other files (kept so that its using/Imports lines resolve).

namespace Autodesk.Revit.DB.Architecture { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Analysis { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Electrical { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.Mechanical { internal static class NamespaceMarker { } }
namespace Autodesk.Revit.DB.ExtensibleStorage { internal static class NamespaceMarker { } }
