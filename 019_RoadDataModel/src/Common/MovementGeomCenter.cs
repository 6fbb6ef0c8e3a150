/*
 * Computes a movement vector from the negated centre of the bounding box of road geometry. Each
 * constructor gathers points from a different source (roads, one alignment, alignment parts or
 * ready point curves) and stores the vector once. GetMovementVector returns that stored value
 * until Refresh recomputes it from new curves. X and Y come from plan points, and Z comes only
 * from vertical profile points of alignment parts; the other sources leave Z at 0.
 */
using System;
using System.Collections.Generic;
using RoadDataModel.Road;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Common
{
    [Serializable]
    public class MovementGeomCenter : IMovementDefinition
    {
        private SpaceXYZ _center;

        /// <summary>
        /// Flattens every alignment of every road into one list so a single box spans the whole
        /// project.
        /// </summary>
        public MovementGeomCenter(List<RoadDefinition> roadsDefinition)
        {
            //horizontal
            List<BaseAlignment> listAlignment = new List<BaseAlignment>();
            foreach (var road in roadsDefinition)
            {
                foreach (var align in road.Alignments)
                {
                    listAlignment.Add(align);
                }
            }

            _center = ComputeGeomCenter(listAlignment);
        }

        /// <summary>
        /// A single alignment goes through the same box computation as the road list.
        /// </summary>
        public MovementGeomCenter(Alignment alignment)
        {
            List<BaseAlignment> listAlignment = new List<BaseAlignment>();
            listAlignment.Add(alignment);

            _center = ComputeGeomCenter(listAlignment);
        }

        /// <summary>
        /// Parts are measured through their own point and profile methods, which also yields a Z
        /// centre.
        /// </summary>
        public MovementGeomCenter(List<AlignmentPart> alignmentParts)
        {
            this._center = ComputeGeomByFence(alignmentParts);
        }

        public MovementGeomCenter(List<List<RoadDataModel.Common.SpaceXYZ>> curves)
        {
            this._center = ComputeGeomByFence(curves);
        }

        /// <summary>
        /// Replaces the stored vector with a new object; callers that already read the old one keep
        /// the old values.
        /// </summary>
        public void Refresh(List<List<RoadDataModel.Common.SpaceXYZ>> curves)
        {
            this._center = ComputeGeomByFence(curves);
        }

        /// <summary>
        /// Returns the stored object itself, so changes a caller makes to it show up in later
        /// calls.
        /// </summary>
        public SpaceXYZ GetMovementVector()
        {
            return this._center;
        }

        public string DisplayName
        {
            get
            {
                return Texts.GEOM_CENTER;
            }
        }

        /// <summary>
        /// Spans each alignment from Start to Start plus Length and keeps the running minimum and
        /// maximum of X and Y; each extreme stays null until the first point arrives. Example:
        /// points with X from 10 to 30 and Y from -4 to 6 give (-20, -1, 0).
        /// </summary>
        private SpaceXYZ ComputeGeomCenter(List<BaseAlignment> listAlignment)
        {
            Nullable<double> top = null;
            Nullable<double> bottom = null;
            Nullable<double> left = null;
            Nullable<double> right = null;
            Nullable<double> minZ = null;
            Nullable<double> maxZ = null;

            foreach (var item in listAlignment)
            {
                double startPosition = item.Start;
                double endPosition = item.Start + item.Length;
                List<SpaceXYZ> points = item.GetMainAlignmentPoints(startPosition, endPosition);
                foreach (var p in points)
                {
                    if (left != null)
                    {
                        if (left.Value > p.X)
                            left = p.X;
                    }
                    else
                    {
                        left = p.X;
                    }
                    if (bottom != null)
                    {
                        if (bottom.Value > p.Y)
                            bottom = p.Y;
                    }
                    else
                    {
                        bottom = p.Y;
                    }
                    if (right != null)
                    {
                        if (right.Value < p.X)
                            right = p.X;
                    }
                    else
                    {
                        right = p.X;
                    }
                    if (top != null)
                    {
                        if (top.Value < p.Y)
                            top = p.Y;
                    }
                    else
                    {
                        top = p.Y;
                    }
                }
            }

            double valX = 0;
            double valY = 0;
            double valZ = 0;
            // The midpoint of each axis is negated; with no points at all, every axis stays 0.
            if (left != null && right != null)
                valX = -(right.Value + left.Value) / 2;
            if (top != null && bottom != null)
                valY = -(top.Value + bottom.Value) / 2;
            if (maxZ != null && minZ != null)
                valZ = -(maxZ.Value + minZ.Value) / 2;
            return new SpaceXYZ(valX, valY, valZ);
        }

        /// <summary>
        /// Same box as ComputeGeomCenter over each part's main alignment points, extended with
        /// heights from the part's vertical profile when it has at least one entry.
        /// </summary>
        private SpaceXYZ ComputeGeomByFence(List<AlignmentPart> alignmentParts)
        {
            Nullable<double> top = null;
            Nullable<double> bottom = null;
            Nullable<double> left = null;
            Nullable<double> right = null;
            Nullable<double> minZ = null;
            Nullable<double> maxZ = null;

            foreach (var alignPart in alignmentParts)
            {
                List<SpaceXYZ> points = alignPart.GetMainAlignmentPoints();
                foreach (var p in points)
                {
                    if (left != null)
                    {
                        if (left.Value > p.X)
                            left = p.X;
                    }
                    else
                    {
                        left = p.X;
                    }
                    if (bottom != null)
                    {
                        if (bottom.Value > p.Y)
                            bottom = p.Y;
                    }
                    else
                    {
                        bottom = p.Y;
                    }
                    if (right != null)
                    {
                        if (right.Value < p.X)
                            right = p.X;
                    }
                    else
                    {
                        right = p.X;
                    }
                    if (top != null)
                    {
                        if (top.Value < p.Y)
                            top = p.Y;
                    }
                    else
                    {
                        top = p.Y;
                    }
                }
                if (alignPart.VerticalProfile != null && alignPart.VerticalProfile.Count > 0)
                {
                    List<SpaceXYZ> pointsZ = alignPart.GetProfilePoints(alignPart.VerticalProfile);
                    foreach (var p in pointsZ)
                    {
                        // Profile points without a height are skipped so they cannot affect the Z
                        // range. Example: heights 210, null and 240 give a Z value of -225.
                        if (p.Z != null)
                        {
                            if (maxZ != null)
                            {
                                if (maxZ.Value < p.Z)
                                    maxZ = p.Z;
                            }
                            else
                            {
                                maxZ = p.Z;
                            }
                            if (minZ != null)
                            {
                                if (minZ.Value > p.Z)
                                    minZ = p.Z;
                            }
                            else
                            {
                                minZ = p.Z;
                            }
                        }
                    }
                }
            }
            double valX = 0;
            double valY = 0;
            double valZ = 0;
            if (left != null && right != null)
                valX = -(right.Value + left.Value) / 2;
            if (top != null && bottom != null)
                valY = -(top.Value + bottom.Value) / 2;
            // Z is set only when at least one profile point carried a height; otherwise it stays 0
            // while X and Y may be set.
            if (maxZ != null && minZ != null)
                valZ = -(maxZ.Value + minZ.Value) / 2;

            return new SpaceXYZ(valX, valY, valZ);
        }

        /// <summary>
        /// Treats every point of every curve alike; heights in the points are not read, so Z is
        /// always 0 here.
        /// </summary>
        private SpaceXYZ ComputeGeomByFence(List<List<RoadDataModel.Common.SpaceXYZ>> curves)
        {
            Nullable<double> top = null;
            Nullable<double> bottom = null;
            Nullable<double> left = null;
            Nullable<double> right = null;
            Nullable<double> minZ = null;
            Nullable<double> maxZ = null;

            foreach (var curve in curves)
            {
                foreach (var p in curve)
                {
                    if (left != null)
                    {
                        if (left.Value > p.X)
                            left = p.X;
                    }
                    else
                    {
                        left = p.X;
                    }
                    if (bottom != null)
                    {
                        if (bottom.Value > p.Y)
                            bottom = p.Y;
                    }
                    else
                    {
                        bottom = p.Y;
                    }
                    if (right != null)
                    {
                        if (right.Value < p.X)
                            right = p.X;
                    }
                    else
                    {
                        right = p.X;
                    }
                    if (top != null)
                    {
                        if (top.Value < p.Y)
                            top = p.Y;
                    }
                    else
                    {
                        top = p.Y;
                    }
                   
                }
            }
            double valX = 0;
            double valY = 0;
            double valZ = 0;
            if (left != null && right != null)
                valX = -(right.Value + left.Value) / 2;
            if (top != null && bottom != null)
                valY = -(top.Value + bottom.Value) / 2;
            if (maxZ != null && minZ != null)
                valZ = -(maxZ.Value + minZ.Value) / 2;

            return new SpaceXYZ(valX, valY, valZ);
        }

        private enum enum_moveCenter { HORIZONTAL, VERTICAL, BOTH, ALL };
    }
}
