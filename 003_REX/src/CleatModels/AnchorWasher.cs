using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;

using static REX.DSteelConnColumnB.Data;
using ConnectionBase;
using SteelConnections;

namespace CleatModels
{
  /// <summary>
  /// Class representing anchor shims.
  /// </summary>
  internal sealed class AnchorWasher : ConnectElementBase, IConnectElement
  {
    /// <summary>
    /// base point
    /// </summary>
    public REXxyz Origin = new REXxyz();

    #region ::::::::::::: CONSTRUCTORS :::::::::::::
    /// <summary>
    /// constructor
    /// </summary>
    /// <param name="conn">member 'conn'</param>
    public AnchorWasher(SteelColumnConnection conn) : base(conn)
    {
      materialName = "Material - anchor washer";
    }
    #endregion ::::::::::::: CONSTRUCTORS :::::::::::::
    #region ::::::::::::: METHODS :::::::::::::

    /// <summary>
    /// 'Shim' parameters
    /// </summary>
    /// <returns>parameters</returns>
    public WashersParams GetWasherParams()
    {
      return connection.ColumnData.Anchors.Washer;
    }

    /// <summary>
    /// sets 'Shim' parameters
    /// </summary>
    /// <param name="value">parameters</param>
    public void SetWasherParams(WashersParams value)
    {
      // Writes through to the shared column data, so every washer of this connection sees the new
      // values.
      connection.ColumnData.Anchors.Washer = value;
    }

    /// <summary>
    /// height of equivalent plate
    /// </summary>
    /// <returns>height</returns>
    public double equivalentV()
    {
      return connection.Angles.GetBaseLevel();
    }

    /// <summary>
    /// standard get_solid function
    /// </summary>
    /// <param name="origin">origin</param>
    /// <returns>solid</returns>
    public REXSolid BuildPlateSolid(REXxyz origin)
    {
      // The origin's z is dropped; the plate always starts at the equivalent plate height from the
      // angles, with its thickness along +Z.
      REXxyz baseP = new REXxyz(origin.x, origin.y, equivalentV());
      REXxyz axisX = new REXxyz(1, 0, 0);
      REXxyz axisY = new REXxyz(0, 1, 0);
      REXxyz axisZ = new REXxyz(0, 0, 1);

      // Shift the corner back by half the length and half the width so the washer is centred on
      // the origin in plan; without this the plate would sit with its corner at the anchor point.
      // Example: length 100, width 80 at origin (0,0) gives corner (-50,-40).
      baseP.x -= (0.5 * GetWasherParams().length);
      baseP.y -= (0.5 * GetWasherParams().width);

      RectanglePlate plate = new RectanglePlate(
        axisX, axisY, axisZ, baseP, GetWasherParams().length, GetWasherParams().width, GetWasherParams().thick);
      REXSolid solid = plate.GetSolid();
      
      return solid;
    }

    /// <summary>
    /// standard get_solid method
    /// </summary>
    /// <returns>solid</returns>
    public REXSolid GetSolid()
    {
      return BuildPlateSolid(Origin);
    }

    /// <summary>
    /// gets material
    /// </summary>
    public override string GetMaterial(bool forCostEstimation)
    {
      // Cost estimation gets the fixed name set in the constructor; every other use gets the
      // material chosen in the washer parameters.
      if (!forCostEstimation) return GetWasherParams().materialName;
      else return materialName;
    }
    #endregion ::::::::::::: METHODS :::::::::::::
  }
}
