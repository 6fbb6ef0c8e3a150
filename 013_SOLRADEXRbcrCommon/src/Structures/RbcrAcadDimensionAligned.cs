/*
 * Stores copies of three points for an aligned dimension and assigns the dimension object type and
 * layer during construction. Draw then adds the dimension to Model through AddDimAligned.
 */
using System;
using SOLRADEX.RbcrCommon.Types;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;
using Autodesk.SOLRADEX.Root;
namespace SOLRADEX.RbcrCommon.Structures {
  /// <summary>
  /// Класс, описывающий выравненный размер в AutoCAD.
  /// </summary>
  public class RbcrAcadDimensionAligned:RbcrAcadEntity {
    RbcrPoint PtStart;
    RbcrPoint PtEnd;
    RbcrPoint PtDim;
    public RbcrAcadDimensionAligned(RbcrPoint start, RbcrPoint end, RbcrPoint pt)
      : base() {
      if (!RbcrAcadDimensionAlignedInit(start, end, pt))
        throw new RbcrException(MethodInfo.GetCurrentMethod(),
          RbcrTxt.ErrCantCreate,
          RbcrError.Code);
    }
    /// <summary>
    /// Any null point is rejected with ParameterNull, and the constructor then throws RbcrException
    /// carrying that code.
    /// </summary>
    private bool RbcrAcadDimensionAlignedInit(RbcrPoint start, RbcrPoint end, RbcrPoint dim) {
      if (null == start || null == end || null == dim) {
        RbcrError.Code = ERbcrErrorCode.ParameterNull;
        return false;
      }
      try {
        PtStart = new RbcrPoint(start);
        PtEnd = new RbcrPoint(end);
        PtDim = new RbcrPoint(dim);
        ObjAcad = ERbcrAcadObject.DimAligned;
        ObjLayer = eRBCT_RCADLAYER.eRBCT_RCADLAYER_DIMENSION;
      }
      catch {
        return false;
      }
      return true;
    }
    /// <summary>
    /// The result is the AND of UpdateEntityWithParameters and Finalize; because &amp;= does not
    /// short-circuit, Finalize still runs after a failed update. A null dimension sets
    /// CanNotCreateObject. Exceptions are rethrown wrapped with whatever RbcrError.Code holds at
    /// that moment.
    /// </summary>
    public override bool Draw() {
      try {
        IRbctDotAcadDimAligned dim = Model.AddDimAligned(
          PtStart.asArray(),
          PtEnd.asArray(),
          PtDim.asArray());
        if (dim == null){
          RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
          return false;
        }
        bool res = UpdateEntityWithParameters(dim);
        ObjId = ((IRbctDotAcadObject)dim).ObjectID;
        res &= Finalize();
        return res;
      }
      catch (Exception ex) {
        throw new RbcrException(MethodInfo.GetCurrentMethod(),
          ex,
          RbcrError.Code);
      }
    }
  }
}
