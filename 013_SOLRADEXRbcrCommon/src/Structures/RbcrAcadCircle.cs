/*
 * Describes an AutoCAD circle by a copied center point and a radius, both validated in the
 * constructor, and adds it to Model when drawn.
 */
using System;
using SOLRADEX.RbcrCommon.Types;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;
using Autodesk.SOLRADEX.Root;
namespace SOLRADEX.RbcrCommon.Structures {
  /// <summary>
  /// Класс, описывающий круг в AutoCAD.
  /// </summary>
  public class RbcrAcadCircle: RbcrAcadEntity {
    RbcrPoint center;
    double radius;
    public RbcrAcadCircle(RbcrPoint pt, double rad):base() {
      if (!Init(pt, rad))
        throw new RbcrException(MethodInfo.GetCurrentMethod(),
          RbcrTxt.ErrCantCreate,
          RbcrError.Code);
      ObjAcad = ERbcrAcadObject.Circle;
    }
    /// <summary>
    /// A null center or a radius below RbcrGeom.EpsylonPoint is rejected with ParameterNull, which
    /// the constructor turns into an RbcrException.
    /// </summary>
    private bool Init(RbcrPoint pt, double rad) {
      if (null == pt || rad < RbcrGeom.EpsylonPoint) {
        RbcrError.Code = ERbcrErrorCode.ParameterNull;
        return false;
      }
      center = new RbcrPoint(pt);
      radius = rad;
      return true;
    }
    /// <summary>
    /// A null circle or one with ObjectID 0 returns false. Otherwise parameters are applied, the id
    /// is stored and Finalize runs; neither call's result is used. Any exception is rethrown
    /// wrapped with CanNotDraw.
    /// </summary>
    public override bool Draw() {
      try {
        IRbctDotAcadCircle circle = Model.AddCircle(center.asArray(), radius);
        if (circle == null)
          return false;
        if (circle.ObjectID == 0)
          return false;
        UpdateEntityWithParameters(circle);
        ObjId = ((IRbctDotAcadObject)circle).ObjectID;
        Finalize();
      }
      catch (Exception ex) {
        throw new RbcrException(MethodInfo.GetCurrentMethod(),
          ex,
          ERbcrErrorCode.CanNotDraw);
      }
      return true;
    }
  }
}
