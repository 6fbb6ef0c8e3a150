/*
 * Holds a plain mutable value type that groups one segment's start and end offsets, index, origin
 * point, width, depth, rotation and shape toggle, and a static class of string constants that all
 * begin with RBCR_ATT_. Neither type has any behaviour: other code fills and reads the struct
 * field by field, and uses the constants so the key literals are written in one place.
 */
using Autodesk.Revit.DB;
using BarGeometry;
using AttributeNames;
using System;

namespace BarGeometry
{
	/// <summary>
	/// Being a struct, it is copied on assignment, so changing a copy taken from a collection
	/// leaves the stored item unchanged; a default instance has zero numbers, Index 0 and a default
	/// Shape.
	/// </summary>
	internal struct BarSegmentData
	{
		public double StartOffset;

		public double EndOffset;

		public int Index;

		/// <summary>
		/// XYZ is a Revit reference type, so Origin is null in a default instance and must be set
		/// before use.
		/// </summary>
		public XYZ Origin;

		public double Width;

		public double Depth;

		public double Rotation;

		public App.Toggles.ToggleState Shape;
	}
}
namespace AttributeNames
{
	/// <summary>
	/// Every value here is distinct, so no two keys collide, and callers receive the key text
	/// rather than the member name, e.g. Element gives RBCR_ATT_ELEMENT.
	/// </summary>
	internal static class AttributeKeys
	{
		/// <summary>
		/// Because these are const, the compiler copies the literal into each use site, so a
		/// changed value takes effect only where the code is rebuilt.
		/// </summary>
		internal const string PositionMultiplier = "RBCR_ATT_POSITIONMULTIPLIER";
		internal const string BoundarySegment = "RBCR_ATT_BOUNDARYSEGMENT";
		internal const string BarGenerator = "RBCR_ATT_BAR_GEN";
		internal const string ShapeGenerator = "RBCR_ATT_SHAPE_GEN";
		internal const string BarDefaultParameters = "RBCR_ATT_BAR_DEFPARAM";
		internal const string BoundaryPoint = "RBCR_ATT_BOUNDARYPOINT";
		internal const string Reshape = "RBCR_ATT_RESHAPE";
		internal const string Vector = "RBCR_ATT_VECTOR";
		internal const string ShapeViewVector = "RBCR_ATT_SHAPE_VIEWVECTOR";
		internal const string EntityRepresentation = "RBCR_ATT_ENTITY_REPREZENTATION";
		internal const string Point = "RBCR_ATT_POINT";
		internal const string DistributionZone = "RBCR_ATT_DISTR_ZONE";
		internal const string Zone = "RBCR_ATT_ZONE";
		internal const string Cover = "RBCR_ATT_COVER";
		internal const string HardPointer = "RBCR_ATT_HARDPOINTER";
		internal const string SoftPointer = "RBCR_ATT_SOFTPOINTER";
		internal const string BarTrace = "RBCR_ATT_BARTRACE";
		internal const string BarDescription = "RBCR_ATT_BARDESC";
		internal const string DescriptionPolarCoord = "RBCR_ATT_DESCPOLARCOORD";
		internal const string Segment = "RBCR_ATT_SEGMENT";
		internal const string BarTranslationData = "RBCR_ATT_BAR_TRANDATA";
		internal const string BarSpace = "RBCR_ATT_BAR_SPACE";
		internal const string PositionData = "RBCR_ATT_POS_DATA";
		internal const string Type = "RBCR_ATT_TYPE";
		internal const string Direction = "RBCR_ATT_DIRECTION";
		internal const string AbstractGeometry = "RBCR_ATT_ABSTRACT_GEOMETRY";
		internal const string AbstractGeometryPoints = "RBCR_ATT_AG_POINTS";
		internal const string ShowLine = "RBCR_ATT_SHOWLINE";
		internal const string TableDrawList = "RBCR_ATT_TABLEDRAW_LIST";
		internal const string TableDrawPoint = "RBCR_ATT_TABLEDRAW_POINT";
		internal const string TableDrawBasePoint = "RBCR_ATT_TABLEDRAW_BASEPOINT";
		internal const string TableDrawCoord = "RBCR_ATT_TABLEDRAW_COORD";
		internal const string TableDrawObjectIds = "RBCR_ATT_TABLEDRAW_OBJIDS";
		internal const string HaveDescription = "RBCR_ATT_HAVEDESC";
		internal const string TableTPoint = "RBCR_ATT_TABLETPOINT";
		internal const string SegmentDescriptionJigCoord = "RBCR_ATT_SEGMENT_DESCRIPTION_JIGCOORD";
		internal const string DescriptionPoint = "RBCR_ATT_DESCRIPTIONPOINT";
		internal const string EntityRepresentationDefault = "RBCR_ATT_ENTITY_REPREZENTATION_DEFAULT";
		internal const string Element = "RBCR_ATT_ELEMENT";
		internal const string ShapeSegment = "RBCR_ATT_SHAPE_SEGMENT";
		internal const string Lcs = "RBCR_ATT_LCS";
		internal const string RealGeometry = "RBCR_ATT_REAL_GEOMETRY";
		internal const string RealGeometrySegment = "RBCR_ATT_RG_SEGMENT";
		internal const string Column = "RBCR_ATT_COLUMN";
		internal const string Beam = "RBCR_ATT_BEAM";
	}
}
