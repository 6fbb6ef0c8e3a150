/*
 * Classifies a structural material as concrete, steel, wood or other.
 */
namespace REX.Common.Structural.Material
{
  internal enum REXTypeMaterial {CONCRETE, STEEL, WOOD, OTHER};
}
