namespace BeamReinforcement
{
    /// <summary>
    /// The detailing-host handler in API context: the same work as RebarBeam.BeamRebarExtension,
    /// which OnCanRun expects on the geometry product.
    /// </summary>
    internal class ApiFormworkHandler : RebarBeam.BeamRebarExtension
    {
        public ApiFormworkHandler(REX.Common.REXExtension Extension)
            : base(Extension)
        {
        }
    }
}
