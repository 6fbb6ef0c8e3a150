/*
 * Names four reinforcement results: AX and AY, each for the top and bottom.
 */
namespace REX.Reinforcement.ReinfAreas.CalculationPoints
{
  /// <summary>
  /// Computed result
  /// </summary>
  public enum eResultName
  {
    REINF_AX_TOP,
    REINF_AY_TOP,
    REINF_AX_BOTTOM,
    REINF_AY_BOTTOM
  }
}
