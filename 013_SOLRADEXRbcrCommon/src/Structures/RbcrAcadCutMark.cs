/*
 * Turns the first two points of a point array into a six-vertex cut-mark polyline whose spread
 * depends on a height value.
 */
using System;
using System.Linq;
using SOLRADEX.RbcrCommon.Types;
using SOLRADEX.RbcrCommon.Main;
using System.Reflection;
using Autodesk.SOLRADEX.Root;
namespace SOLRADEX.RbcrCommon.Structures {
  /// <summary>
  /// Класс, описывающий полилинию для линий разреза.
  /// </summary>
  public class RbcrAcadCutMark : RbcrAcadPolyline {
    public RbcrAcadCutMark(RbcrPointArray pts, double len)
      : base(pts) {
      if (!Init(pts, len))
        throw new RbcrException(MethodInfo.GetCurrentMethod(),
          RbcrTxt.ErrCantCreate,
          RbcrError.Code);
    }
    /// <summary>
    /// Needs at least two points, giving IndexOutOfRange otherwise, and ignores any beyond the
    /// second. The base constructor first receives the caller's points, then ObjPoints is replaced.
    /// Example: (0,0), (10,0) and height 2 give (-2,0), (4,0), (5,±2), (5,∓2), (6,0), (12,0), the
    /// sign following NormalOnPlane.
    /// </summary>
    private bool Init(RbcrPointArray points, double height) {
      if (points == null) {
        RbcrError.Code = ERbcrErrorCode.ParameterNull;
        return false;
      }
      if (points.Count < 2) {
        RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
        return false;
      }
      RbcrSegment seg = new RbcrSegment(points[0], points[1]);
      // определим вектора сдвига.
      RbcrVector v1 = 0.5 * height * seg.Unit();
      RbcrVector v2 = height * seg.NormalOnPlane(RbcrPlane.XY);
      RbcrPointArray pts = new RbcrPointArray();
      pts.Add(seg.Start - 2 * v1);
      pts.Add(seg.Mid  -v1);
      pts.Add(seg.Mid + v2);
      pts.Add(seg.Mid - v2);
      pts.Add(seg.Mid + v1);
      pts.Add(seg.End + 2* v1);
      ObjPoints = pts;
      return (null != Points);
    }
  }
}
