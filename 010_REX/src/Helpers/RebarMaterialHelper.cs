/*
 * Copies rebar and material settings between Revit elements and the add-in's own records, and
 * converts values through the REX unit preferences. The read methods fill MaterialData,
 * SteelMaterial, BarSet, RebarBend and RebarHook objects from built-in parameters of materials,
 * bar types and hook types. CreateMaterial and the Duplicate methods go the other way: they create
 * or copy Revit types and write the record values into them. All parameter access goes through a
 * few private get and set helpers keyed by the BuiltInParameter constants below; these helpers
 * skip missing or read-only parameters without reporting it. The class holds no mutable state, so
 * the methods can be called in any order.
 */
using System;
using System.Drawing;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;

using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Architecture;

using Autodesk.Revit.DB.Events;
using Autodesk.Revit.Exceptions;

using Autodesk.Revit;
using Autodesk.Revit.DB.ExtensibleStorage;

using Autodesk.REX.Common;

using System.Xml.Serialization;

using App.Families;
using CoverModel;
using GroupedUnitModel;
using Materials;
using PlainUnitModel;
using RebarModel;
using SteelData;

namespace Helpers
{
    static class RebarMaterialHelper
    {
        /// <summary>
        /// Cover parameter ids. SetCoverTypes writes each of them, and ClearCoverOther gets the
        /// same value as ClearCoverBottom.
        /// </summary>
        private const BuiltInParameter ClearCoverBottom = (BuiltInParameter)(-1013440);
        private const BuiltInParameter ClearCoverOther = (BuiltInParameter)(-1013437);
        private const BuiltInParameter ClearCoverTop = (BuiltInParameter)(-1013438);
        private const BuiltInParameter ClearCoverExterior = (BuiltInParameter)(-1013439);
        private const BuiltInParameter ClearCoverInterior = (BuiltInParameter)(-1013435);
        private const BuiltInParameter ClearCoverEnds = (BuiltInParameter)(-1013436);

        /// <summary>
        /// Material parameter ids shared by the two read methods and CreateMaterial.
        /// HeightParameter is used only on concrete, and Resistance and Slenderness only on steel.
        /// </summary>
        private const BuiltInParameter HeightParameter = (BuiltInParameter)(-1140314);
        private const BuiltInParameter DepthParameter = (BuiltInParameter)(-1140401);
        private const BuiltInParameter DensityParameter = (BuiltInParameter)(-1140309);
        private const BuiltInParameter WidthParameter = (BuiltInParameter)(-1140413);
        private const BuiltInParameter StrengthParameter = (BuiltInParameter)(-1140313);
        private const BuiltInParameter PoissonRatioParameter = (BuiltInParameter)(-1140412);
        private const BuiltInParameter ThermalExpansionParameter = (BuiltInParameter)(-1140415);
        private const BuiltInParameter ResistanceParameter = (BuiltInParameter)(-1140319);
        private const BuiltInParameter SlendernessParameter = (BuiltInParameter)(-1140318);

        /// <summary>
        /// Bar type and hook type parameter ids. HookStyleParameter is only written, by
        /// DuplicateHookType, and is never read back.
        /// </summary>
        private const BuiltInParameter BarDiameterParameter = (BuiltInParameter)(-1017000);
        private const BuiltInParameter BarStyleParameter = (BuiltInParameter)(-1017002);
        private const BuiltInParameter HookAngleParameter = (BuiltInParameter)(-1017003);
        private const BuiltInParameter HookLengthFactorParameter = (BuiltInParameter)(-1017004);
        private const BuiltInParameter BendDiameterParameter = (BuiltInParameter)(-1017010);
        private const BuiltInParameter HookStyleParameter = (BuiltInParameter)(-1017017);
        private const BuiltInParameter HookBendDiameterParameter = (BuiltInParameter)(-1017019);

        /// <summary>
        /// This value is passed as the last argument to every units.Interface and units.Base call
        /// below, so changing it affects all twelve conversions at once.
        /// </summary>
        private const REXInterfaceType UnitsInterfaceType = (REXInterfaceType)1;

        static RebarMaterialHelper()
        {
          
        }

        /// <summary>
        /// Writes each non-null cover type into its parameter on the element. A null argument
        /// leaves that parameter unchanged. The result is true even when a parameter is missing or
        /// read-only, because the helpers' return values are not checked.
        /// </summary>
        public static bool SetCoverTypes(Autodesk.Revit.DB.Element element, Autodesk.Revit.DB.Structure.RebarCoverType coverBottom, Autodesk.Revit.DB.Structure.RebarCoverType coverTop,
            Autodesk.Revit.DB.Structure.RebarCoverType coverExterior, Autodesk.Revit.DB.Structure.RebarCoverType coverInterior, Autodesk.Revit.DB.Structure.RebarCoverType coverEnds)
        {
            SetCoverType(element, coverBottom, ClearCoverBottom);
            SetCoverType(element, coverBottom, ClearCoverOther);
            SetCoverType(element, coverTop, ClearCoverTop);
            SetCoverType(element, coverExterior, ClearCoverExterior);
            SetCoverType(element, coverInterior, ClearCoverInterior);
            SetCoverType(element, coverEnds, ClearCoverEnds);

            return true;
        }

        private static void SetCoverType(Autodesk.Revit.DB.Element element, Autodesk.Revit.DB.Structure.RebarCoverType coverType, Autodesk.Revit.DB.BuiltInParameter parameterId)
        {
            if (null != coverType)
            {
                // A fresh ElementId is built from the integer value of the cover type's id and
                // then stored in the element's parameter.
                Autodesk.Revit.DB.ElementId id_1 = new Autodesk.Revit.DB.ElementId(coverType.Id.IntegerValue);
                setElementIdParam(element, parameterId, id_1);
            }
        }

        /// <summary>
        /// Sets the material on the first parameter found that is material-typed and stores an
        /// ElementId, then returns true. If the material is null, no parameter is set and the loop
        /// runs to the end, so the result is false. The result is also false for a null element or
        /// one with no such parameter.
        /// </summary>
        public static bool AssignMaterial(Autodesk.Revit.DB.Element element, Autodesk.Revit.DB.Material material)
        {
            if (null != element)
            {
                foreach (Autodesk.Revit.DB.Parameter parameter in element.Parameters)
                {
                    if (parameter.Definition.ParameterType == Autodesk.Revit.DB.ParameterType.Material)
                    {
                        if (parameter.StorageType == Autodesk.Revit.DB.StorageType.ElementId)
                        {
                            if (null != material)
                            {
                                Autodesk.Revit.DB.ElementId material_id = material.Id;
                                parameter.Set(material_id);
                                return true;
                            }
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Looks up the first material-typed ElementId parameter and returns the document element
        /// it points to, cast to Material. The search stops at that first parameter even when the
        /// cast fails. In that case, or when there is no such parameter, the result is null.
        /// </summary>
        public static Autodesk.Revit.DB.Material GetElementMaterial(Autodesk.Revit.DB.Document document, Autodesk.Revit.DB.Element element)
        {
            if (null != element)
            {
                foreach (Autodesk.Revit.DB.Parameter parameter in element.Parameters)
                {
                    if (parameter.Definition.ParameterType == Autodesk.Revit.DB.ParameterType.Material)
                    {
                        if (parameter.StorageType == Autodesk.Revit.DB.StorageType.ElementId)
                        {
                            Autodesk.Revit.DB.ElementId material_id = parameter.AsElementId();
                            Autodesk.Revit.DB.Element material_element = document.get_Element(material_id);
                            return material_element as Autodesk.Revit.DB.Material;
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Concrete is checked before steel. The result is null when the element is null or its
        /// material is neither type. ReadMaterialParamsFromMaterial returns an empty MaterialRecord in
        /// that case, so callers must handle the two methods differently.
        /// </summary>
        public static MaterialRecord ReadMaterialParams(Autodesk.Revit.DB.Document document, Autodesk.Revit.DB.Element element)
        {
            if (null != element)
            {
                // GetElementMaterial runs once here and again for the steel check below, so the
                // element's parameters are scanned twice when the material is not concrete.
                Autodesk.Revit.DB.MaterialConcrete concrete = GetElementMaterial(document, element) as Autodesk.Revit.DB.MaterialConcrete;
                if (null != concrete)
                {
                    MaterialData data = new MaterialData();
                    data.height = getDoubleParam(concrete, HeightParameter);
                    data.depth = getDoubleParam(concrete, DepthParameter);
                    data.SetDensity(getDoubleParam(concrete, DensityParameter));
                    data.width = getDoubleParam(concrete, WidthParameter);
                    // The concrete record's cover field is filled from StrengthParameter.
                    // CreateMaterial writes cover back to the same parameter, so a read followed
                    // by a create gives the same value.
                    data.cover = getDoubleParam(concrete, StrengthParameter);
                    data.SetPoissonRatio(getDoubleParam(concrete, PoissonRatioParameter));
                    data.SetThermalExpansion(getDoubleParam(concrete, ThermalExpansionParameter));

                    data.SetName(concrete.Name);
                    return data;
                }

                Autodesk.Revit.DB.MaterialSteel steel = GetElementMaterial(document, element) as Autodesk.Revit.DB.MaterialSteel;
                if (null != steel)
                {
                    SteelMaterial data = new SteelMaterial();
                    // Poisson ratio and thermal expansion are first taken from the steel's X
                    // properties. They are then set again from the built-in parameters further
                    // down, and those later calls decide the stored values.
                    data.SetPoissonRatio(steel.PoissonModulusX);
                    data.SetThermalExpansion(steel.ThermalExpansionCoefficientX);
                    data.reductionFactor = steel.ReductionFactor;

                    // A parameter the steel lacks is read as 0.0 by getDoubleParam, so a missing
                    // value and a stored zero look the same in the record.
                    data.depth = getDoubleParam(steel, DepthParameter);
                    data.SetDensity(getDoubleParam(steel, DensityParameter));
                    data.width = getDoubleParam(steel, WidthParameter);
                    data.strength = getDoubleParam(steel, StrengthParameter);
                    data.SetPoissonRatio(getDoubleParam(steel, PoissonRatioParameter));
                    data.SetThermalExpansion(getDoubleParam(steel, ThermalExpansionParameter));
                    data.resistance = getDoubleParam(steel, ResistanceParameter);
                    data.slenderness = getDoubleParam(steel, SlendernessParameter);

                    data.SetName(steel.Name);
                    return data;
                }
            }

            return null;
        }


        /// <summary>
        /// Does the same mapping as ReadMaterialParams, but starts from a Material directly and
        /// takes the record name from material.Name.
        /// </summary>
        public static MaterialRecord ReadMaterialParamsFromMaterial(Autodesk.Revit.DB.Material material)
        {
            if (null != material)
            {
                Autodesk.Revit.DB.MaterialConcrete concrete = material as Autodesk.Revit.DB.MaterialConcrete;
                if (null != concrete)
                {
                    MaterialData data = new MaterialData();
                    data.height = getDoubleParam(concrete, HeightParameter);
                    data.depth = getDoubleParam(concrete, DepthParameter);
                    data.SetDensity(getDoubleParam(concrete, DensityParameter));
                    data.width = getDoubleParam(concrete, WidthParameter);
                    data.cover = getDoubleParam(concrete, StrengthParameter);
                    data.SetPoissonRatio(getDoubleParam(concrete, PoissonRatioParameter));
                    data.SetThermalExpansion(getDoubleParam(concrete, ThermalExpansionParameter));

                    data.SetName(material.Name);
                    return data;
                }

                Autodesk.Revit.DB.MaterialSteel steel = material as Autodesk.Revit.DB.MaterialSteel;
                if (null != steel)
                {
                    SteelMaterial data = new SteelMaterial();
                    data.SetPoissonRatio(steel.PoissonModulusX);
                    data.SetThermalExpansion(steel.ThermalExpansionCoefficientX);
                    data.reductionFactor = steel.ReductionFactor;

                    data.depth = getDoubleParam(steel, DepthParameter);
                    data.SetDensity(getDoubleParam(steel, DensityParameter));
                    data.width = getDoubleParam(steel, WidthParameter);
                    data.strength = getDoubleParam(steel, StrengthParameter);
                    data.SetPoissonRatio(getDoubleParam(steel, PoissonRatioParameter));
                    data.SetThermalExpansion(getDoubleParam(steel, ThermalExpansionParameter));
                    data.resistance = getDoubleParam(steel, ResistanceParameter);
                    data.slenderness = getDoubleParam(steel, SlendernessParameter);

                    data.SetName(material.Name);
                    return data;
                }
            }

            // A null material, or one that is neither concrete nor steel, gives a default
            // MaterialRecord rather than null.
            return new MaterialRecord();
        }

        /// <summary>
        /// Builds a BarSet holding a single RebarBend from a bar type. A null bar type gives an
        /// empty BarSet rather than null.
        /// </summary>
        public static BarSet ReadRebarBarData(Autodesk.Revit.DB.Structure.RebarBarType barType)
        {
            if (null != barType)
            {
                BarSet data = new BarSet();
                RebarBend bend = new RebarBend();

                data.SetValue(barType.Name);

                Autodesk.Revit.DB.Parameter para = barType.get_Parameter(BarDiameterParameter);
                // If the bar type has no diameter parameter, the BarSet keeps the diameter it was
                // created with.
                if (null != para)
                    data.Diameter(para.AsDouble());

                // The style starts as StirrupTie and becomes Standard only when the bar style
                // parameter holds that exact element id. The chosen style decides which bend
                // diameter is read: HookBendDiameter for stirrups and ties, BendDiameter for
                // standard bars.
                RebarStyle rebar_style = RebarStyle.StirrupTie;
                para = barType.get_Parameter(BarStyleParameter);
                ElementId id = para.AsElementId();
                if (id.IntegerValue == -2009000)
                    rebar_style = RebarStyle.Standard;
                if (rebar_style == RebarStyle.StirrupTie)
                    para = barType.get_Parameter(HookBendDiameterParameter);
                else
                    para = barType.get_Parameter(BendDiameterParameter);

                if (null != para)
                    bend.SetBendDiameter(para.AsDouble());

                // The hook bend diameter is copied from the bend diameter instead of being read on
                // its own. For example, a bend diameter of 0.1 gives 0.1 for both.
                bend.SetBendHookDiameter(bend.GetBendDiameter());
                data.AddBar(bend);

                return data;
            }

            return new BarSet();
        }

        /// <summary>
        /// Does the same as ReadRebarBarData, and also attaches the material read from the bar type
        /// through ReadMaterialParams.
        /// </summary>
        public static BarSet ReadRebarBarDataWithMaterial(Autodesk.Revit.DB.Document document, Autodesk.Revit.DB.Structure.RebarBarType barType)
        {
            if (null != barType)
            {
                BarSet data = new BarSet();
                RebarBend bend = new RebarBend();

                // ReadMaterialParams returns null when the bar type's material is neither concrete
                // nor steel, and that null is passed straight to SetMaterial.
                bend.SetMaterial(ReadMaterialParams(document, barType));
                data.SetValue(barType.Name);

                Autodesk.Revit.DB.Parameter para = barType.get_Parameter(BarDiameterParameter);
                if (null != para)
                    data.Diameter(para.AsDouble());

                RebarStyle rebar_style = RebarStyle.StirrupTie;
                para = barType.get_Parameter(BarStyleParameter);
                ElementId id = para.AsElementId();
                if (id.IntegerValue == -2009000)
                    rebar_style = RebarStyle.Standard;
                if (rebar_style == RebarStyle.StirrupTie)
                    para = barType.get_Parameter(HookBendDiameterParameter);
                else
                    para = barType.get_Parameter(BendDiameterParameter);

                if (null != para)
                    bend.SetBendDiameter(para.AsDouble());

                bend.SetBendHookDiameter(bend.GetBendDiameter());
                data.AddBar(bend);

                return data;
            }

            return new BarSet();
        }

        /// <summary>
        /// Copies the name, angle and length factor of a hook type into a RebarHook. A missing
        /// parameter leaves that value as the new RebarHook holds it, and a null hook type gives an
        /// empty RebarHook.
        /// </summary>
        public static RebarHook ReadRebarHookData(Autodesk.Revit.DB.Structure.RebarHookType hookType)
        {
            if (null != hookType)
            {
                RebarHook hook = new RebarHook();
                hook.SetValue(hookType.Name);

                Autodesk.Revit.DB.Parameter para = hookType.get_Parameter(HookAngleParameter);
                if (null != para)
                    hook.SetAngle(para.AsDouble());

                para = hookType.get_Parameter(HookLengthFactorParameter);
                if (null != para)
                    hook.SetLengthFactor(para.AsDouble());

                return hook;
            }

            return new RebarHook();
        }

        /// <summary>
        /// Copies the given cover type under the record's name and sets the record's distance on
        /// the copy. If the name is empty or the distance is zero, nothing is copied and the result
        /// is null.
        /// </summary>
        public static Autodesk.Revit.DB.Structure.RebarCoverType DuplicateCoverType(Autodesk.Revit.DB.Structure.RebarCoverType coverType, CoverDistance cover)
        {
            Autodesk.Revit.DB.Structure.RebarCoverType cover_new = null;
            if ((cover.GetValue() != "") && (cover.Distance != 0))
            {
                try
                {
                    Autodesk.Revit.DB.Element element = coverType.Duplicate(cover.GetValue());
                    cover_new = element as RebarCoverType;
                    cover_new.CoverDistance = cover.Distance;
                }
                catch
                {
                    throw new System.Exception("Probably the name of cover already exist.");
                }
               
            }

            return cover_new;
        }

        /// <summary>
        /// Creates a concrete material for a MaterialData record and a steel material for a
        /// SteelMaterial record. Both start as isotropic with fixed display settings and then take
        /// the record's values. The result is null for a null record, a null or empty name, any
        /// other record type, or when the add call gives null. Any exception turns into a generic
        /// name-clash exception.
        /// </summary>
        public static Autodesk.Revit.DB.Material CreateMaterial(Autodesk.Revit.DB.Document document, MaterialRecord material)
        {
            if (null != material)
            {
                if (material.GetName() != null && "" != material.GetName())
                {
                    try
                    {
                        if (material is MaterialData)
                        {
                            Autodesk.Revit.DB.MaterialConcrete concrete = document.Settings.Materials.AddConcrete(material.GetName());
                            if (null != concrete)
                            {
                                concrete.Behavior = Autodesk.Revit.DB.MaterialBehaviourType.Isotropic;

                                // Concrete gets a grey colour and steel gets white (see below).
                                // Transparency, smoothness and shininess are the same for both.
                                concrete.Color = new Autodesk.Revit.DB.Color(192, 192, 192);
                                concrete.Transparency = 0;
                                concrete.Smoothness = 50;
                                concrete.Shininess = 128;

                                MaterialData data = material as MaterialData;
                                // On concrete, Poisson ratio and thermal expansion are set through
                                // properties. Height, depth, density, width and cover go through
                                // built-in parameters, and any that are missing or read-only are
                                // skipped without error.
                                concrete.PoissonModulusX = data.GetPoissonRatio();
                                concrete.ThermalExpansionCoefficientX = data.GetThermalExpansion();

                                setDoubleParam(concrete, HeightParameter, data.height);
                                setDoubleParam(concrete, DepthParameter, data.depth);
                                setDoubleParam(concrete, DensityParameter, data.GetDensity());
                                setDoubleParam(concrete, WidthParameter, data.width);
                                setDoubleParam(concrete, StrengthParameter, data.cover);

                                return concrete;
                            }
                        }
                        else if (material is SteelMaterial)
                        {
                            Autodesk.Revit.DB.MaterialSteel steel = document.Settings.Materials.AddSteel(material.GetName());
                            if (null != steel)
                            {
                                steel.Behavior = Autodesk.Revit.DB.MaterialBehaviourType.Isotropic;

                                steel.Color = new Autodesk.Revit.DB.Color(255, 255, 255);
                                steel.Transparency = 0;
                                steel.Smoothness = 50;
                                steel.Shininess = 128;

                                SteelMaterial data = material as SteelMaterial;
                                steel.PoissonModulusX = data.GetPoissonRatio();
                                steel.ThermalExpansionCoefficientX = data.GetThermalExpansion();
                                // Steel also takes its reduction factor, resistance and
                                // slenderness. These are the same fields ReadMaterialParams fills,
                                // so reading a steel material and creating one from the result
                                // carries them across.
                                steel.ReductionFactor = data.reductionFactor;

                                setDoubleParam(steel, DepthParameter, data.depth);
                                setDoubleParam(steel, ResistanceParameter, data.resistance);
                                setDoubleParam(steel, SlendernessParameter, data.slenderness);
                                setDoubleParam(steel, DensityParameter, data.GetDensity());
                                setDoubleParam(steel, WidthParameter, data.width);
                                setDoubleParam(steel, StrengthParameter, data.strength);

                                return steel;
                            }
                        }
                    }
                    catch
                    {
                        throw new System.Exception("Probably the name of material already exist.");
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Copies the bar type under the BarSet's name and writes the bar diameter and both bend
        /// diameters into the copy. The result is null when any argument is null, the name is
        /// empty, or the diameter is zero.
        /// </summary>
        public static Autodesk.Revit.DB.Structure.RebarBarType DuplicateBarType(Autodesk.Revit.DB.Structure.RebarBarType barType, BarSet bar, RebarBend bend)
        {
            if ((null != barType) && (null != bar) && (null != bend))
            {
                if ((bar.GetValue() != "") && (bar.Diameter() != 0))
                {
                    try
                    {
                        Autodesk.Revit.DB.Element element = barType.Duplicate(bar.GetValue());
                        Autodesk.Revit.DB.Structure.RebarBarType rebar_duplicate = element as RebarBarType;

                        // The copy's current diameter, or 0.0 if it has no diameter parameter,
                        // decides the order in which the three values are written below.
                        double diameter_old = 0.0;
                        Autodesk.Revit.DB.Parameter para = rebar_duplicate.get_Parameter(BarDiameterParameter);
                        if (null != para)
                            diameter_old = para.AsDouble();

                        // The bend diameter is raised to 1.5 times the bar diameter when it is
                        // smaller than the bar. For example, bar 0.05 with bend 0.03 becomes a
                        // bend of 0.075, while bend 0.06 stays as it is. The caller's RebarBend
                        // object is changed by this.
                        if (bend.GetBendDiameter() < bar.Diameter())
                        {
                            bend.SetBendDiameter(bar.Diameter() * 1.5);
                        }

                        if (bend.GetBendHookDiameter() < bar.Diameter())
                        {
                            bend.SetBendHookDiameter(bar.Diameter() * 1.5);
                        }

                        // When the new diameter is larger than the old one, both bend diameters
                        // are written before the bar diameter. Otherwise the bar diameter is
                        // written first, then the bends.
                        if (diameter_old < bar.Diameter())
                        {
                            setDoubleParam(rebar_duplicate, BendDiameterParameter, bend.GetBendDiameter());
                            setDoubleParam(rebar_duplicate, HookBendDiameterParameter, bend.GetBendHookDiameter());
                            setDoubleParam(rebar_duplicate, BarDiameterParameter, bar.Diameter());
                        }
                        else
                        {
                            setDoubleParam(rebar_duplicate, BarDiameterParameter, bar.Diameter());
                            setDoubleParam(rebar_duplicate, BendDiameterParameter, bend.GetBendDiameter());
                            setDoubleParam(rebar_duplicate, HookBendDiameterParameter, bend.GetBendHookDiameter());
                        }

                        return rebar_duplicate;
                    }
                    catch
                    {
                        throw new System.Exception("Probably the name of rebar already exist.");
                    }
                   
                }
            }

            return null;
        }

        /// <summary>
        /// Copies the hook type under the RebarHook's name and writes its angle, length factor and
        /// hook style. The result is null when an argument is null, the name is empty, or the angle
        /// or length factor is zero.
        /// </summary>
        public static Autodesk.Revit.DB.Structure.RebarHookType DuplicateHookType
            (Autodesk.Revit.DB.Structure.RebarHookType hookType, RebarHook hook, Autodesk.Revit.DB.Structure.RebarStyle style)
        {
            Autodesk.Revit.DB.Structure.RebarHookType hook_new = null;
            if ((null != hookType) && (null != hook))
            {
                if ((hook.GetValue() != "") && (hook.GetAngle() != 0) && (hook.GetLengthFactor() != 0))
                {
                    try
                    {
                        Autodesk.Revit.DB.Element element = hookType.Duplicate(hook.GetValue());
                        hook_new = element as RebarHookType;
                        setDoubleParam(hook_new, HookAngleParameter, hook.GetAngle());
                        setDoubleParam(hook_new, HookLengthFactorParameter, hook.GetLengthFactor());

                        // The style is stored as an integer: 0 for Standard and 1 for any other
                        // style, so StirrupTie gives 1.
                        if (style == RebarStyle.Standard)
                            setRebarIntegerParam(hook_new, HookStyleParameter, 0);
                        else
                            setRebarIntegerParam(hook_new, HookStyleParameter, 1);
                    }
                    catch
                    {
                        throw new System.Exception("Probably the name of hook already exist.");
                    }
                }
            }

            return hook_new;
        }

        /// <summary>
        /// Converts a value for the "UC_SectionChar" unit category through units.Interface. Each
        /// Interface method fetches the unit preferences from the context again on every call.
        /// </summary>
        public static double InterfaceSectionChar(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Interface(value, "UC_SectionChar", 1, UnitsInterfaceType);
        }

        public static double InterfaceSectionDiameter(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Interface(value, "UC_SectionDiam", 1, UnitsInterfaceType);
        }

        public static double InterfaceStress(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Interface(value, "UC_Stress", 1, UnitsInterfaceType);
        }

        public static double InterfaceForceDistVol(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Interface(value, "UC_ForceDistVol", 1, UnitsInterfaceType);
        }

        /// <summary>
        /// The temperature category passes -1 where the other categories pass 1, both here and in
        /// BaseTemperature.
        /// </summary>
        public static double InterfaceTemperature(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Interface(value, "UC_Temp", -1, UnitsInterfaceType);
        }

        public static double InterfaceAngle(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Interface(value, "UC_Angle", 1, UnitsInterfaceType);
        }

        /// <summary>
        /// Each Base method mirrors the Interface method of the same category, with the same
        /// category string, numeric argument and interface type. The only difference is that it
        /// calls units.Base instead of units.Interface.
        /// </summary>
        public static double BaseSectionChar(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Base(value, "UC_SectionChar", 1, UnitsInterfaceType);
        }

        public static double BaseSectionDiameter(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Base(value, "UC_SectionDiam", 1, UnitsInterfaceType);
        }

        public static double BaseStress(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Base(value, "UC_Stress", 1, UnitsInterfaceType);
        }

        public static double BaseForceDistVol(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Base(value, "UC_ForceDistVol", 1, UnitsInterfaceType);
        }

        public static double BaseTemperature(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Base(value, "UC_Temp", -1, UnitsInterfaceType);
        }

        public static double BaseAngle(REXContext context, double value)
        {
            IREXUnits units = context.Engine.Preferences.Units();
            return units.Base(value, "UC_Angle", 1, UnitsInterfaceType);
        }

        // private methods

        private static bool setElementIdParam(Autodesk.Revit.DB.Element element, BuiltInParameter parameterId, ElementId id_1)
        {
            // Returns false without any change when the element is null, the parameter is missing
            // or the parameter is read-only. SetCoverType ignores this result.
            if (null != element)
            {
                Autodesk.Revit.DB.Parameter parameter = element.get_Parameter(parameterId);
                if (null != parameter && (false == parameter.IsReadOnly))
                {
                    parameter.Set(id_1);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Follows the same rules as setElementIdParam. CreateMaterial, DuplicateBarType and
        /// DuplicateHookType all ignore the returned flag, so a skipped write goes unnoticed.
        /// </summary>
        private static bool setDoubleParam(Autodesk.Revit.DB.Element element, BuiltInParameter parameterId, double value)
        {
            if (null != element)
            {
                Autodesk.Revit.DB.Parameter parameter = element.get_Parameter(parameterId);

                if (null != parameter && (false == parameter.IsReadOnly))
                {
                    parameter.Set(value);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Follows the same rules as the other setters. It is used only for the hook style value.
        /// </summary>
        private static bool setRebarIntegerParam(Autodesk.Revit.DB.Element element, BuiltInParameter parameterId, int value)
        {
            if (null != element)
            {
                Autodesk.Revit.DB.Parameter parameter = element.get_Parameter(parameterId);
                if (null != parameter && (false == parameter.IsReadOnly))
                {
                    parameter.Set(value);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Returns 0.0 for a null element or a missing parameter, which the read methods store as
        /// an ordinary value.
        /// </summary>
        private static double getDoubleParam(Autodesk.Revit.DB.Element element, BuiltInParameter parameterId)
        {
            if (null != element)
            {
                Autodesk.Revit.DB.Parameter parameter = element.get_Parameter(parameterId);
                if (null != parameter)
                    return parameter.AsDouble();
            }

            return 0.0;
        }
    }
}
