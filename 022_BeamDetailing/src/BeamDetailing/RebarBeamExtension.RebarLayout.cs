/*
 * Fills bar layout parameters, shrinkage settings and the shared steel and bar tables from a beam
 * reinforcement extension's beam data. Each fill method looks up a bar type, a hook type (the same
 * one for both ends), a style and a display name for each bar layer. It passes these to
 * FindOrAddBar or FindOrAddRecord, stores the returned integer id in BarParameters, and fills
 * offset arrays per span, per zone and per auxiliary support. Every call passes steel and bars by
 * reference, so the stored ids are only meaningful against the bars array that the same call
 * sequence built. RebuildRebarLists reassigns the bar ids in existing hook and placement lists
 * against those same tables.
 */
using System;
using System.Collections.Generic;
using BarItems;
using BarModels;
using BarTypes;
using HookModels;
using NamedItems;
using RebarHooks;
using RebarMaterials;
using ShrinkageModels;
namespace BeamDetailing
{
    using PlacementModels;
    using REX.Common;
    using Autodesk.Revit.DB.Structure;
    using Rcad.Common;
    using BeamReinforcement;
    internal partial class RebarBeamExtension:REXExtensionObject,ExtensionCommands.IRebarExtension{
    /// <summary>
    /// Builds the bottom, top, zone and auxiliary layers from resolved bar and hook types. The
    /// shear data supplies the two main layers. SpanData supplies the support and span zones, and
    /// AuxSpanData supplies one extra zone per support.
    /// </summary>
    private void FillRebarLayout(ref BarParameters parameters,ref BarLists.SteelParameters steel,ref RCAD_DB_Bar[]bars,BeamReinforcementExtension extension){
    var transverse=extension.GetBeamData().Concrete;
    var shear=extension.GetBeamData().Shear;
    var spanData=extension.GetBeamData().SpanData;
    var auxSpanData=extension.GetBeamData().AuxSpanData;
    var geometry=extension.GetBeamData().SpanGeometry;
    BarLookup.GetBarType(transverse.SpanBarSet);
    var barType=BarLookup.GetBarType(shear.BottomBarItem);
    var endHook=BarLookup.GetHookType(shear.StirrupSection,RebarStyle.Standard);
    // Start and end hooks are the same object, so both bar ends get the hook from StirrupSection,
    // and the style comes from that hook.
    var startHook=endHook;
    var style=BarLookup.GetStyle(startHook);
    if(startHook==null)
    style=BarLookup.GetStyle(endHook);
    var entry=shear.BottomBarInfo.GetEntry();
    // With no entry the bar is registered under an empty name.
    var name=entry!=null?entry.GetName():"";
    // Splitting needs stirrups and more than one span. A single-span beam therefore always takes
    // the one-element branch below.
    parameters.SplitBySpan=shear.HasStirrups&&geometry.GeomNumberSpan>1;
    parameters.LayerOrder=shear.Order;
    // One id serves every span. Splitting only varies the offsets, never the bar.
    var bottomBarId=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    if(parameters.SplitBySpan){
    parameters.BottomBarIds=new int[geometry.GeomNumberSpan];
    parameters.BottomStartOffsets=new double[geometry.GeomNumberSpan];
    parameters.BottomEndOffsets=new double[geometry.GeomNumberSpan];
    // With 3 spans, the start offsets come out as {TopStartOffset, SpacingOffset, SpacingOffset}
    // and the end offsets as {SpacingOffset, SpacingOffset, Depth]. Only the outer ends of the
    // beam use the special values.
    for(int span=0;span<geometry.GeomNumberSpan;span++){
    parameters.BottomBarIds[span]=bottomBarId;
    if(span==0){
    parameters.BottomStartOffsets[span]=shear.TopStartOffset;
    }else{
    parameters.BottomStartOffsets[span]=shear.SpacingOffset;
    }
    if(span==geometry.GeomNumberSpan-1){
    parameters.BottomEndOffsets[span]=shear.Depth;
    }else{
    parameters.BottomEndOffsets[span]=shear.SpacingOffset;
    }
    }
    }else{
    // An unsplit layer uses the same outer values as the first and last span of the split case, on
    // a single entry.
    parameters.BottomBarIds=new int[]{bottomBarId};
    parameters.BottomStartOffsets=new double[]{shear.TopStartOffset};
    parameters.BottomEndOffsets=new double[]{shear.Depth};
    }
    barType=BarLookup.GetBarType(shear.TopBarItem);
    endHook=BarLookup.GetHookType(shear.TopSection,RebarStyle.Standard);
    startHook=endHook;
    style=BarLookup.GetStyle(startHook);
    if(startHook==null)
    style=BarLookup.GetStyle(endHook);
    entry=shear.TopBarInfo.GetEntry();
    name=entry!=null?entry.GetName():"";
    // LayerIndex is set here, between the two layers, and does not depend on the split.
    parameters.LayerIndex=shear.Index;
    var topBarId=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    // The top layer mirrors the bottom layer's layout, with BottomStartOffset and BottomEndOffset
    // at the outer ends and SpacingOffset between spans.
    if(parameters.SplitBySpan){
    parameters.TopBarIds=new int[geometry.GeomNumberSpan];
    parameters.TopStartOffsets=new double[geometry.GeomNumberSpan];
    parameters.TopEndOffsets=new double[geometry.GeomNumberSpan];
    for(int span=0;span<geometry.GeomNumberSpan;span++){
    parameters.TopBarIds[span]=topBarId;
    if(span==0){
    parameters.TopStartOffsets[span]=shear.BottomStartOffset;
    }else{
    parameters.TopStartOffsets[span]=shear.SpacingOffset;
    }
    if(span==geometry.GeomNumberSpan-1){
    parameters.TopEndOffsets[span]=shear.BottomEndOffset;
    }else{
    parameters.TopEndOffsets[span]=shear.SpacingOffset;
    }
    }
    }else{
    parameters.TopBarIds=new int[]{topBarId};
    parameters.TopStartOffsets=new double[]{shear.BottomStartOffset};
    parameters.TopEndOffsets=new double[]{shear.BottomEndOffset};
    }
    // Zone arrays hold every support first and then every span. For example, 3 supports and 2
    // spans give 5 slots: 0–2 for supports and 3–4 for spans.
    var spanCount=geometry.GeomNumberSpan;
    var supportCount=geometry.GeomNumberSupp;
    var zoneCounts=new int[spanCount+supportCount];
    var zoneIds=new int[spanCount+supportCount];
    var zoneStarts=new double[spanCount+supportCount];
    var zoneEnds=new double[spanCount+supportCount];
    var auxCounts=new int[supportCount];
    var auxIds=new int[supportCount];
    var auxStarts=new double[supportCount];
    var auxEnds=new double[supportCount];
    // The zone counter advances in step with the support index. When the span loop starts it
    // equals supportCount, so spans fill the slots after the supports.
    int zone=0;
    for(int support=0;support<supportCount;support++){
    barType=BarLookup.GetBarType(spanData.Get_beamGeometryAnchorage(support));
    endHook=BarLookup.GetHookType(spanData.Get_designGeometryReinfAnchorage(support),RebarStyle.Standard);
    startHook=endHook;
    style=BarLookup.GetStyle(startHook);
    if(startHook==null)
    style=BarLookup.GetStyle(endHook);
    entry=spanData.GetResultsOfGeometryAnchorage(support).GetEntry();
    name=entry!=null?entry.GetName():"";
    // A support that cannot be drawn keeps the default id 0 with a count of 0. Its offsets are
    // still computed below.
    if(spanData.CanDrawBluePDFSup1(support)){
    zoneIds[support]=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    zoneCounts[support]=spanData.GetBluePDFSup1Number(support);
    }else{
    zoneCounts[support]=0;
    }
    // The first support runs from the plate offset, clamped at 0, to the wall position minus
    // MiddleSpacing. With one support only this branch runs, because of the else-if.
    if(support==0){
    zoneStarts[support]=spanData.GetOffsetSupportPlateSup2(support);
    zoneEnds[support]=spanData.GetXWall(support)-transverse.MiddleSpacing;
    if(zoneStarts[support]<0)
    zoneStarts[support]=0;
    }else if(support==supportCount-1){
    zoneStarts[support]=spanData.GetXBeam(support)-transverse.MiddleSpacing;
    zoneEnds[support]=spanData.Get_beamOffset(support);
    if(zoneEnds[support]<0)
    zoneEnds[support]=0;
    }else{
    zoneStarts[support]=spanData.GetXBeam(support);
    zoneEnds[support]=spanData.GetXWall(support);
    }
    zone++;
    }
    for(int span=0;span<spanCount;span++){
    barType=BarLookup.GetBarType(spanData.GetBeamGeometry(span));
    endHook=BarLookup.GetHookType(spanData.Get_designGeometryReinf(span),RebarStyle.Standard);
    startHook=endHook;
    style=BarLookup.GetStyle(startHook);
    if(startHook==null)
    style=BarLookup.GetStyle(endHook);
    entry=spanData.Get_resultsOfGeometry(span).GetEntry();
    name=entry!=null?entry.GetName():"";
    // Each span zone runs between the span's left and right beam offsets, whether or not bars are
    // drawn in it.
    if(spanData.CanDrawBluePDFSpan(span)){
    zoneIds[zone]=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    zoneCounts[zone]=spanData.GetBluePDFSpanNumber(span);
    }else{
    zoneCounts[zone]=0;
    }
    zoneStarts[zone]=spanData.GetBeamOffsetLeft(span);
    zoneEnds[zone]=spanData.GetBeamOffsetRight(span);
    zone++;
    }
    parameters.ZoneBarIds=zoneIds;
    parameters.ZoneStartOffsets=zoneStarts;
    parameters.ZoneEndOffsets=zoneEnds;
    parameters.ZoneBarCounts=zoneCounts;
    // Auxiliary zones repeat the support rules above using AuxSpanData. They cover supports only,
    // so they use their own arrays indexed by support and no zone counter.
    for(int support=0;support<supportCount;support++){
    barType=BarLookup.GetBarType(auxSpanData.Get_beamGeometryAnchorage(support));
    endHook=BarLookup.GetHookType(auxSpanData.Get_designGeometryReinfAnchorage(support),RebarStyle.Standard);
    startHook=endHook;
    style=BarLookup.GetStyle(startHook);
    if(startHook==null)
    style=BarLookup.GetStyle(endHook);
    entry=auxSpanData.GetResultsOfGeometryAnchorage(support).GetEntry();
    name=entry!=null?entry.GetName():"";
    if(auxSpanData.CanDrawBluePDFSup1(support)){
    auxIds[support]=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    auxCounts[support]=auxSpanData.GetBluePDFSup1Number(support);
    }else{
    auxCounts[support]=0;
    }
    if(support==0){
    auxStarts[support]=auxSpanData.GetOffsetSupportPlateSup2(support);
    auxEnds[support]=auxSpanData.GetXWall(support)-transverse.MiddleSpacing;
    if(auxStarts[support]<0)
    auxStarts[support]=0;
    }else if(support==supportCount-1){
    auxStarts[support]=auxSpanData.GetXBeam(support)-transverse.MiddleSpacing;
    auxEnds[support]=auxSpanData.Get_beamOffset(support);
    if(auxEnds[support]<0)
    auxEnds[support]=0;
    }else{
    auxStarts[support]=auxSpanData.GetXBeam(support);
    auxEnds[support]=auxSpanData.GetXWall(support);
    }
    }
    parameters.AuxBarIds=auxIds;
    parameters.AuxStartOffsets=auxStarts;
    parameters.AuxEndOffsets=auxEnds;
    parameters.AuxBarCounts=auxCounts;
    }
    /// <summary>
    /// Builds the same layers as FillRebarLayout, but passes the raw bar, info and section items to
    /// FindOrAddRecord instead of resolving types here. The same section item is passed for both
    /// hook positions.
    /// </summary>
    private void FillRecordRebarLayout(ref BarParameters parameters,ref BarLists.SteelParameters steel,ref RCAD_DB_Bar[]bars,BeamReinforcementExtension extension){
    var transverse=extension.GetBeamData().Concrete;
    var shear=extension.GetBeamData().Shear;
    var spanData=extension.GetBeamData().SpanData;
    var auxSpanData=extension.GetBeamData().AuxSpanData;
    var geometry=extension.GetBeamData().SpanGeometry;
    // Unlike FillRebarLayout, this splits whenever stirrups exist. With one span the split arrays
    // still have a single entry holding the outer values.
    parameters.SplitBySpan=shear.HasStirrups;
    parameters.LayerOrder=shear.Order;
    // The third argument is false for every layer in this method.
    var bottomBarId=FindOrAddRecord(ref steel,ref bars,false,shear.BottomBarItem,shear.BottomBarInfo,shear.StirrupSection,shear.StirrupSection);
    if(parameters.SplitBySpan){
    parameters.BottomBarIds=new int[geometry.GeomNumberSpan];
    parameters.BottomStartOffsets=new double[geometry.GeomNumberSpan];
    parameters.BottomEndOffsets=new double[geometry.GeomNumberSpan];
    for(int span=0;span<geometry.GeomNumberSpan;span++){
    parameters.BottomBarIds[span]=bottomBarId;
    if(span==0){
    parameters.BottomStartOffsets[span]=shear.TopStartOffset;
    }else{
    parameters.BottomStartOffsets[span]=shear.SpacingOffset;
    }
    if(span==geometry.GeomNumberSpan-1){
    parameters.BottomEndOffsets[span]=shear.Depth;
    }else{
    parameters.BottomEndOffsets[span]=shear.SpacingOffset;
    }
    }
    }else{
    parameters.BottomBarIds=new int[]{bottomBarId};
    parameters.BottomStartOffsets=new double[]{shear.TopStartOffset};
    parameters.BottomEndOffsets=new double[]{shear.Depth};
    }
    parameters.LayerIndex=shear.Index;
    var topBarId=FindOrAddRecord(ref steel,ref bars,false,shear.TopBarItem,shear.TopBarInfo,shear.TopSection,shear.TopSection);
    if(parameters.SplitBySpan){
    parameters.TopBarIds=new int[geometry.GeomNumberSpan];
    parameters.TopStartOffsets=new double[geometry.GeomNumberSpan];
    parameters.TopEndOffsets=new double[geometry.GeomNumberSpan];
    for(int span=0;span<geometry.GeomNumberSpan;span++){
    parameters.TopBarIds[span]=topBarId;
    if(span==0){
    parameters.TopStartOffsets[span]=shear.BottomStartOffset;
    }else{
    parameters.TopStartOffsets[span]=shear.SpacingOffset;
    }
    if(span==geometry.GeomNumberSpan-1){
    parameters.TopEndOffsets[span]=shear.BottomEndOffset;
    }else{
    parameters.TopEndOffsets[span]=shear.SpacingOffset;
    }
    }
    }else{
    parameters.TopBarIds=new int[]{topBarId};
    parameters.TopStartOffsets=new double[]{shear.BottomStartOffset};
    parameters.TopEndOffsets=new double[]{shear.BottomEndOffset};
    }
    var spanCount=geometry.GeomNumberSpan;
    var supportCount=geometry.GeomNumberSupp;
    var zoneCounts=new int[spanCount+supportCount];
    var zoneIds=new int[spanCount+supportCount];
    var zoneStarts=new double[spanCount+supportCount];
    var zoneEnds=new double[spanCount+supportCount];
    var auxCounts=new int[supportCount];
    var auxIds=new int[supportCount];
    var auxStarts=new double[supportCount];
    var auxEnds=new double[supportCount];
    int zone=0;
    // Zone slots, offsets and clamping follow the same support-then-span order as in
    // FillRebarLayout.
    for(int support=0;support<supportCount;support++){
    if(spanData.CanDrawBluePDFSup1(support)){
    zoneIds[support]=FindOrAddRecord(ref steel,ref bars,false,spanData.Get_beamGeometryAnchorage(support),spanData.GetResultsOfGeometryAnchorage(support),spanData.Get_designGeometryReinfAnchorage(support),spanData.Get_designGeometryReinfAnchorage(support));
    zoneCounts[support]=spanData.GetBluePDFSup1Number(support);
    }else{
    zoneCounts[support]=0;
    }
    if(support==0){
    zoneStarts[support]=spanData.GetOffsetSupportPlateSup2(support);
    zoneEnds[support]=spanData.GetXWall(support)-transverse.MiddleSpacing;
    if(zoneStarts[support]<0)
    zoneStarts[support]=0;
    }else if(support==supportCount-1){
    zoneStarts[support]=spanData.GetXBeam(support)-transverse.MiddleSpacing;
    zoneEnds[support]=spanData.Get_beamOffset(support);
    if(zoneEnds[support]<0)
    zoneEnds[support]=0;
    }else{
    zoneStarts[support]=spanData.GetXBeam(support);
    zoneEnds[support]=spanData.GetXWall(support);
    }
    zone++;
    }
    for(int span=0;span<spanCount;span++){
    if(spanData.CanDrawBluePDFSpan(span)){
    zoneIds[zone]=FindOrAddRecord(ref steel,ref bars,false,spanData.GetBeamGeometry(span),spanData.Get_resultsOfGeometry(span),spanData.Get_designGeometryReinf(span),spanData.Get_designGeometryReinf(span));
    zoneCounts[zone]=spanData.GetBluePDFSpanNumber(span);
    }else{
    zoneCounts[zone]=0;
    }
    zoneStarts[zone]=spanData.GetBeamOffsetLeft(span);
    zoneEnds[zone]=spanData.GetBeamOffsetRight(span);
    zone++;
    }
    parameters.ZoneBarIds=zoneIds;
    parameters.ZoneStartOffsets=zoneStarts;
    parameters.ZoneEndOffsets=zoneEnds;
    parameters.ZoneBarCounts=zoneCounts;
    // The auxiliary supports use AuxSpanData with the same first, last and interior offset rules.
    for(int support=0;support<supportCount;support++){
    if(auxSpanData.CanDrawBluePDFSup1(support)){
    auxIds[support]=FindOrAddRecord(ref steel,ref bars,false,auxSpanData.Get_beamGeometryAnchorage(support),auxSpanData.GetResultsOfGeometryAnchorage(support),auxSpanData.Get_designGeometryReinfAnchorage(support),auxSpanData.Get_designGeometryReinfAnchorage(support));
    auxCounts[support]=auxSpanData.GetBluePDFSup1Number(support);
    }else{
    auxCounts[support]=0;
    }
    if(support==0){
    auxStarts[support]=auxSpanData.GetOffsetSupportPlateSup2(support);
    auxEnds[support]=auxSpanData.GetXWall(support)-transverse.MiddleSpacing;
    if(auxStarts[support]<0)
    auxStarts[support]=0;
    }else if(support==supportCount-1){
    auxStarts[support]=auxSpanData.GetXBeam(support)-transverse.MiddleSpacing;
    auxEnds[support]=auxSpanData.Get_beamOffset(support);
    if(auxEnds[support]<0)
    auxEnds[support]=0;
    }else{
    auxStarts[support]=auxSpanData.GetXBeam(support);
    auxEnds[support]=auxSpanData.GetXWall(support);
    }
    }
    parameters.AuxBarIds=auxIds;
    parameters.AuxStartOffsets=auxStarts;
    parameters.AuxEndOffsets=auxEnds;
    parameters.AuxBarCounts=auxCounts;
    }
    /// <summary>
    /// Sets shrinkage bars only when IsLocked is set. The end bar and its hooks are resolved before
    /// that check but are used only inside it.
    /// </summary>
    private void FillEndHookRebar(ref ShrinkageParams shrinkage,ref BarParameters parameters,ref BarLists.SteelParameters steel,ref RCAD_DB_Bar[]bars,BeamReinforcementExtension extension){
    var transverse=extension.GetBeamData().Concrete;
    var barType=BarLookup.GetBarType(transverse.EndBarSet);
    var endHook=BarLookup.GetHookType(transverse.TopBarGroup,RebarStyle.Standard);
    var startHook=endHook;
    var style=BarLookup.GetStyle(startHook);
    if(startHook==null)
    style=BarLookup.GetStyle(endHook);
    var entry=transverse.EndStirrups.GetEntry();
    var name=entry!=null?entry.GetName():"";
    shrinkage.Enabled=transverse.IsLocked;
    if(shrinkage.Enabled){
    // The end bar uses the EndBarSet type with the TopBarGroup hook on both ends.
    shrinkage.EndBarId=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    barType=BarLookup.GetBarType(transverse.MiddleBarSet);
    // The middle bar has no hooks, so its style is taken from a null hook.
    endHook=null;
    startHook=null;
    style=BarLookup.GetStyle(startHook);
    entry=transverse.MiddleStirrups.GetEntry();
    name=entry!=null?entry.GetName():"";
    shrinkage.MiddleBarId=FindOrAddBar(ref steel,ref bars,name,style,barType,startHook,endHook);
    // The link bar shares the middle bar's id, so the two always refer to the same entry in bars.
    parameters.LinkBarId=shrinkage.MiddleBarId;
    // A second layer in the data makes the shrinkage double-layer, and the spacing comes from
    // LinkSpacing.
    shrinkage.IsSingleLayer=!transverse.HasSecondLayer;
    shrinkage.Spacing=transverse.LinkSpacing;
    }
    }
    /// <summary>
    /// Record-based counterpart of FillEndHookRebar. It still depends on IsLocked but fixes a
    /// single layer and zero spacing instead of reading them from the data.
    /// </summary>
    private void FillDefaultRebarLayout(ref ShrinkageParams shrinkage,ref BarParameters parameters,ref BarLists.SteelParameters steel,ref RCAD_DB_Bar[]bars,BeamReinforcementExtension extension){
    var transverse=extension.GetBeamData().Concrete;
    shrinkage.Enabled=transverse.IsLocked;
    if(shrinkage.Enabled){
    // The end bar is the only call in this document that passes true as the third argument. The
    // middle bar passes null for both hook items.
    shrinkage.EndBarId=FindOrAddRecord(ref steel,ref bars,true,transverse.EndBarSet,transverse.EndStirrups,transverse.TopBarGroup,transverse.TopBarGroup);
    shrinkage.MiddleBarId=FindOrAddRecord(ref steel,ref bars,false,transverse.MiddleBarSet,transverse.MiddleStirrups,null,null);
    parameters.LinkBarId=shrinkage.MiddleBarId;
    shrinkage.IsSingleLayer=true;
    shrinkage.Spacing=0;
    }
    }
    /// <summary>
    /// Reassigns the BarId of every element of hooks and placements by rebuilding its bar and hook
    /// types and registering them through FindOrAddBar. The results are collected first and then
    /// copied back into the same list objects, so element order is kept.
    /// </summary>
    private void RebuildRebarLists(ref List<BarHookData>hooks,ref List<RebarPlacement>placements,ref List<NamedItem>names,ref BarLists.SteelParameters steel,ref RCAD_DB_Bar[]bars){
    RebarHookType endHookType=null;
    RebarHookType startHookType=null;
    var rebuiltHooks=new List<BarHookData>();
    var rebuiltPlacements=new List<RebarPlacement>();
    BarItem barItem=null;
    HookItem startHookItem=null;
    HookItem endHookItem=null;
    foreach(var hook in hooks){
    // Only the hook types are reset for each hook. The hook items keep their previous values
    // unless rebuilt below.
    startHookType=null;
    endHookType=null;
    var updated=hook;
    var barName=hook.Name;
    // The named item is cast to BarTypeEntry. A name that matches an item of another type makes
    // the cast throw.
    var namedItem=FindByName(names,barName);
    var material=new MaterialItem(hook.Grade,hook.Grade,hook.Grade,(BarTypeEntry)namedItem);
    var typeName=Get_Message(hook.Diameter,barName);
    var startHookName=GetHookName(hook.StartHook);
    var endHookName=GetHookName(hook.EndHook);
    // Grade fills all three grade arguments of the material.
    barItem=new BarItem(typeName,hook.Diameter,material);
    // Hook items store length as a multiple of the diameter. For example, a length of 120 with a
    // diameter of 12 gives 10. A zero diameter skips the division.
    if(hook.Diameter!=0)
    startHookItem=new HookItem(startHookName,hook.StartHook,hook.StartHookLength/hook.Diameter);
    if(hook.Diameter!=0)
    endHookItem=new HookItem(endHookName,hook.EndHook,hook.EndHookLength/hook.Diameter);
    var barType=BarLookup.FindBarType(barItem);
    startHookType=BarLookup.FindHookType(startHookItem,RebarStyle.Standard);
    endHookType=BarLookup.FindHookType(endHookItem,RebarStyle.Standard);
    // Style is always Standard here instead of being derived from the hooks.
    updated.BarId=FindOrAddBar(ref steel,ref bars,barName,RebarStyle.Standard,barType,startHookType,endHookType);
    rebuiltHooks.Add(updated);
    }
    foreach(var placement in placements){
    // Unlike the hooks loop, the hook items are reset to null for each placement. A zero-diameter
    // placement therefore looks up null hook items.
    startHookItem=null;
    endHookItem=null;
    var updated=placement;
    var barName=placement.Name;
    var namedItem=FindByName(names,barName);
    var material=new MaterialItem(placement.Grade,placement.Grade,placement.Grade,(BarTypeEntry)namedItem);
    var typeName=Get_Message(placement.Diameter,barName);
    var startHookName=GetHookName(placement.StartHook);
    var endHookName=GetHookName(placement.EndHook);
    barItem=new BarItem(typeName,placement.Diameter,material);
    if(placement.Diameter!=0)
    startHookItem=new HookItem(startHookName,placement.StartHook,placement.StartHookLength/placement.Diameter);
    if(placement.Diameter!=0)
    endHookItem=new HookItem(endHookName,placement.EndHook,placement.EndHookLength/placement.Diameter);
    var barType=BarLookup.FindBarType(barItem);
    startHookType=BarLookup.FindHookType(startHookItem,RebarStyle.Standard);
    endHookType=BarLookup.FindHookType(endHookItem,RebarStyle.Standard);
    updated.BarId=FindOrAddBar(ref steel,ref bars,barName,RebarStyle.Standard,barType,startHookType,endHookType);
    rebuiltPlacements.Add(updated);
    }
    // Clearing only happens after both loops have finished reading the original lists. Refilling
    // keeps the caller's list instances in place.
    placements.Clear();
    hooks.Clear();
    foreach(var rebuiltHook in rebuiltHooks)
    hooks.Add(rebuiltHook);
    foreach(var rebuiltPlacement in rebuiltPlacements)
    placements.Add(rebuiltPlacement);
    }
    }
    }
