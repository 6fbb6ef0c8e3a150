/*
 * Holds section queries and a per-span reinforcement result set for a beam design. SectionData
 * derives web depth and span figures from the owning beam's span geometry and concrete settings.
 * It also compares two sections field by field, using a dimension tolerance for lengths.
 * BeamResultSet keeps parallel per-slot arrays whose meaning depends on each slot's bar kind:
 * Setup sizes and defaults them, Reset clamps the scalars into limits taken from the geometry
 * extents, and the getters and setters send each value to the array its kind uses. Serialize and
 * Deserialize share one field order, and UpdateLengths recomputes the lengths of custom bars from
 * spans, supports and bar diameters.
 */
using DesignModes;
using System;
using System.Collections.Generic;
using System.IO;
using REINFTYPE = BarKinds.BarKind;
namespace BeamDesign
{
internal partial class BeamDesignData: REX.Common.REXData
{
public partial class SectionData : IBeamModel
{
/// <summary>
/// Beam height minus the middle spacing taken once at top and once at bottom, floored at zero. For
/// example, with a height of 500 and a spacing of 40 this gives 420; with a spacing of 300 it gives
/// 0 instead of -100.
/// </summary>
public double ClearWebDepth() {
double depth = beamData.SpanGeometry.GeomHBeam - 2 * beamData.Concrete.MiddleSpacing;
if(depth < 0) {
depth = 0;
}
return depth;
}
/// <summary>
/// Uses the same formula and zero floor as ClearWebDepth.
/// </summary>
public double NetWebDepth() {
double depth = beamData.SpanGeometry.GeomHBeam - 2 * beamData.Concrete.MiddleSpacing;
if(depth < 0) {
depth = 0;
}
return depth;
}
public double EffectiveDepth() {
return beamData.Concrete.GetMinMiddleSpacing();
}
public double MinimumClearance() {
return 0;
}
public double ExtraClearance() {
return 0;
}
public int LegCount()
{
return 2;
}
public int SpanCount()
{
// A null span geometry counts as zero spans rather than throwing.
if(null != beamData.SpanGeometry) {
return(beamData.SpanGeometry.GeomNumberSpan);
}
return 0;
}
/// <summary>
/// Returns the smallest span length, or 0 when there are no spans. For spans 5, 3 and 4, the first
/// seeds minLength at 5 and the second lowers it to 3.
/// </summary>
public double MinSpanLength()
{
double minLength = 0;
for(int i = 0; i < beamData.SpanGeometry.GeomNumberSpan; i++) {
double span = beamData.SpanGeometry.GeomSpan[i];
// The first span seeds the minimum, so the starting value of 0 never wins against real spans.
if(i == 0) {
minLength = span;
} else
if(span < minLength) {
minLength = span;
}
}
return minLength;
}
public static bool operator == (SectionData left, SectionData right) {
// Field checks run only when both sides are non-null; the object casts stop the comparison from
// calling this operator again.
if((object)left != null && (object)right != null) {
if(left.Position != right.Position) {
return false;
}
if(left.BottomBarCount != right.BottomBarCount) {
return false;
}
if(left.Kind != right.Kind) {
return false;
}
if(left.Level != right.Level) {
return false;
}
if(left.Name != right.Name) {
return false;
}
if(left.Material != right.Material) {
return false;
}
if(left.BottomMaterial != right.BottomMaterial) {
return false;
}
if(left.Label != right.Label) {
return false;
}
if(left.Index != right.Index) {
return false;
}
if(left.Order != right.Order) {
return false;
}
if(left.Count != right.Count) {
return false;
}
// Length fields match within DimensionTolerance, while the counts, identifiers and flags above
// must match exactly.
if(Math.Abs(left.TopStartOffset - right.TopStartOffset) > DimensionTolerance) {
return false;
}
if(Math.Abs(left.Depth - right.Depth) > DimensionTolerance) {
return false;
}
if(left.HasStirrups != right.HasStirrups) {
return false;
}
if(Math.Abs(left.BottomStartOffset - right.BottomStartOffset) > DimensionTolerance) {
return false;
}
if(Math.Abs(left.BottomEndOffset - right.BottomEndOffset) > DimensionTolerance) {
return false;
}
if(Math.Abs(left.SpacingOffset - right.SpacingOffset) > DimensionTolerance) {
return false;
}
}
// If both sides are null, neither branch returns, so the result is true. If exactly one side is
// null, the result is false.
if((object)left != null && (object)right == null) {
return false;
}
if((object)right != null && (object)left == null) {
return false;
}
return true;
}
/// <summary>
/// Defined as the negation of ==, so the two operators always agree.
/// </summary>
public static bool operator != (SectionData left, SectionData right) {
if(left == right) {
return false;
}
return true;
}
}
public partial class BeamResultSet : IBeamModel
{
/// <summary>
/// Parallel per-slot arrays, all allocated with one length by Setup or Deserialize and indexed by
/// the same slot number. Some slots change meaning with Kinds: PrimaryArea and Ratios swap roles,
/// and Flanges stands in for Depths when a slot is not OneSided.
/// </summary>
public int [] BarNumbers;
public int StartSpan;
public REINFTYPE [] Kinds;
public double [] PrimaryArea;
public double [] Ratios;
public double [] ExtraArea;
public double [] Flanges;
public double [] Pitch;
public double [] Depths;
public double [] Offsets;
public double [] BottomCoords;
public String [] BarNames;
public double StartDepth;
public double MidDepth;
public double EndDepth;
public double CoverAdjust;
public bool IsContinuous;
public bool IsCantilever;
// The stirrup distribution's distances from and to the support edges (the stirrup page reads and writes them).
public double DistanceOnLeftEdgeSupport;
public double DistanceOnRightEdgeSupport;
public double DistanceToLeftEdgeSupport;
public double DistanceToRightEdgeSupport;
public const string MultiplyOperator="*";
public const string AddOperator="+";
/// <summary>
/// Absolute tolerance used by == for the scalar and per-slot numeric fields.
/// </summary>
private const double ValueTolerance = 1e-05;
private BeamDesignData owner;
/// <summary>
/// Starts with one slot of defaults. The owner supplies the geometry and unit factor that Reset and
/// the limit methods read.
/// </summary>
public BeamResultSet(BeamDesignData Data)
{
Setup(1);
owner = Data;
}
/// <summary>
/// copy constructor
/// </summary>
public BeamResultSet(BeamResultSet source)
{
Setup(source.SpanCount());
owner = source.owner;
source.CopyTo(this);
}
public void CopyTo(BeamResultSet a) {
// Copies as many slots as the target can hold, capped by this set's own count.
CopyRange(a, a.SpanCount());
}
public void CopyRange(BeamResultSet a, int n) //Copy the class member values
{
// The copy count is the smallest of n and both sets' span counts, so neither array is overrun. The
// scalar fields below are copied even when that count is 0.
int i = Math.Min(n, Math.Min(a.SpanCount(), SpanCount()));
for(int j = 0;j < i;j++) {
a.BarNumbers[j] = BarNumbers[j];
a.Kinds[j] = Kinds[j];
a.PrimaryArea[j] = PrimaryArea[j];
a.Ratios[j] = Ratios[j];
a.ExtraArea[j] = ExtraArea[j];
a.Flanges[j] = Flanges[j];
a.Pitch[j] = Pitch[j];
a.Offsets[j] = Offsets[j];
a.BottomCoords[j] = BottomCoords[j];
a.Depths[j] = Depths[j];
a.BarNames[j] = BarNames[j];
}
a.StartSpan = StartSpan;
a.StartDepth = StartDepth;
a.MidDepth = MidDepth;
a.EndDepth = EndDepth;
a.CoverAdjust = CoverAdjust;
a.IsContinuous = IsContinuous;
a.IsCantilever = IsCantilever;
a.DistanceOnLeftEdgeSupport = DistanceOnLeftEdgeSupport;
a.DistanceOnRightEdgeSupport = DistanceOnRightEdgeSupport;
a.DistanceToLeftEdgeSupport = DistanceToLeftEdgeSupport;
a.DistanceToRightEdgeSupport = DistanceToRightEdgeSupport;
}
/// <summary>
/// Replaces every array with new ones of length b, then sets the defaults: OneSided kind, zero
/// values and empty names.
/// </summary>
public void Setup(int b) //Initial the class member values
{
BarNumbers = new int [b];
Kinds = new REINFTYPE [b];
PrimaryArea = new double [b];
Ratios = new double [b];
ExtraArea = new double [b];
Flanges = new double [b];
Pitch = new double [b];
Offsets = new double [b];
BottomCoords = new double [b];
Depths = new double [b];
BarNames = new String [b];
for(int i = 0;i < b;i++) {
BarNumbers[i] = 0;
Kinds[i] = REINFTYPE.OneSided;
PrimaryArea[i] = 0;
Ratios[i] = 0;
ExtraArea[i] = 0;
Flanges[i] = 0;
Pitch[i] = 0;
Offsets[i] = 0;
BottomCoords[i] = 0;
Depths[i] = 0;
BarNames[i] = "";
}
StartSpan = 1;
// A start and end depth of -1 lies below MinStartDepth and MinEndDepth, which are 0, so a later
// Reset replaces each with a third of the extent.
StartDepth = -1;
MidDepth = 0;
EndDepth = -1;
CoverAdjust = 0;
IsContinuous = false;
IsCantilever = false;
}
/// <summary>
/// Pulls the scalars back inside the current geometry limits, then validates each slot. Run it
/// after the geometry changes so that stored depths still fit.
/// </summary>
public void Reset()
{
double minX;
double minY;
double width;
double height;
ReadGeometryExtents(out minX, out minY, out width, out height);
int count = SpanCount();
// A slot count outside 1 to GeomNumberSpan falls back to a single slot to validate.
if(count < 1 || count > owner.SpanGeometry.GeomNumberSpan) {
count = 1;
}
if(StartSpan < 1 || StartSpan > owner.SpanGeometry.GeomNumberSpan) {
StartSpan = 1;
}
// MidDepth is clamped into the range from MinWidth to MaxWidth. For a width of 250 and a unit
// factor of 10, that range is 10 to 250.
if(MidDepth < MinWidth()) {
MidDepth = MinWidth();
}
if(MidDepth > MaxWidth()) {
MidDepth = MaxWidth();
}
if(CoverAdjust < MinHeight()) {
CoverAdjust = MinHeight();
}
if(CoverAdjust > MaxHeight()) {
CoverAdjust = MaxHeight();
}
// An out-of-range start depth is reset to a third of the width rather than clamped. A width of 300
// gives 100, including the -1 that Setup leaves.
if(StartDepth < MinStartDepth() || StartDepth > NetWidth()) {
StartDepth = width / 3;
}
if(EndDepth < MinEndDepth() || EndDepth > NetHeight()) {
EndDepth = height / 3;
}
for(int i = 0;i < count;i++) {
ValidateSpan(i);
}
}
/// <summary>
/// Writes the scalars, then the slot count, then per slot an int, the kind as an int, eight doubles
/// and the name. Deserialize must read them in exactly this order.
/// </summary>
public void Serialize(System.IO.BinaryWriter a)
{ //Save the class member values
a.Write(StartSpan);
a.Write(StartDepth);
a.Write(MidDepth);
a.Write(EndDepth);
a.Write(CoverAdjust);
a.Write(IsContinuous);
a.Write(IsCantilever);
a.Write(SpanCount());
for(int i = 0;i < SpanCount();i++)
{
a.Write(BarNumbers[i]);
a.Write((int)Kinds[i]);
a.Write(PrimaryArea[i]);
a.Write(Ratios[i]);
a.Write(ExtraArea[i]);
a.Write(Flanges[i]);
a.Write(Pitch[i]);
a.Write(Depths[i]);
a.Write(Offsets[i]);
a.Write(BottomCoords[i]);
a.Write(BarNames[i]);
}
}
public void Deserialize(
System.IO.BinaryReader a)
{
StartSpan = a.ReadInt32();
// Each stored length is multiplied by LegacyLengthScale as it is read back.
StartDepth = a.ReadDouble() * LegacyLengthScale;
MidDepth = a.ReadDouble() * LegacyLengthScale;
EndDepth = a.ReadDouble() * LegacyLengthScale;
CoverAdjust = a.ReadDouble() * LegacyLengthScale;
IsContinuous = a.ReadBoolean();
IsCantilever = a.ReadBoolean();
// The arrays are reallocated at the stored count, replacing any that Setup created earlier.
int b = a.ReadInt32();
BarNumbers = new int [b];
Kinds = new REINFTYPE [b];
PrimaryArea = new double [b];
Ratios = new double [b];
ExtraArea = new double [b];
Flanges = new double [b];
Pitch = new double [b];
Depths = new double [b];
Offsets = new double [b];
BottomCoords = new double [b];
BarNames = new String [b];
for(int i = 0;i < SpanCount();i++) {
BarNumbers[i] = a.ReadInt32();
Kinds[i] = (REINFTYPE)a.ReadInt32();
PrimaryArea[i] = a.ReadDouble() * LegacyLengthScale;
Ratios[i] = a.ReadDouble() * LegacyLengthScale;
ExtraArea[i] = a.ReadDouble() * LegacyLengthScale;
Flanges[i] = a.ReadDouble() * LegacyLengthScale;
Pitch[i] = a.ReadDouble() * LegacyLengthScale;
Depths[i] = a.ReadDouble() * LegacyLengthScale;
Offsets[i] = a.ReadDouble() * LegacyLengthScale;
BottomCoords[i] = a.ReadDouble() * LegacyLengthScale;
// Bar names are present only from file version 11 on. Older data leaves an empty name so the
// reader stays aligned with the stream.
if(FileVersion >= 11) {
BarNames[i] = a.ReadString();
} else {
BarNames[i] = "";
}
}
}
/// <summary>
/// Getters return 0 or an empty name for a slot index at or beyond SpanCount. This one reads
/// PrimaryArea for OneSided slots and Ratios for every other kind.
/// </summary>
public double GetPrimaryArea(int i) {
if(i < SpanCount()) {
if(Kinds[i] == REINFTYPE.OneSided)
{
return PrimaryArea[i];
}else {
return Ratios[i];
}
}
return 0;
}
/// <summary>
/// For kinds other than OneSided, the PrimaryArea array holds this special area, while the primary
/// value lives in Ratios.
/// </summary>
public double GetSpecialArea(
int i)
{
if((i < SpanCount()) && (Kinds[i] != REINFTYPE.OneSided)) {
return PrimaryArea[i];
}
return 0;
}
public double GetExtraArea(
int i)
{
if((i < SpanCount()) && (Kinds[i] == REINFTYPE.TwoSided)) {
return ExtraArea[i];
}
return 0;
}
/// <summary>
/// A OneSided slot reports Depths; any other kind reports Flanges, which SetSpacing writes.
/// </summary>
public double GetDepth(
int i)
{
if(i < SpanCount()) {
if(Kinds[i] == REINFTYPE.OneSided) {
return Depths[i];
}else {
return Flanges[i];
}
}
return 0;
}
/// <summary>
/// Both branches return Depths, so any kind other than OneSided gets the same value.
/// </summary>
public double GetNetDepth(int i) {
if((i < SpanCount()) && (Kinds[i] != REINFTYPE.OneSided)) {
if(Kinds[i] == REINFTYPE.Anchored) {
return Depths[i];
}else {
return Depths[i];
}
}
return 0;
}
public double GetPitch(int i)
{
if((i < SpanCount()) && (Kinds[i] == REINFTYPE.TwoSided)) {
return Pitch[i];
}
return 0;
}
/// <summary>
/// OneSided subtracts both offset and length: a depth of 500, an offset of 40 and a length of 60
/// give 400. Other kinds subtract only the offset from Flanges.
/// </summary>
public double GetClearDepth(
int i)
{
if(i < SpanCount()) {
if(Kinds[i] == REINFTYPE.OneSided) {
return Depths[i] - Offsets[i] - BottomCoords[i];
}else {
return Flanges[i] - Offsets[i];
}
}
return 0;
}
/// <summary>
/// Only the Anchored kind takes the length off the depth; the other kinds that are not OneSided
/// return Depths unchanged.
/// </summary>
public double GetAnchoredDepth(int i) {
if((i < SpanCount()) && (Kinds[i] != REINFTYPE.OneSided)) {
if(Kinds[i] == REINFTYPE.Anchored) {
return Depths[i] - BottomCoords[i];
}else {
return Depths[i];
}
}
return 0;
}
public double GetAdjustedPitch(int i)
{
if((i < SpanCount()) && (Kinds[i] == REINFTYPE.TwoSided)) {
return Pitch[i] - BottomCoords[i];
}
return 0;
}
public double GetOffset(
int i)
{
if(i < SpanCount()) {
return Offsets[i];
}
return 0;
}
public double GetLength(
int i)
{
if(i < SpanCount()) {
return BottomCoords[i];
}
return 0;
}
public string GetBarName(
int i)
{
if(i < SpanCount()) {
return BarNames[i];
}
return "";
}
/// <summary>
/// Setters silently ignore indexes beyond SpanCount and kinds that do not use the field. Changing
/// Kinds later makes existing values be read from a different array.
/// </summary>
public void SetPrimaryArea(int i, double value) {
if(i < SpanCount()) {
if(Kinds[i] == REINFTYPE.OneSided) {
PrimaryArea[i] = value;
} else {
Ratios[i] = value;
}
}
}
public void SetSpecialArea(int i, double value) {
if((i < SpanCount()) && (Kinds[i] != REINFTYPE.OneSided)) {
PrimaryArea[i] = value;
}
}
public void SetExtraArea(int i, double value) {
if((i < SpanCount()) && (Kinds[i] == REINFTYPE.TwoSided)) {
ExtraArea[i] = value;
}
}
public void SetSpacing(int i, double value) {
if((i < SpanCount()) && (Kinds[i] != REINFTYPE.OneSided)) {
Flanges[i] = value;
}
}
public void ValidateKind(int i, double value) {
if(i < SpanCount()) {
if(Kinds[i] == REINFTYPE.OneSided) {
}
}
}
public void SetPitch(int i, double value) {
if((i < SpanCount()) && (Kinds[i] == REINFTYPE.TwoSided)) {
Pitch[i] = value;
}
}
public void SetOffset(int i, double value) {
if(i < SpanCount()) {
Offsets[i] = value;
}
}
public void SetLength(int i, double value) {
if(i < SpanCount()) {
BottomCoords[i] = value;
}
}
public void SetBarName(int i, string name) {
if(i < SpanCount()) {
BarNames[i] = name;
}
}
/// <summary>
/// Width minus the unit factor on each side, floored at zero. A width of 300 with a factor of 10
/// gives 280. This is the upper bound Reset uses for StartDepth.
/// </summary>
public double NetWidth()
{
double minX;
double minY;
double width;
double height;
ReadGeometryExtents(out minX, out minY, out width, out height);
double netWidth = width - 2 * owner.DefaultUnitFactor;
if(netWidth < 0) {
netWidth = 0;
}
return netWidth;
}
public double NetHeight()
{
double minX;
double minY;
double width;
double height;
ReadGeometryExtents(out minX, out minY, out width, out height);
double netHeight = height - 2 * owner.DefaultUnitFactor;
if(netHeight < 0) {
netHeight = 0;
}
return netHeight;
}
/// <summary>
/// The width is raised to at least the unit factor. Both branches of the following test return
/// maxWidth's value.
/// </summary>
public double MaxWidth()
{
double minX;
double minY;
double width;
double height;
ReadGeometryExtents(out minX, out minY, out width, out height);
double maxWidth = width;
if(maxWidth < owner.DefaultUnitFactor) {
maxWidth = owner.DefaultUnitFactor;
}
if(maxWidth != 0) {
return maxWidth;
}
return 0;
}
public double MaxHeight()
{
double minX;
double minY;
double width;
double height;
ReadGeometryExtents(out minX, out minY, out width, out height);
double maxHeight = height;
if(maxHeight < owner.DefaultUnitFactor) {
maxHeight = owner.DefaultUnitFactor;
}
if(maxHeight != 0) {
return maxHeight;
}
return 0;
}
public double MinStartDepth()
{
return 0;
}
public double MinEndDepth()
{
return 0;
}
/// <summary>
/// The lower limit is the unit factor unless MaxWidth is zero, which can only happen when the unit
/// factor is also zero.
/// </summary>
public double MinWidth()
{
if(MaxWidth() != 0) {
return owner.DefaultUnitFactor;
}
return 0;
}
public double MinHeight() {
if(MaxHeight() != 0) {
return owner.DefaultUnitFactor;
}
return 0;
}
/// <summary>
/// Each span query reads all segment lengths and keeps one value. Depth and width are floored at
/// one unit factor, and the covers below at two.
/// </summary>
public double GetSpanDepth(int i)
{
double left= 0;
double right= 0;
double side= 0;
double top= 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(depth < owner.DefaultUnitFactor) {
depth = owner.DefaultUnitFactor;
}
return depth;
}
public double GetSpanWidth(int i)
{
double left= 0;
double right= 0;
double side= 0;
double top= 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(width < owner.DefaultUnitFactor)
{
width = owner.DefaultUnitFactor;
}
return width;
}
public double GetTopCover(
int i)
{
double left = 0;
double right = 0;
double side = 0;
double top = 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(top < owner.DefaultUnitFactor *
2)
{
top = owner.DefaultUnitFactor * 2;
}
return top;
}
public double GetBottomCover(int i)
{
double left = 0;
double right = 0;
double side = 0;
double top = 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(bottom < owner.DefaultUnitFactor *
2)
{
bottom = owner.DefaultUnitFactor * 2;
}
return bottom;
}
public double GetLeftCover(
int i)
{
double left = 0;
double right = 0;
double side = 0;
double top = 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(left < owner.DefaultUnitFactor *2)
{
left = owner.DefaultUnitFactor * 2;
}
return left;
}
public double GetRightCover(
int i)
{
double left = 0;
double right = 0;
double side = 0;
double top = 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(right < owner.DefaultUnitFactor * 2) {
right = owner.DefaultUnitFactor * 2;
}
return right;
}
public double GetSideCover(
int i)
{
double left = 0;
double right = 0;
double side = 0;
double top = 0;
double bottom = 0;
double depth = 0;
double width = 0;
GetSegmentLengths(i, out left, out right, out side, out top, out bottom, out depth, out width);
if(side < owner.DefaultUnitFactor * 2) {
side = owner.DefaultUnitFactor * 2;
}
return side;
}
public double GetHookLength(
int i)
{
return 0;
}
public double GetBendRadius(
int i)
{
return 0;
}
public double GetMinSpacing(
int i)
{
// These limits do not depend on the slot; each one is twice the unit factor.
return 2 * owner.DefaultUnitFactor;
}
public double GetMaxSpacing(
int i)
{
return 2 * owner.DefaultUnitFactor;
}
public double GetMinPitch(
int i)
{
return 2 * owner.DefaultUnitFactor;
}
public double GetMinAnchorLength(
int i)
{
return 2 * owner.DefaultUnitFactor;
}
public double GetMinOffset(
int i)
{
return 2 * owner.DefaultUnitFactor;
}
/// <summary>
/// Recomputes BottomCoords only for Custom slots; other kinds keep their stored length.
/// </summary>
public void UpdateLengths() {
for(int i = 0;i < SpanCount();i++) {
if(Kinds[i] == REINFTYPE.Custom) {
List < int > span;
List < double > add;
double l;
// Only the third parsed output, l, is used below; the span and add lists are discarded.
owner.ResultSet.TryParseWeightedTerms(GetBarName(i), out span, out add, out l);
double length;
DesignModes.DesignMode mode = owner.Concrete.LayoutKind;
if(mode == DesignMode.Default1 || mode == DesignMode.Default2) {
// With a span of 6000, an offset of 50, l of 100, supports of 300 and 400, and a bar diameter of
// 16, this gives 6000-50-100-150-200-16 = 5484. GeomSupp needs an entry at i+1, one more than the
// spans. Offsets are read from owner.ResultSet, not from this instance.
length = owner.SpanGeometry.GeomSpan[i] - owner.ResultSet.Offsets[i] - l - 0.5 * owner.SpanGeometry.GeomSupp[i] - 0.5 * owner.SpanGeometry.GeomSupp[i + 1] - owner.Concrete.SpanBarSet.GetDiameter();
}else {
length = owner.SpanGeometry.GeomSpan[i] - owner.ResultSet.Offsets[i] - l - 0.5 * owner.SpanGeometry.GeomSupp[i] - 0.5 * owner.SpanGeometry.GeomSupp[i + 1];
}
bool locked = owner.Concrete.IsLocked;
bool secondLayer = owner.Concrete.HasSecondLayer;
// A locked layout without a second layer also loses half the sum of the end and span bar
// diameters. With diameters of 20 and 16, the 5484 above becomes 5466.
if(locked && !secondLayer) {
length -= 0.5 * (owner.Concrete.EndBarSet.GetDiameter() + owner.Concrete.SpanBarSet.GetDiameter());
}
BottomCoords[i] = length;
}
}
}
/// <summary>
/// Both null compares equal and one null compares unequal; field checks run only when both are
/// present. Kinds and BarNames must match exactly, while the numeric fields use ValueTolerance.
/// </summary>
public static bool operator == (BeamResultSet left, BeamResultSet right) {
if((object)left != null && (object)right != null) {
if(left.IsContinuous != right.IsContinuous) {
return false;
}
if(left.IsCantilever != right.IsCantilever) {
return false;
}
if(Math.Abs(left.StartSpan - right.StartSpan) >
ValueTolerance)
{
return false;
}
if(Math.Abs(left.StartDepth - right.StartDepth) >
ValueTolerance)
{
return false;
}
if(Math.Abs(left.EndDepth - right.EndDepth) >
ValueTolerance)
{
return false;
}
if(Math.Abs(left.MidDepth - right.MidDepth) >
ValueTolerance)
{
return false;
}
if(Math.Abs(left.CoverAdjust - right.CoverAdjust) >
ValueTolerance)
{
return false;
}
// The slot comparison runs only when both PrimaryArea arrays have the same length, and it indexes
// the other arrays by that length.
if(left.PrimaryArea.Length == right.PrimaryArea.Length) {
for(int i = 0;i < left.PrimaryArea.Length;i++)
{
if(Math.Abs(left.BarNumbers[i] - right.BarNumbers[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.PrimaryArea[i] - right.PrimaryArea[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.Ratios[i] - right.Ratios[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.ExtraArea[i] - right.ExtraArea[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.Flanges[i] - right.Flanges[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.Pitch[i] - right.Pitch[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.Offsets[i] - right.Offsets[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.BottomCoords[i] - right.BottomCoords[i]) > ValueTolerance) {
return false;
}
if(Math.Abs(left.Depths[i] - right.Depths[i]) > ValueTolerance) {
return false;
}
if(left.Kinds[i] != right.Kinds[i]) {
return false;
}
if(left.BarNames[i] != right.BarNames[i]) {
return false;
}
}
}
}
if((object)left != null && (object)right == null) {
return false;
}
if((object)right != null && (object)left == null) {
return false;
}
return true;
}
/// <summary>
/// The negation of ==, so the two operators always agree.
/// </summary>
public static bool operator != (BeamResultSet left, BeamResultSet right) {
if(left == right) {
return false;
}
return true;
}
}
}
}
