// Stand-in for the detailing host's namespaces that the project imports but whose types it never names
// (DbObjects, Collections, Steel.Db, DataProvider, SfX, RBCSSFXLib): each holds one empty marker so that the
// using directives bind.
namespace Autodesk.SOLRADEX.Root.Collections { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Root.Collections.Database { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Root.DbObjects { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Common.Collections.Database { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Common.DbObjects { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Steel.Db { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Steel.DbObjects { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Steel.Collections { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Steel.Collections.Database { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.Geometry { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.DataProvider { internal static class NamespaceMarker { } }
namespace Autodesk.SOLRADEX.SfX { internal static class NamespaceMarker { } }
namespace RBCSSFXLib { internal static class NamespaceMarker { } }
