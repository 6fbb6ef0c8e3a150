// REX.ContentGenerator (the program's own content generator): namespaces that the callers import but
// from which they use no type (they hold other parts of the generator that nothing here calls).
namespace REX.ContentGenerator.Sketch { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.Rvt { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.Rvt.Utilities { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.Reinforcing { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.IndividualFooting.Reinforcing { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.BuildingMaker { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.PrimitiveParts { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.Core { internal static class NamespaceMarker { } }
namespace REX.ContentGenerator.Settings { internal static class NamespaceMarker { } }
