using Autodesk.Revit.DB;

namespace ElementDumping
{
    /// <summary>
    /// The callbacks the dumpers pass around: which parameters and elements to write, under which
    /// key, and what to write for an element. ElementFilter is nested here, so inside the dumpers
    /// it stands for this callback and not for the host's element filter class.
    /// </summary>
    abstract partial class ElementDumper
    {
        /// <summary>The XML name (and sort key) under which a parameter is written.</summary>
        internal delegate string ParameterKeySelector(Parameter parameter);

        /// <summary>Whether a parameter is written.</summary>
        internal delegate bool ParameterFilter(Parameter parameter);

        /// <summary>Whether an element is dumped.</summary>
        internal delegate bool ElementFilter(Element element);

        /// <summary>What a dumper writes for one element, between its info and its parameters.</summary>
        internal delegate void ElementAction(Element element);

        /// <summary>The key that names an element's XML element after the prefix.</summary>
        internal delegate string ElementKeySelector(Element element);
    }
}
