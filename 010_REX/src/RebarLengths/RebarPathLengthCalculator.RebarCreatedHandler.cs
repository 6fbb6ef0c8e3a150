namespace RebarLengths
{
    internal partial class RebarPathLengthCalculator
    {
        /// <summary>Told of each bar the calculator has just created in the model.</summary>
        public delegate void RebarCreatedHandler(Autodesk.Revit.DB.Structure.Rebar rebar);
    }
}
