/*
 * Builds a bridge's road part from a corridor baseline and region, and has each creatable bridge
 * element create or update itself through its Civil3D host. PrepareRoad gives the baseline,
 * region, profile and corridor name to a CivilRoadBuilder, then copies the builder's errors and
 * warnings into the extension's error list. Create(RoadPart) and Update(RoadPart) only check that
 * a road was given. Create(BBridge) empties CivilBridgeEntity before it runs the elements, and
 * Update(BBridge) does not, so an update keeps whatever the list already holds. Every solid and
 * cross-section builder throws NotSupportedException.
 */
namespace REX.Bridges.Common.Extension.Civil3D
{
    using System;
    using System.Collections.Generic;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.Geometry;
    using RoadDataModel;
    using RoadDataModel.Common;
    using RoadDataModel.Road;
    using REX.Bridges.Common.Bridge;
    using REX.Bridges.Common.CivilSupport;
    using REX.Bridges.Common.Utilities;

    /// <summary>
    /// The Civil 3D factory: builds the road part from a corridor and the bridge's elements as solids of the drawing.
    /// </summary>
    public class BFactoryCivil3D : BFactory
    {
        /// <summary>How a deck's or roadway's cross-section is shaped.</summary>
        public enum DeckType
        {
            None,
            ConstantHeight,
            InconstHeight,
            Flat_UsedOnlySlopeRight
        }

        /// <summary>
        /// Readonly, so every caller shares this one list and changes it in place; it is emptied
        /// only at the start of Create(BBridge).
        /// </summary>
        private readonly List<Entity> _CivilBridgeEntity = new List<Entity>();
        /// <summary>
        /// False until set; this class only stores and returns it.
        /// </summary>
        private bool _MirrorSide;

        public BFactoryCivil3D(BExtension extension)
            : base(extension)
        {
        }

        /// <summary>The entities made for the bridge.</summary>
        public virtual List<Entity> CivilBridgeEntity
        {
            get { return _CivilBridgeEntity; }
        }

        /// <summary>Whether the drawing's left and right are swapped against the road's.</summary>
        public virtual bool MirrorSide
        {
            get { return _MirrorSide; }
            set { _MirrorSide = value; }
        }

        /// <summary>
        /// Read through Extension on each call, so it always gives what the extension holds at that
        /// moment.
        /// </summary>
        public virtual BExtensionCivil3D ExtensionCivil
        {
            get { return Extension.ExtensionCivil; }
        }

        #region Road

        /// <summary>
        /// The road part of the corridor's baseline and region, with the profile as its ground line; the builder's
        /// errors and warnings go to the extension's error list.
        /// </summary>
        public virtual RoadPart PrepareRoad(ExtendedBaseline baseline, ExtendedRegion region, ComboItem topoProfile, string corridorName)
        {
            // The builder fills the two lists while it builds the road, and they are converted
            // only after BuildRoadObject returns.
            CivilRoadBuilder builder = new CivilRoadBuilder();
            List<UserMessage> errors = new List<UserMessage>();
            List<UserMessage> warnings = new List<UserMessage>();
            RoadPart road = builder.BuildRoadObject(ExtensionCivil, baseline, region, topoProfile, errors, warnings, corridorName);
            foreach (UserMessage error in errors)
            {
                // The second argument of Convert is true for errors and false for warnings. Both
                // kinds go into the same Errors list, and that flag is all that separates them.
                Extension.Errors.Add(builder.Convert(error, true));
            }
            foreach (UserMessage warning in warnings)
            {
                Extension.Errors.Add(builder.Convert(warning, false));
            }
            // The road is returned whatever messages were collected, so a caller has to look at
            // Extension.Errors as well as at the returned road.
            return road;
        }

        public override bool Create(RoadPart road)
        {
            // Nothing is drawn for the road here. The result only tells whether PrepareRoad gave a
            // road.
            return road != null;
        }

        public override bool Update(RoadPart road)
        {
            return road != null;
        }

        #endregion

        #region Bridge

        /// <summary>Makes the solids of every element the hosts create.</summary>
        public override bool Create(BBridge bridge)
        {
            // result starts true and each element's outcome is ANDed in with &=, which evaluates
            // its right side every time. One failure makes the whole result false, but every later
            // element is still created. With no creatable element, or none that has a Civil3D
            // host, the result is true.
            bool result = true;
            // Emptied before any element is created, so a new build starts with an empty list.
            CivilBridgeEntity.Clear();
            foreach (BElement element in bridge.GetElements().GetAll().GetCreatable())
            {
                // An element without a Civil3D host is skipped and does not change the result.
                if (element.Civil3D != null)
                {
                    result &= element.Civil3D.Create();
                }
            }
            return result;
        }

        public override bool Update(BBridge bridge)
        {
            // Same AND rule as Create(BBridge): all elements are updated even after one fails.
            // CivilBridgeEntity is not emptied here.
            bool result = true;
            foreach (BElement element in bridge.GetElements().GetAll().GetCreatable())
            {
                if (element.Civil3D != null)
                {
                    result &= element.Civil3D.Update();
                }
            }
            return result;
        }

        #endregion

        #region Solids

        // The Civil 3D stand-in keeps no solid geometry (its Solid3d holds only drawing attributes), so the solids and
        // cross-sections of the elements cannot be modelled: these say so instead of returning empty shapes.

        public virtual Solid3d CreateAbutment(double widthLeft, double widthRight, double bearingWallHeight, double bentDepth, double bentDistance,
            double slopeLeft, double slopeRight, double backWallHeight, double backWallDepth, double backWallSlopeLeft, double backWallSlopeRight,
            double skewAngle, double wingWallAngleLeft, double wingWallAngleRight, double wingWallLength, double wingWallHeight,
            double wingWallOffsetBottom, double wingWallThickness, Vector3d location, double azimuth, bool decks)
        {
            throw NoSolidModelling();
        }

        public virtual Solid3d CreatePier(double widthLeft, double widthRight, double wallHeight, double capHeight, double foundationHeight,
            double depth, double widthLeft1, double widthRight1, double skewAngle, Vector3d location, double azimuth)
        {
            throw NoSolidModelling();
        }

        public virtual Solid3d CreateBearingBasic(double width, double height, double depth, Vector3d location, double azimuth)
        {
            throw NoSolidModelling();
        }

        public virtual Solid3d CreateBearingPedestalBasic(double width1, double width2, double depth1, double depth2,
            double height1, double height2, double height3, double height4, Vector3d location, double azimuth)
        {
            throw NoSolidModelling();
        }

        public virtual Solid3d CreateGirder(double topWidth, double bottomWidth, double centerWidth, double height,
            double topHeight, double topSlopeHeight, double bottomHeight, double bottomSlopeHeight,
            double topOffset, double bottomOffset, Point3d frontEndPoint, Point3d backEndPoint)
        {
            throw NoSolidModelling();
        }

        public virtual Entity CreateCrossSectionForDeck(double distanceLeft, double slopeLeft, double distanceRight, double slopeRight,
            double height, double topOffset, Point3d rotations, Vector3d alignmentPoint, DeckType deckType)
        {
            throw NoSolidModelling();
        }

        public virtual Entity CreateCrossSectionForRoadway(double offsetLeft, double slopeLeft, double offsetRight, double slopeRight,
            double height, double topOffset, Point3d rotations, Vector3d alignmentPoint, DeckType deckType)
        {
            throw NoSolidModelling();
        }

        public virtual Entity CreateCrossSectionForBarrier(double width, double height, double horizontalOffset, double verticalOffset,
            double slope, double angle, Vector3d alignmentNormal, Point3d rotations, bool direction)
        {
            throw NoSolidModelling();
        }

        public virtual Entity CreateCrossSectionForHaunch(double width, double height, double position, double angle, double bottomAngle,
            double topOffset, double sideOffset, Point3d rotations, Vector3d alignmentPoint)
        {
            throw NoSolidModelling();
        }

        public virtual Solid3d SolidFromCrossSection(List<Entity> crossSections)
        {
            throw NoSolidModelling();
        }

        /// <summary>
        /// Returns the exception instead of throwing it. Each caller writes "throw
        /// NoSolidModelling()", so the compiler sees those methods end there and needs no return
        /// value in them.
        /// </summary>
        private static NotSupportedException NoSolidModelling()
        {
            return new NotSupportedException("The Civil 3D stand-in does no solid modelling.");
        }

        #endregion
    }
}
