/*
 * Supplies a movement vector plus a name to display for it.
 */
namespace RoadDataModel.Common
{
  public interface IMovementDefinition
  {
    SpaceXYZ GetMovementVector();
    string DisplayName { get; }
  }
}
