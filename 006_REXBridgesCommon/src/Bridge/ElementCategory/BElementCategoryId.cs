/*
 * Holds string identifiers for element category values, grouped in nested classes first by element
 * and then by property. Each id is read as a constant path such as Abutment.Type.NoWings.
 */
namespace REX.Bridges.Common.Bridge.ElementCategory
{
  public abstract class BElementCategoryId
  {
    protected BElementCategoryId() { }

    #region NesteBElementCategory

    public abstract class Abutment
    {
      protected Abutment() { }

      public abstract class BearingWallCrossSectionSlope
      {
        /// <summary>
        /// These are const strings, so their values are compiled into every caller, and changing
        /// one needs the callers to be rebuilt.
        /// </summary>
        public const string Flat = "9addc61f-76ed-450b-8cdb-0fb9ef156580";
        public const string Sloped = "053959e5-067d-4806-b4c3-e758152448d3";
      }

      public abstract class Type
      {
        public const string NoWings = "80494ac2-cdde-484a-a461-dd010e9f995b";
        public const string WithWings = "9c551c98-99c9-4bd2-ae75-50591f059646";
      }
    }

    public abstract class Barrier
    {
      protected Barrier() { }

      public abstract class Type
      {
        public const string Sloped = "95782C0C-24E5-49c9-8531-10290F836D69";
        public const string Unsloped = "E4FFBB73-30BF-4973-BC5B-B2945F01C866";
      }
    }

    #endregion
  }
}
