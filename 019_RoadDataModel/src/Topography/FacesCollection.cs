using System;
using System.Collections.Generic;

namespace RoadDataModel.Topography
{
  [Serializable]
  public class FacesCollection : List<Face>
  {
    /// <summary>
    /// returns neighbour face to the 'face' across the edge between 'commonEdge1' and 'commonEdge2'
    /// </summary>
    /// <param name="face"></param>
    /// <param name="commonEdge1"></param>
    /// <param name="commonEdge2"></param>
    /// <returns></returns>
    public Face GetNeighbour(Face face, TopographyPoint commonEdge1, TopographyPoint commonEdge2)
    {
      // A face with no neighbour data or without three corners gives null instead of a lookup.
      if (face.Neighbours == null || face.Neighbours.Length == 0 || face.EdgePoints.Count != 3)
      {
        return null;
      }

      // Positions are one-based here, so a point that is not on the face gives 0.
      int index1 = face.EdgePoints.IndexOf(commonEdge1) + 1;
      int index2 = face.EdgePoints.IndexOf(commonEdge2) + 1;

      // The order of the pair does not matter. For example, corners 1 and 3 ("13" or "31") map to
      // Neighbours[2]. A missing point or the same point twice matches no case and throws.
      switch (index1.ToString() + index2.ToString())
      {
        case "12":
        case "21":
          return this[face.Neighbours[0]];
        case "13":
        case "31":
          return this[face.Neighbours[2]];
        case "23":
        case "32":
          return this[face.Neighbours[1]];
        default:
          throw new Exception("error while looking for a neighbour");
      }
    }
  }
}
