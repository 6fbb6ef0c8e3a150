/*
 * Builds Revit levels, columns, beams, braces, floors, slabs, foundation slabs, walls, openings
 * and groups in one document from the model-synch Ref descriptions. On success it writes the new
 * element's unique id back into the Ref object. The public Create methods clear the family
 * converter settings, pick a private builder by structural type or floor kind, and return its
 * Create_Errors result. Each builder converts coordinates through the shared unit converter and
 * resolves levels, types and parameters through the shared model converter. If a builder throws,
 * it deletes whatever it had already created and reports eNOT_CREATED, so the caller sees one code
 * either way.
 */
using System;
using System.Collections.Generic;

using REX.ModelSynch.Model;
using REX.ModelSynch.Data;
using REX.ModelSynch;
using REX.ModelSynch.Rvt;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using App.Conversion;

namespace ElementCreation
{
   /// <summary>
   /// Holds the converters and the target document shared by every creation method, so one instance
   /// places all elements into the same document with the same unit rules.
   /// </summary>
   internal class RevitElementCreator
   {
      /// <summary>
      /// Application-level factory used for geometry that is not yet in a document: bound and
      /// unbound lines and three-point arcs.
      /// </summary>
      private Autodesk.Revit.ApplicationServices.Application m_application;
      /// <summary>
      /// Resolves the Ref section and material family types to Revit elements. Its Settings are
      /// cleared before and after each family instance, floor and wall creation, so state left by
      /// one element never carries into the next.
      /// </summary>
      private REX.ContentGenerator.Converters.RVTFamilyConverter m_familyConverter;
      /// <summary>
      /// Converts lengths and points from model-synch units to API units and cleans level and group
      /// names; every coordinate and offset passes through it before reaching Revit.
      /// </summary>
      private SynRevitUnitConverter m_oUnitConverter;
      /// <summary>
      /// Looks up levels, walls, floors, elements and host types by unique id, finds instance
      /// parameters, and builds lines and instance placements.
      /// </summary>
      private RevitModelConverter m_modelConverter;
      /// <summary>
      /// Document taken from the active UI document when the object is built. All creation, lookup
      /// and deletion go to this document even if the active document changes later.
      /// </summary>
      private Document m_doc;

      /// <summary>
      /// Stores the application and family converter, builds the unit and model converters around
      /// them, and captures the active document; the model converter receives the same family
      /// converter instance.
      /// </summary>
      public RevitElementCreator(ref Autodesk.Revit.ApplicationServices.Application revit, ref Autodesk.Revit.UI.ExternalCommandData commandData, ref REX.ContentGenerator.Converters.RVTFamilyConverter rvtFC)
      {
         m_application = revit;
         m_familyConverter = rvtFC;
         m_oUnitConverter = new SynRevitUnitConverter(m_application);
         m_modelConverter = new RevitModelConverter(m_application, ref commandData, ref m_familyConverter);
         m_doc = commandData.Application.ActiveUIDocument.Document;
      }

      /// <summary>
      /// Cleans the name in place before creating, so e.LevelName holds the cleaned name even when
      /// creation fails. The unique id is written back only when the result is eOK. Exceptions from
      /// level creation itself are not caught here.
      /// </summary>
      public Create_Errors CreateLevel(ref RefLevel e)
      {
         Create_Errors ret = Create_Errors.eOK;

         ret = Create_Errors.eNOT_CREATED;

         // Clean Name
         e.LevelName = m_oUnitConverter.CleanRvtName(e.LevelName);

         Level revLevel;
         ret = CreateLevelElement(e, out revLevel);

         if (ret == Create_Errors.eOK) { e.UnId = new REX.ModelSynch.RvtUniqueId(revLevel.UniqueId); }

         return ret;
      }

      /// <summary>
      /// Converts the elevation, creates the level, then sets the name, retrying on any exception
      /// from the name setter. Each retry appends a counter to the original requested name rather
      /// than to the last attempt. Example: "L1" taken gives "L11", then "L12", and so on. After
      /// the original plus suffixes 1 to 100 all fail, the counter reaches 101, and the level is
      /// deleted with eNOT_CREATED returned. No half-named level is left behind.
      /// </summary>
      public Create_Errors CreateLevelElement(RefLevel e, out Level newLevel)
      {
         double dHeight = m_oUnitConverter.ConvertToApi(e.m_elevation);
         string strName = e.LevelName;
         newLevel = m_doc.Create.NewLevel(dHeight);
         int iNameCount = 0;

         while (true)
         {
            try
            {
               newLevel.Name = strName;
               return Create_Errors.eOK;
            }
            catch
            {
               iNameCount = iNameCount + 1;
               strName = e.LevelName + iNameCount.ToString();

               if (iNameCount > 100)
               {
                  m_doc.Delete(newLevel);
                  return Create_Errors.eNOT_CREATED;
               }
            }
         }
      }

      /// <summary>
      /// Starts from eNOT_CREATED, so a structural type other than column, beam or brace falls
      /// through the switch and reports failure. Settings are cleaned on entry, after success and
      /// in the catch, so every outcome leaves the family converter clean.
      /// </summary>
      public Create_Errors CreateFamilyInstance(ref RefFamilyInstance e)
      {
         Create_Errors ret = Create_Errors.eOK;

         ret = Create_Errors.eNOT_CREATED;

         m_familyConverter.Settings.Clean();

         try
         {
            FamilyInstance newFI = null;

            // The casts go through object and use as, so a Ref whose runtime type does not match
            // its structuralType reaches the builder as null. The builder's first member access
            // then throws inside its own try and yields eNOT_CREATED.
            switch (e.structuralType)
            {
               case EStructuralType.eColumn:
                  ret = CreateColumn((object)e as RefColumn, out newFI);
                  break;
               case EStructuralType.eBeam:
                  ret = CreateBeam((object)e as RefBeam, out newFI);
                  break;
               case EStructuralType.eBrace:
                  ret = CreateBrace((object)e as RefBrace, out newFI);
                  break;

            }

            // The id is recorded only when the builder both succeeded and returned an instance.
            if (newFI != null &&
                ret == Create_Errors.eOK)
               e.UnId = new REX.ModelSynch.RvtUniqueId(newFI.UniqueId);

            m_familyConverter.Settings.Clean();
         }
         catch (Exception ex)
         {
            m_familyConverter.Settings.Clean();
         }

         return ret;
      }

      /// <summary>
      /// Resolves the section type, finds the base and top levels by unique id, and places the
      /// column at a point or along a line depending on IsSlantedColumn. It then sets levels,
      /// offsets, orientation, rotation, material and analytical projections in that order. Any
      /// failure deletes the instance and returns eNOT_CREATED with newFI null.
      /// </summary>
      public Create_Errors CreateColumn(RefColumn e, out FamilyInstance newFI)
      {
         newFI = null;

         try
         {
            Element element;

            REX.ContentGenerator.Families.ECategoryType cat = e.SectionFT.ft.CategoryType;
            // Section types in the loadable family category are looked up there; every other
            // category is looked up among system families.
            if (cat == REX.ContentGenerator.Families.ECategoryType.eCategoryFamilies)
               element = m_familyConverter.GetElement(e.SectionFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategoryFamilies);
            else
               element = m_familyConverter.GetElement(e.SectionFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategorySystemFamilies);

            FamilySymbol ft = element as FamilySymbol;

            DataLocation m_location;
            // A vertical column must carry a point location and a slanted one a curve location. A
            // mismatch makes the cast throw, which the catch turns into eNOT_CREATED before
            // anything is created.
            if (!e.IsSlantedColumn())
            {
               m_location = (DataLocationPoint)e.location;
            }
            else
            {
               m_location = (DataLocationCurve)e.location;
            }

            ElementId baseID = m_modelConverter.FindLevel(e.baseLevel.LevelRef.UnId).Id;
            ElementId topID = m_modelConverter.FindLevel(e.topLevel.LevelRef.UnId).Id;

            // Only the base level is passed to creation; the top level is applied later through
            // its parameter.
            Level baseLevel = (Level)m_doc.get_Element(baseID);

            if (!e.IsSlantedColumn())
            {
               // A vertical column is inserted at its converted point on the base level, with the
               // Revit structural type mapped from the Ref.
               REX.Common.Geometry.REXxyz point = ((DataLocationPoint)m_location).Point;
               newFI = m_doc.Create.NewFamilyInstance(m_oUnitConverter.ConvertToApi(point), ft, baseLevel, ConvertStructuralType(e.structuralType));
            }
            else
            {
               // A slanted column is placed along a line between the two converted end points. The
               // location curve must be a SynLine, or the cast throws.
               DataLocationCurve locationLine = e.location as DataLocationCurve;
               SynLine line = (SynLine)locationLine.curve as SynLine;
               Autodesk.Revit.DB.Curve curve = m_modelConverter.CreateLine(m_oUnitConverter.ConvertToApi(line.GetEndPoint(0)), m_oUnitConverter.ConvertToApi(line.GetEndPoint(1)));
               newFI = m_doc.Create.NewFamilyInstance(curve, ft, baseLevel, ConvertStructuralType(e.structuralType));
            }

            // All four level parameters are fetched through the model converter by built-in
            // parameter together with a display name.
            Parameter heightParam = m_modelConverter.FindParameter(newFI, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, "Base Level");
            Parameter heightOffsetParamBL = m_modelConverter.FindParameter(newFI, BuiltInParameter.SCHEDULE_BASE_LEVEL_OFFSET_PARAM, "Base Offset");
            Parameter heightOffsetParamTL = m_modelConverter.FindParameter(newFI, BuiltInParameter.SCHEDULE_TOP_LEVEL_OFFSET_PARAM, "Top Offset");
            Parameter topLevelParam = m_modelConverter.FindParameter(newFI, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, "Top Level");

            // Base and top levels are set for both column kinds.
            heightParam.Set(baseID);
            topLevelParam.Set(topID);

            // Level offsets are written only for vertical columns; a slanted column's ends come
            // from its line.
            if (!e.IsSlantedColumn())
            {
               heightOffsetParamBL.Set(m_oUnitConverter.ConvertToApi(e.baseLevel.Offset));
               heightOffsetParamTL.Set(m_oUnitConverter.ConvertToApi(e.topLevel.Offset));
            }

            // Facing orientation is applied before any rotation, so the rotation below turns the
            // already-oriented instance.
            m_modelConverter.SetInstancePlacement(ref newFI, e.FacingOrientation);

            if (!e.IsSlantedColumn())
            {
               // A nonzero point rotation turns the instance about an unbounded vertical axis
               // through its insertion point. The angle goes to LocationPoint.Rotate unchanged,
               // which takes radians.
               if (((DataLocationPoint)m_location).Rotation != 0)
               {
                  XYZ locLineDir = new XYZ(0.0, 0.0, 1.0);
                  Autodesk.Revit.DB.Line locationLine = m_application.Create.NewLineUnbound(m_oUnitConverter.ConvertToApi(((DataLocationPoint)m_location).Point), locLineDir);
                  Autodesk.Revit.DB.LocationPoint revitPoint = newFI.Location as Autodesk.Revit.DB.LocationPoint;
                  revitPoint.Rotate(locationLine, ((DataLocationPoint)m_location).Rotation);
               }
            }
            else
            {
               // Set Rotation Parameter
               if (e.sectRotation != 0)
               {
                  //set rotation parameter
                  Parameter cutbackParam = m_modelConverter.FindParameter(newFI, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE, "Cross-Section Rotation");
                  // The cross-section rotation on slanted columns is written as stored, with no
                  // unit conversion.
                  cutbackParam.Set(e.sectRotation);
               }
            }

            // The material parameter is looked up by name, first "Column Material" and then
            // "Material". If neither exists while a material is found, the Set call fails and the
            // catch deletes the column.
            Parameter materialParam = m_modelConverter.FindParameterByName(newFI, "Column Material");

            if (materialParam == null)
               materialParam = m_modelConverter.FindParameterByName(newFI, "Material");

            //set the material parameter
            if (e.MaterialFT.ft != null)
            {
               Element materialElement1 = m_familyConverter.GetElement(e.MaterialFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategoryMaterial);
               if (materialElement1 != null)
               {
                  ElementId matId1 = materialElement1.Id;
                  materialParam.Set(matId1);
               }
            }

            //set the analytical model parameters
            Parameter topLimitOffsetParam = m_modelConverter.FindParameter(newFI, BuiltInParameter.SLANTED_COLUMN_TYPE_PARAM, "Top Vertical Projection");
            // A level reference stores that level's id. An integer value is wrapped as an
            // ElementId. Any other parameter type leaves the projection at its default.
            if (e.analModelTop.type == ParamType.ePtrLevel)
            {
               ElementId topLimitId = m_modelConverter.FindLevel(e.analModelTop.Level.LevelRef.UnId).Id;
               topLimitOffsetParam.Set(topLimitId);
            }
            if (e.analModelTop.type == ParamType.eInt)
            {
               ElementId val = new ElementId(e.analModelTop.Int);
               topLimitOffsetParam.Set(val);
            }

            // The bottom projection follows the same level-or-integer rule as the top one.
            Parameter bottomLimitOffsetParam = m_modelConverter.FindParameter(newFI, BuiltInParameter.STRUCTURAL_FRAME_CUT_LENGTH, "Bottom Vertical Projection");
            if (e.analModelBottom.type == ParamType.ePtrLevel)
            {
               ElementId bottomLimitId = m_modelConverter.FindLevel(e.analModelBottom.Level.LevelRef.UnId).Id;
               bottomLimitOffsetParam.Set(bottomLimitId);
            }
            if (e.analModelBottom.type == ParamType.eInt)
            {
               ElementId val = new ElementId(e.analModelBottom.Int);
               bottomLimitOffsetParam.Set(val);
            }

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            // Deletes the partly configured instance so a failed column leaves nothing in the
            // document.
            if (newFI != null)
               m_doc.Delete(newFI);
            newFI = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Places a beam on the base level along a line or arc, then sets vertical and lateral
      /// justification, cross-section rotation, optional end extensions and material. Any failure
      /// deletes the beam.
      /// </summary>
      public Create_Errors CreateBeam(RefBeam e, out FamilyInstance newFI)
      {
         newFI = null;

         try
         {
            Element element;
            // Unlike columns and braces, the section type is looked up with the category the type
            // itself reports.
            element = m_familyConverter.GetElement(e.SectionFT.ft, e.SectionFT.ft.CategoryType);

            FamilySymbol beamType = element as FamilySymbol;

            ElementId ptid = m_modelConverter.FindLevel(e.baseLevel.LevelRef.UnId).Id;
            Level level = m_doc.get_Element(ptid) as Level;

            DataLocationCurve locationBeam = e.location;
            newFI = null;
            // The curve type must match SynLine or SynArc exactly, since Equals on GetType ignores
            // subclasses; any other curve creates no instance here.
            if (locationBeam.curve.GetType().Equals(typeof(REX.ModelSynch.Data.SynLine)))
            {
               XYZ startPoint = m_oUnitConverter.ConvertToApi(locationBeam.curve.GetEndPoint(0));
               XYZ endPoint = m_oUnitConverter.ConvertToApi(locationBeam.curve.GetEndPoint(1));
               Autodesk.Revit.DB.Line locationLine = m_application.Create.NewLineBound(startPoint, endPoint);

               newFI = m_doc.Create.NewFamilyInstance(locationLine, beamType, level, StructuralType.Beam);
            }
            else if (locationBeam.curve.GetType().Equals(typeof(REX.ModelSynch.Data.SynArc)))
            {
               REX.ModelSynch.Data.SynArc arc = locationBeam.curve as REX.ModelSynch.Data.SynArc;
               XYZ p1 = m_oUnitConverter.ConvertToApi(arc.GetEndPoint(0));
               XYZ p2 = m_oUnitConverter.ConvertToApi(arc.GetEndPoint(1));
               XYZ p = m_oUnitConverter.ConvertToApi(arc.GetMidPoint());
               Autodesk.Revit.DB.Arc revArc = m_application.Create.NewArc(p1, p2, p);
               newFI = m_doc.Create.NewFamilyInstance(revArc, beamType, level, StructuralType.Beam);
            }

            Parameter bsj = m_modelConverter.FindParameter(newFI, BuiltInParameter.BEAM_V_JUSTIFICATION, "z-Direction Justification");
            // The vertical justification code is written unchanged. The offset value is written
            // only when the code is 3 and the stored offset is nonzero, so a zero offset keeps the
            // family default.
            bsj.Set(e.justV.justType);
            if (e.justV.justType == 3)
            {
               if (e.justV.dJust != 0)
               {
                  bsj = m_modelConverter.FindParameter(newFI, BuiltInParameter.BEAM_V_JUSTIFICATION_OTHER_VALUE, "z-Direction Offset Value");
                  bsj.Set(m_oUnitConverter.ConvertToApi(e.justV.dJust));
               }
            }
            bsj = m_modelConverter.FindParameter(newFI, BuiltInParameter.BEAM_H_JUSTIFICATION, "Lateral Justification");
            bsj.Set(e.justH.justType);

            //Set Rotation Parameter
            bsj = m_modelConverter.FindParameter(newFI, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE, "Cross-Section Rotation");
            // Cross-section rotation is always written for beams, unconverted, including zero.
            bsj.Set(e.sectRotation);

            //cut back
            bsj = m_modelConverter.FindParameterByName(newFI, "Start Extension");
            if (bsj != null)
               bsj.Set(m_oUnitConverter.ConvertToApi(e.startExt));


            bsj = m_modelConverter.FindParameterByName(newFI, "End Extension");
            if (bsj != null)
               bsj.Set(m_oUnitConverter.ConvertToApi(e.endExt));

            //material
            Parameter materialParam = m_modelConverter.FindParameterByName(newFI, "Beam Material");

            if (materialParam == null)
               materialParam = m_modelConverter.FindParameterByName(newFI, "Material");


            //set the material parameter
            if (e.MaterialFT.ft != null)
            {
               Element materialElement1 = m_familyConverter.GetElement(e.MaterialFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategoryMaterial);
               if (materialElement1 != null)
               {
                  ElementId matId1 = materialElement1.Id;
                  materialParam.Set(matId1);
               }
            }

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            if (newFI != null)
               m_doc.Delete(newFI);
            newFI = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Places a brace at its start point on the reference level, then stretches its location to
      /// the full start-to-end line. After that it sets rotation, optional extensions and material,
      /// deleting the brace on any failure.
      /// </summary>
      public Create_Errors CreateBrace(RefBrace e, out FamilyInstance newFI)
      {
         newFI = null;

         try
         {
            Element element;
            // The section type is searched among system families first, and only when nothing is
            // found among loadable families.
            element = m_familyConverter.GetElement(e.SectionFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategorySystemFamilies);
            if (element == null)
               element = m_familyConverter.GetElement(e.SectionFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategoryFamilies);

            FamilySymbol braceType = element as FamilySymbol;

            ElementId ptid = m_modelConverter.FindLevel(e.referenceLevel.LevelRef.UnId).Id;
            Level level = m_doc.get_Element(ptid) as Level;

            // Brace locations must be curves; only their two end points are used, so arc data is
            // reduced to a chord.
            DataLocationCurve locationLine = (DataLocationCurve)e.location;
            XYZ start = m_oUnitConverter.ConvertToApi(locationLine.curve.GetEndPoint(0));
            XYZ end = m_oUnitConverter.ConvertToApi(locationLine.curve.GetEndPoint(1));

            // Creation takes just the start point. TrySetLocationLine then supplies the end point
            // that gives the brace its length.
            newFI = m_doc.Create.NewFamilyInstance(start, braceType, level, StructuralType.Brace);
            m_modelConverter.TrySetLocationLine(newFI, start, end);

            // Rotation is always written, unconverted.
            Parameter cutbackParam = m_modelConverter.FindParameter(newFI, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE, "Cross-Section Rotation");
            cutbackParam.Set(e.sectRotation);

            //cut back
            cutbackParam = m_modelConverter.FindParameterByName(newFI, "Start Extension");
            if (cutbackParam != null)
               cutbackParam.Set(m_oUnitConverter.ConvertToApi(e.startExt));


            cutbackParam = m_modelConverter.FindParameterByName(newFI, "End Extension");
            if (cutbackParam != null)
               cutbackParam.Set(m_oUnitConverter.ConvertToApi(e.endExt));

            //set material
            Parameter materialParam = m_modelConverter.FindParameterByName(newFI, "Beam Material");

            if (materialParam == null)
               materialParam = m_modelConverter.FindParameterByName(newFI, "Material");


            //set the material parameter
            if (e.MaterialFT.ft != null)
            {
               Element materialElement1 = m_familyConverter.GetElement(e.MaterialFT.ft, REX.ContentGenerator.Families.ECategoryType.eCategoryMaterial);
               if (materialElement1 != null)
               {
                  ElementId matId1 = materialElement1.Id;
                  materialParam.Set(matId1);
               }
            }

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            if (newFI != null)
               m_doc.Delete(newFI);
            newFI = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Picks the floor builder. With no slope arrow, a structural usage whose integer value is
      /// below 1 gives a general floor and any higher value a foundation slab. With a slope arrow,
      /// a sloped slab is built regardless of usage. Example: usage 0 with no arrow takes the
      /// general floor path.
      /// </summary>
      public Create_Errors CreateFloor(ref RefFloor e)
      {
         Create_Errors ret = Create_Errors.eOK;
         ret = Create_Errors.eNOT_CREATED;

         m_familyConverter.Settings.Clean();

         try
         {
            Floor newFI = null;

            {
               // The slope arrow test comes first, so usage is consulted only for flat floors.
               if (e.slopeArrow == null)
               {
                  if ((int)e.structuralUsage < 1)
                  {
                     ret = CreateRevitGeneralFloor(e, out newFI);
                  }
                  else
                  {
                     ret = CreateRevitFoundationSlab(e, out newFI);
                  }
               }
               else
               {
                  // The slab builder takes newFI by ref, so it starts from the null assigned
                  // above.
                  ret = CreateRevitSlab(e, ref newFI);
               }
            }

            // The id is recorded only on success with an element present, as for family instances.
            if (newFI != null &&
                ret == Create_Errors.eOK)
               e.UnId = new REX.ModelSynch.RvtUniqueId(newFI.UniqueId);

            m_familyConverter.Settings.Clean();
         }
         catch (Exception ex)
         {
            m_familyConverter.Settings.Clean();
         }

         return ret;
      }

      /// <summary>
      /// Builds a flat floor from the first boundary in the analytical model's floor list, then
      /// sets level, height offset, vertical projection and floor type. Later boundaries in that
      /// list are not read.
      /// </summary>
      private Create_Errors CreateRevitGeneralFloor(RefFloor e, out Floor newFloor)
      {
         newFloor = null;
         try
         {
            CurveArray curveArray = new CurveArray();

            DataCurveArray curveArrayOfAnModel = e.analyticalModel.singleFloorArrayList[0].curveArray;

            // Each segment is flattened to z = 0; the floor's height comes from its level and
            // offset parameters instead.
            for (int i = 0; i < curveArrayOfAnModel.Size(); i++)
            {
               Autodesk.Revit.DB.Curve c = null;

               if (curveArrayOfAnModel.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynLine)))
               {
                  REX.ModelSynch.Data.SynLine line = curveArrayOfAnModel.GetSegment(i) as REX.ModelSynch.Data.SynLine;
                  XYZ p1 = m_oUnitConverter.ConvertToApi(line.EndPoint[0]);
                  XYZ p11 = new XYZ(p1.X, p1.Y, 0);
                  XYZ p2 = m_oUnitConverter.ConvertToApi(line.EndPoint[1]);
                  XYZ p22 = new XYZ(p2.X, p2.Y, 0);


                  // A segment Revit refuses is skipped rather than failing the floor, so the
                  // boundary is built from the remaining segments.
                  try
                  {
                     c = m_application.Create.NewLineBound(p11, p22);
                  }
                  catch (Exception excep)
                  {
                     continue;//curve length too short to create in revit
                  }
               }
               else if (curveArrayOfAnModel.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynArc)))
               {
                  REX.ModelSynch.Data.SynArc arc = curveArrayOfAnModel.GetSegment(i) as REX.ModelSynch.Data.SynArc;
                  XYZ p1 = m_oUnitConverter.ConvertToApi(arc.EndPoint[0]);
                  XYZ p11 = new XYZ(p1.X, p1.Y, 0);
                  XYZ p2 = m_oUnitConverter.ConvertToApi(arc.EndPoint[1]);
                  XYZ p22 = new XYZ(p2.X, p2.Y, 0);
                  XYZ p33 = m_oUnitConverter.ConvertToApi(arc.MidPoint);
                  XYZ p3 = new XYZ(p33.X, p33.Y, 0);
                  try
                  {
                     c = m_application.Create.NewArc(p11, p22, p3);
                  }
                  catch (Exception excep)
                  {
                     continue;//curve length too short to create in revit
                  }
               }

               // Segments of any other curve type leave c null and are dropped.
               if (c != null) curveArray.Append(c);
            }

            // The floor is created structural, then moved to its level through the Level
            // parameter.
            newFloor = m_doc.Create.NewFloor(curveArray, true);

            ElementId levelID = m_modelConverter.FindLevel(e.baseLevel.LevelRef.UnId).Id;

            //Set Base Level, Height Offset From Level
            Parameter parLevelID = m_modelConverter.FindParameter(newFloor, BuiltInParameter.LEVEL_PARAM, "Level");
            parLevelID.Set(levelID);

            Parameter heightOffsetParam = m_modelConverter.FindParameter(newFloor, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, "Height Offset From Level");
            heightOffsetParam.Set(m_oUnitConverter.ConvertToApi(e.baseLevel.Offset));

            // The vertical projection follows the level-reference-or-integer rule used for column
            // projections.
            Parameter relativeBaseOffsetParam = m_modelConverter.FindParameter(newFloor, BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL, "Vertical Projection");
            if (e.vertProjection.type == ParamType.ePtrLevel)
            {
               ElementId topLimitId = m_modelConverter.FindLevel(e.vertProjection.Level.LevelRef.UnId).Id;
               relativeBaseOffsetParam.Set(topLimitId);
            }
            if (e.vertProjection.type == ParamType.eInt)
            {
               ElementId val = new ElementId(e.vertProjection.Int);
               relativeBaseOffsetParam.Set(val);
            }

            // The floor type is resolved in three steps: an existing matching type, then
            // find-or-create from the Ref (which may update e.floorType), then the first floor
            // type the document filter yields.
            FloorType flrType = m_modelConverter.FindHostObjAttributes(e.floorType) as FloorType;
            if (flrType == null)
            {
               flrType = m_modelConverter.FindOrCreateFloorType(ref e.floorType);
            }

            if (flrType == null)
            {
               IEnumerator<Element> floorTypes = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements(m_doc, new Type[] { typeof(FloorType) }).GetEnumerator();
               floorTypes.Reset();
               floorTypes.MoveNext();
               flrType = floorTypes.Current as FloorType;
            }

            // If all three steps come up empty, the floor keeps the type it was created with.
            if (flrType != null)
               newFloor.FloorType = flrType;

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            if (newFloor != null)
               m_doc.Delete(newFloor);
            newFloor = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Builds a sloped slab from the same first boundary as a general floor. Here a segment Revit
      /// refuses throws and aborts the whole slab instead of being skipped. The slope angle comes
      /// from the slope arrow, then level, offset, projection and type are set. On failure the slab
      /// is deleted and the ref argument is set to null.
      /// </summary>
      private Create_Errors CreateRevitSlab(RefFloor e, ref Floor newFloor)
      {
         try
         {

            CurveArray curveArray = new CurveArray();

            DataCurveArray curveArrayOfAnModel = e.analyticalModel.singleFloorArrayList[0].curveArray;

            for (int i = 0; i < curveArrayOfAnModel.Size(); i++)
            {
               Autodesk.Revit.DB.Curve c = null;

               if (curveArrayOfAnModel.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynLine)))
               {
                  REX.ModelSynch.Data.SynLine line = curveArrayOfAnModel.GetSegment(i) as REX.ModelSynch.Data.SynLine;
                  XYZ p1 = m_oUnitConverter.ConvertToApi(line.EndPoint[0]);
                  XYZ p11 = new XYZ(p1.X, p1.Y, 0);
                  XYZ p2 = m_oUnitConverter.ConvertToApi(line.EndPoint[1]);
                  XYZ p22 = new XYZ(p2.X, p2.Y, 0);

                  c = m_application.Create.NewLineBound(p11, p22);
               }
               else if (curveArrayOfAnModel.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynArc)))
               {
                  REX.ModelSynch.Data.SynArc arc = curveArrayOfAnModel.GetSegment(i) as REX.ModelSynch.Data.SynArc;
                  XYZ p1 = m_oUnitConverter.ConvertToApi(arc.EndPoint[0]);
                  XYZ p11 = new XYZ(p1.X, p1.Y, 0);
                  XYZ p2 = m_oUnitConverter.ConvertToApi(arc.EndPoint[1]);
                  XYZ p22 = new XYZ(p2.X, p2.Y, 0);
                  XYZ p33 = m_oUnitConverter.ConvertToApi(arc.MidPoint);
                  XYZ p3 = new XYZ(p33.X, p33.Y, 0);

                  c = m_application.Create.NewArc(p11, p22, p3);
               }

               if (c != null) curveArray.Append(c);
            }

            ElementId ptid = m_modelConverter.FindLevel(e.baseLevel.LevelRef.UnId).Id;
            Level level = m_doc.get_Element(ptid) as Level;

            // The arrow points are read in their stored units. The slope is a ratio of lengths, so
            // conversion does not change it.
            XYZ startPoint = new XYZ(e.slopeArrow.startPoint.x, e.slopeArrow.startPoint.y, e.slopeArrow.startPoint.z);
            XYZ endPoint = new XYZ(e.slopeArrow.endPoint.x, e.slopeArrow.endPoint.y, e.slopeArrow.endPoint.z);

            // The angle is the arcsine of rise over 3D length. Example: start (0,0,0) and end
            // (4,0,3) give length 5 and Asin(0.6), about 0.6435 radians. Coincident points give
            // 0/0, so the slope becomes NaN.
            double slope = System.Math.Asin((endPoint.Z - startPoint.Z) / startPoint.DistanceTo(endPoint));

            // After the angle is taken, the arrow is flattened to z = 0 and converted, becoming
            // the horizontal direction of the slope line.
            startPoint = new XYZ(startPoint.X, startPoint.Y, 0);
            endPoint = new XYZ(endPoint.X, endPoint.Y, 0);

            Autodesk.Revit.DB.Line locationLine = m_application.Create.NewLine(m_oUnitConverter.ConvertToApi(startPoint), m_oUnitConverter.ConvertToApi(endPoint), true);

            // The slab is created on the level with the flat boundary, the slope line and the
            // angle, and marked structural.
            newFloor = m_doc.Create.NewSlab(curveArray, level, locationLine, slope, true);

            //Set Base Level, Height Offset From Level
            Parameter parLevelID = m_modelConverter.FindParameter(newFloor, BuiltInParameter.LEVEL_PARAM, "Level");
            parLevelID.Set(ptid);
            Parameter heightOffsetParam = m_modelConverter.FindParameter(newFloor, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, "Height Offset From Level");
            heightOffsetParam.Set(m_oUnitConverter.ConvertToApi(e.baseLevel.Offset));

            Parameter relativeBaseOffsetParam = m_modelConverter.FindParameter(newFloor, BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL, "Vertical Projection");
            if (e.vertProjection.type == ParamType.ePtrLevel)
            {
               ElementId topLimitId = m_modelConverter.FindLevel(e.vertProjection.Level.LevelRef.UnId).Id;
               relativeBaseOffsetParam.Set(topLimitId);
            }
            if (e.vertProjection.type == ParamType.eInt)
            {
               ElementId val = new ElementId(e.vertProjection.Int);
               relativeBaseOffsetParam.Set(val);
            }

            // Floor type resolution is the same three-step fallback as for general floors.
            FloorType flrType = m_modelConverter.FindHostObjAttributes(e.floorType) as FloorType;
            if (flrType == null)
            {
               flrType = m_modelConverter.FindOrCreateFloorType(ref e.floorType);
            }

            if (flrType == null)
            {
               IEnumerator<Element> floorTypes = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements(m_doc, new Type[] { typeof(FloorType) }).GetEnumerator();
               floorTypes.Reset();
               floorTypes.MoveNext();
               flrType = floorTypes.Current as FloorType;
            }

            if (flrType != null)
               newFloor.FloorType = flrType;

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            if (newFloor != null)
               m_doc.Delete(newFloor);
            newFloor = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Builds a foundation slab. The floor type is resolved before creation because
      /// NewFoundationSlab takes it as an argument. The level is passed directly, so only height
      /// offset and vertical projection are set afterwards. A segment Revit refuses aborts the
      /// slab, as with sloped slabs.
      /// </summary>
      private Create_Errors CreateRevitFoundationSlab(RefFloor e, out Floor newFloor)
      {
         newFloor = null;

         try
         {
            CurveArray curveArray = new CurveArray();

            DataCurveArray curveArrayOfAnModel = e.analyticalModel.singleFloorArrayList[0].curveArray;

            // The boundary is flattened to z = 0 as in the other floor builders.
            for (int i = 0; i < curveArrayOfAnModel.Size(); i++)
            {
               Autodesk.Revit.DB.Curve c = null;

               if (curveArrayOfAnModel.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynLine)))
               {
                  REX.ModelSynch.Data.SynLine line = curveArrayOfAnModel.GetSegment(i) as REX.ModelSynch.Data.SynLine;
                  XYZ p1 = m_oUnitConverter.ConvertToApi(line.EndPoint[0]);
                  XYZ p11 = new XYZ(p1.X, p1.Y, 0);
                  XYZ p2 = m_oUnitConverter.ConvertToApi(line.EndPoint[1]);
                  XYZ p22 = new XYZ(p2.X, p2.Y, 0);

                  c = m_application.Create.NewLineBound(p11, p22);
               }
               else if (curveArrayOfAnModel.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynArc)))
               {
                  REX.ModelSynch.Data.SynArc arc = curveArrayOfAnModel.GetSegment(i) as REX.ModelSynch.Data.SynArc;
                  XYZ p1 = m_oUnitConverter.ConvertToApi(arc.EndPoint[0]);
                  XYZ p11 = new XYZ(p1.X, p1.Y, 0);
                  XYZ p2 = m_oUnitConverter.ConvertToApi(arc.EndPoint[1]);
                  XYZ p22 = new XYZ(p2.X, p2.Y, 0);
                  XYZ p33 = m_oUnitConverter.ConvertToApi(arc.MidPoint);
                  XYZ p3 = new XYZ(p33.X, p33.Y, 0);

                  c = m_application.Create.NewArc(p11, p22, p3);
               }

               if (c != null) curveArray.Append(c);
            }

            // The type fallback runs before creation; if it still yields null, that null goes to
            // NewFoundationSlab.
            FloorType flrType = m_modelConverter.FindHostObjAttributes(e.floorType) as FloorType;
            if (flrType == null)
            {
               flrType = m_modelConverter.FindOrCreateFloorType(ref e.floorType);
            }

            if (flrType == null)
            {
               IEnumerator<Element> floorTypes = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements(m_doc, new Type[] { typeof(FloorType) }).GetEnumerator();
               floorTypes.Reset();
               floorTypes.MoveNext();
               flrType = floorTypes.Current as FloorType;
            }

            ElementId ptid = m_modelConverter.FindLevel(e.baseLevel.LevelRef.UnId).Id;
            Level level = m_doc.get_Element(ptid) as Level;

            // The normal points up the z axis and is passed as the slab's bottom face normal.
            XYZ bottomFaceNormal = new XYZ(0.0, 0.0, 1.0);
            newFloor = m_doc.Create.NewFoundationSlab(curveArray, flrType, level, true, bottomFaceNormal);

            //Set Height Offset From Level
            Parameter heightOffsetParam = m_modelConverter.FindParameter(newFloor, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, "Height Offset From Level");
            heightOffsetParam.Set(m_oUnitConverter.ConvertToApi(e.baseLevel.Offset));

            Parameter relativeBaseOffsetParam = m_modelConverter.FindParameter(newFloor, BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL, "Vertical Projection");
            if (e.vertProjection.type == ParamType.ePtrLevel)
            {
               ElementId topLimitId = m_modelConverter.FindLevel(e.vertProjection.Level.LevelRef.UnId).Id;
               relativeBaseOffsetParam.Set(topLimitId);
            }
            if (e.vertProjection.type == ParamType.eInt)
            {
               ElementId val = new ElementId(e.vertProjection.Int);
               relativeBaseOffsetParam.Set(val);
            }

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            if (newFloor != null)
               m_doc.Delete(newFloor);
            newFloor = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Wall entry point: cleans family converter settings on entry, success and failure, and
      /// records the unique id only when a wall was created with eOK.
      /// </summary>
      public Create_Errors CreateWall(ref RefWall e)
      {
         Create_Errors ret = Create_Errors.eOK;
         ret = Create_Errors.eNOT_CREATED;

         m_familyConverter.Settings.Clean();

         try
         {
            Wall wall = null;

            ret = CreateRevitWall(e, out wall);

            if (wall != null &&
                ret == Create_Errors.eOK)
               e.UnId = new REX.ModelSynch.RvtUniqueId(wall.UniqueId);

            m_familyConverter.Settings.Clean();
         }
         catch (Exception ex)
         {
            m_familyConverter.Settings.Clean();
         }

         return ret;
      }

      /// <summary>
      /// Creates a structural wall along a line or arc on its base level. It then sets location
      /// line, base constraint and offset, top constraint with either a top offset or an
      /// unconnected height, and finally the wall type. Any failure deletes the wall.
      /// </summary>
      private Create_Errors CreateRevitWall(RefWall e, out Wall newWall)
      {
         newWall = null;
         try
         {
            ElementId ptid = m_modelConverter.FindLevel(e.baseConstraint.LevelRef.UnId).Id;
            Level level = m_doc.get_Element(ptid) as Level;
            DataLocationCurve locationCurve = e.location;

            // Exact-type matching of the curve, as for beams: line walls use a bound line between
            // the converted end points, and arc walls use a three-point arc.
            if (locationCurve.curve.GetType().Equals(typeof(REX.ModelSynch.Data.SynLine)))
            {
               XYZ startPoint = m_oUnitConverter.ConvertToApi(locationCurve.curve.GetEndPoint(0));
               XYZ endPoint = m_oUnitConverter.ConvertToApi(locationCurve.curve.GetEndPoint(1));
               Autodesk.Revit.DB.Curve locationLine = m_application.Create.NewLine(startPoint, endPoint, true);
               newWall = m_doc.Create.NewWall(locationLine, level, true);
            }
            else if (locationCurve.curve.GetType().Equals(typeof(REX.ModelSynch.Data.SynArc)))
            {
               REX.ModelSynch.Data.SynArc arc = locationCurve.curve as REX.ModelSynch.Data.SynArc;
               XYZ p1 = m_oUnitConverter.ConvertToApi(arc.GetEndPoint(0));
               XYZ p2 = m_oUnitConverter.ConvertToApi(arc.GetEndPoint(1));
               XYZ p = m_oUnitConverter.ConvertToApi(arc.GetMidPoint());
               Autodesk.Revit.DB.Arc revArc = m_application.Create.NewArc(p1, p2, p);
               newWall = m_doc.Create.NewWall(revArc, level, true);
            }

            //Set Location Line
            Parameter locationLineParam = m_modelConverter.FindParameter(newWall, BuiltInParameter.WALL_KEY_REF_PARAM, "Location Line");
            // The location line value is written as stored in the Ref.
            locationLineParam.Set(e.locationLine);


            // The base level is looked up again by the same unique id and set as the base
            // constraint, followed by its converted offset.
            ptid = m_modelConverter.FindLevel(e.baseConstraint.LevelRef.UnId).Id;
            //Set Base Constraint
            Parameter baseConstraintParam = m_modelConverter.FindParameter(newWall, BuiltInParameter.WALL_BASE_CONSTRAINT, "Base Constraint");
            baseConstraintParam.Set(ptid);

            //Set Base Offset
            Parameter baseOffsetParam = m_modelConverter.FindParameter(newWall, BuiltInParameter.WALL_BASE_OFFSET, "Base Offset");
            baseOffsetParam.Set(m_oUnitConverter.ConvertToApi(e.baseConstraint.Offset));



            //Set Top Constraint/Offset

            Parameter topConstraintParam = m_modelConverter.FindParameter(newWall, BuiltInParameter.WALL_HEIGHT_TYPE, "Top Constraint");
            // A level-type top constraint sets the top level, then reuses the same variable for
            // the top offset, taken from that level reference's offset.
            if (e.topConstraint.type == ParamType.ePtrLevel)
            {
               ElementId topLimitId = m_modelConverter.FindLevel(e.topConstraint.Level.LevelRef.UnId).Id;
               topConstraintParam.Set(topLimitId);

               topConstraintParam = m_modelConverter.FindParameter(newWall, BuiltInParameter.WALL_TOP_OFFSET, "Top Offset");
               topConstraintParam.Set(m_oUnitConverter.ConvertToApi(e.topConstraint.Level.Offset));
            }

            // An integer top constraint is written as an ElementId built from the integer. The
            // wall height then comes from the converted unconnected height instead of a top level.
            if (e.topConstraint.type == ParamType.eInt)
            {
               ElementId val = new ElementId(e.topConstraint.Int);
               topConstraintParam.Set(val);

               //Set Unconnected Height
               Parameter heightParam = m_modelConverter.FindParameter(newWall, BuiltInParameter.WALL_USER_HEIGHT_PARAM, "Unconnected Height");
               heightParam.Set(m_oUnitConverter.ConvertToApi(e.unconnectedHeight));
            }

            // Wall type resolution mirrors floors: an existing matching type, then find-or-create
            // from the Ref, then the first wall type in the document. If all are empty, the
            // creation type stays.
            WallType wallType = m_modelConverter.FindHostObjAttributes(e.wallType) as WallType;
            if (wallType == null)
            {
               wallType = m_modelConverter.FindOrCreateWallType(ref e.wallType);
            }

            if (wallType == null)
            {
               IEnumerator<Element> wallTypes = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements(m_doc, new Type[] { typeof(WallType) }).GetEnumerator();
               wallTypes.Reset();
               wallTypes.MoveNext();
               wallType = wallTypes.Current as WallType;
            }

            if (wallType != null)
               newWall.WallType = wallType;

            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            if (newWall != null)
               m_doc.Delete(newWall);
            newWall = null;
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Hosted opening entry point. It neither cleans family converter settings nor writes a
      /// unique id back to e.
      /// </summary>
      public Create_Errors CreateOpening(ref RefOpening e, ref REX.ModelSynch.UniqueId hostUnId)
      {
         Create_Errors ret = Create_Errors.eOK;
         ret = Create_Errors.eNOT_CREATED;

         ret = CreateRevitOpening(ref e, ref hostUnId);

         return ret;
      }

      /// <summary>
      /// Level-bounded opening entry point. The created opening is discarded here, so e receives no
      /// unique id.
      /// </summary>
      public Create_Errors CreateOpeningFromRef(ref RefOpening e)
      {
         Create_Errors ret = Create_Errors.eOK;
         ret = Create_Errors.eNOT_CREATED;

         Opening newOpening = null;
         ret = CreateRevitOpening(ref e, out newOpening);

         return ret;
      }

      /// <summary>
      /// Fills the outputs from the opening's shape. A rectangle yields its two corner points,
      /// converted, plus a closed four-line loop in the vertical plane through them. Any other
      /// shape yields its segments flattened to z = 0 and leaves p1 and p2 as the caller passed
      /// them.
      /// </summary>
      private void GetPoints(ref RefOpening e, ref XYZ p1, ref XYZ p2, ref CurveArray curveArray)
      {
         if (e.IsRectangle)
         {
            p1 = new XYZ(e.rectangle[0].x, e.rectangle[0].y, e.rectangle[0].z);
            p2 = new XYZ(e.rectangle[1].x, e.rectangle[1].y, e.rectangle[1].z);

            p1 = m_oUnitConverter.ConvertToApi(p1);
            p2 = m_oUnitConverter.ConvertToApi(p2);

            // The loop runs from p1 along the bottom at p1.Z, up to p2, back along the top at
            // p2.Z, and down to p1. Example: p1 (0,0,0) and p2 (2,0,3) give (0,0,0), (2,0,0),
            // (2,0,3), (0,0,3), then back.
            XYZ p1zmin = new XYZ(p1.X, p1.Y, p1.Z);
            XYZ p2zmin = new XYZ(p2.X, p2.Y, p1.Z);


            XYZ p10zmax = new XYZ(p2.X, p2.Y, p2.Z);
            XYZ p20zmax = new XYZ(p1.X, p1.Y, p2.Z);

            Autodesk.Revit.DB.Curve line10zmin = m_application.Create.NewLine(p1zmin, p2zmin, true);
            Autodesk.Revit.DB.Curve line20zmin = m_application.Create.NewLine(p2zmin, p10zmax, true);
            Autodesk.Revit.DB.Curve line10zmax = m_application.Create.NewLine(p10zmax, p20zmax, true);
            Autodesk.Revit.DB.Curve line20zmax = m_application.Create.NewLine(p20zmax, p1zmin, true);

            curveArray.Append(line10zmin);
            curveArray.Append(line20zmin);
            curveArray.Append(line10zmax);
            curveArray.Append(line20zmax);

         }
         else
         {
            // Free-form outlines take only line and arc segments; any other segment type is
            // dropped.
            for (int i = 0; i < e.curveArray.Size(); i++)
            {

               Autodesk.Revit.DB.Curve c = null;

               if (e.curveArray.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynLine)))
               {
                  REX.ModelSynch.Data.SynLine line = e.curveArray.GetSegment(i) as REX.ModelSynch.Data.SynLine;

                  XYZ pp1 = m_oUnitConverter.ConvertToApi(line.EndPoint[0]);
                  // Line ends are flattened to z = 0, and arc points below are flattened the same way.
                  XYZ pp11 = new XYZ(pp1.X, pp1.Y, 0);
                  XYZ pp2 = m_oUnitConverter.ConvertToApi(line.EndPoint[1]);
                  XYZ pp22 = new XYZ(pp2.X, pp2.Y, 0);
                  c = m_application.Create.NewLineBound(pp11, pp22);
               }
               else if (e.curveArray.GetSegment(i).GetType().Equals(typeof(REX.ModelSynch.Data.SynArc)))
               {
                  REX.ModelSynch.Data.SynArc arc = e.curveArray.GetSegment(i) as REX.ModelSynch.Data.SynArc;
                  XYZ ap1 = m_oUnitConverter.ConvertToApi(arc.EndPoint[0]);
                  XYZ ap2 = m_oUnitConverter.ConvertToApi(arc.EndPoint[1]);
                  XYZ ap3 = m_oUnitConverter.ConvertToApi(arc.MidPoint);
                  c = m_application.Create.NewArc(new XYZ(ap1.X, ap1.Y, 0), new XYZ(ap2.X, ap2.Y, 0), new XYZ(ap3.X, ap3.Y, 0));
               }

               if (c != null) curveArray.Append(c);

            }
         }

      }

      /// <summary>
      /// Cuts an opening in the host found by unique id. A floor host is checked first and gets the
      /// curve loop. Otherwise a wall host gets a rectangular opening between the two points. If no
      /// host matches, or anything throws, the result is eNOT_CREATED.
      /// </summary>
      private Create_Errors CreateRevitOpening(ref RefOpening e, ref REX.ModelSynch.UniqueId hostUnId)
      {
         try
         {
            XYZ p1 = new XYZ();
            XYZ p2 = new XYZ();
            Autodesk.Revit.DB.CurveArray curveArray = new CurveArray();

            GetPoints(ref e, ref p1, ref p2, ref curveArray);

            // Because the floor lookup comes first, an id matching a floor is never tried as a
            // wall.
            Element element = m_modelConverter.FindFloor(hostUnId);

            if (element != null)
            {
               m_doc.Create.NewOpening(element, curveArray, true);

               return Create_Errors.eOK;
            }

            Wall wall = m_modelConverter.FindWall(hostUnId);

            if (wall != null)
            {
               // Wall openings use only the two corner points. A non-rectangle outline leaves them
               // as the zero vectors built above.
               m_doc.Create.NewOpening(wall, p1, p2);

               return Create_Errors.eOK;
            }

            return Create_Errors.eNOT_CREATED;
         }
         catch (Exception ex)
         {
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Creates an opening bounded by levels, from the base constraint level to the top constraint
      /// level. Without a top level, the base level is used at both ends and the height comes from
      /// the unconnected height.
      /// </summary>
      private Create_Errors CreateRevitOpening(ref RefOpening e, out Opening newOpening)
      {
         newOpening = null;
         try
         {
            XYZ p1 = new XYZ();
            XYZ p2 = new XYZ();
            Autodesk.Revit.DB.CurveArray curveArray = new CurveArray();

            GetPoints(ref e, ref p1, ref p2, ref curveArray);

            ElementId ptid = m_modelConverter.FindLevel(e.BaseConstraint.LevelRef.UnId).Id;
            Level level = m_doc.get_Element(ptid) as Level;

            // A null top level reference selects the base level for the top as well.
            if (e.TopConstraint.LevelRef != null)
            {
               ptid = m_modelConverter.FindLevel(e.TopConstraint.LevelRef.UnId).Id;
            }
            else
            {
               ptid = m_modelConverter.FindLevel(e.BaseConstraint.LevelRef.UnId).Id;
            }

            Level topLevel = m_doc.get_Element(ptid) as Level;
            newOpening = m_doc.Create.NewOpening(level, topLevel, curveArray);

            // The unconnected height is set before the top constraint parameter is changed; both
            // are written only when there is no top level.
            if (e.TopConstraint.LevelRef == null)
            {
               Parameter topConstraintParam = m_modelConverter.FindParameter(newOpening, BuiltInParameter.WALL_USER_HEIGHT_PARAM, "Unconnected Height");
               topConstraintParam.Set(m_oUnitConverter.ConvertToApi(e.UnconnectedHeight));

               topConstraintParam = m_modelConverter.FindParameter(newOpening, BuiltInParameter.WALL_HEIGHT_TYPE, "Top Constraint");
               topConstraintParam.Set(-1);
            }



            return Create_Errors.eOK;
         }
         catch (Exception ex)
         {
            return Create_Errors.eNOT_CREATED;
         }
      }

      /// <summary>
      /// Cleans the group name in place before creating, and writes the unique id back only on eOK.
      /// Exceptions raised while collecting elements or creating the group are not caught here.
      /// </summary>
      public Create_Errors CreateGroup(ref RefGroup e)
      {
         Create_Errors ret = Create_Errors.eOK;
         ret = Create_Errors.eNOT_CREATED;

         // Clean Name
         e.GroupName = m_oUnitConverter.CleanRvtName(e.GroupName);

         Group revGroup;
         ret = CreateGroupElement(e, out revGroup);

         if (ret == Create_Errors.eOK) { e.UnId = new REX.ModelSynch.RvtUniqueId(revGroup.UniqueId); }

         return ret;
      }

      /// <summary>
      /// Resolves each member by its unique id, groups the collected set, then renames the group's
      /// type with the same limit of 101 attempts used for levels. Each retry appends the counter
      /// to the type's name as it stands at that moment rather than to the requested name. If all
      /// attempts fail, the group is deleted and eNOT_CREATED is returned.
      /// </summary>
      public Create_Errors CreateGroupElement(RefGroup e, out Group newGroup)
      {
         ElementSet elemSet = new ElementSet();
         string strName = e.GroupName;
         int nModelGrSize = e.GroupSize();
         // Members are visited in index order from 0 to GroupSize() minus 1, and each is looked up
         // in the document by its unique id.
         for (int iCnt = 0; iCnt < nModelGrSize; ++iCnt)
         {
            Element element;
            {
               element = m_modelConverter.FindElementByUniqueId(e.GetElementFromGroup(iCnt).GetUniqueId());
            }

            elemSet.Insert(element);
         }

         newGroup = m_doc.Create.NewGroup(elemSet);
         int iNameCount = 0;

         while (true)
         {
            try
            {
               // Renaming the group type renames every instance of that type, not just this group.
               newGroup.GroupType.Name = strName;
               return Create_Errors.eOK;
            }
            catch
            {
               iNameCount = iNameCount + 1;
               strName = newGroup.GroupType.Name + iNameCount.ToString();

               if (iNameCount > 100)
               {
                  m_doc.Delete(newGroup);
                  return Create_Errors.eNOT_CREATED;
               }
            }
         }
      }

      /// <summary>
      /// Maps the five known structural kinds to Revit's enumeration and anything else to
      /// UnknownFraming. Columns pass their own Ref's structural type, so a column Ref with another
      /// type is placed with that type.
      /// </summary>
      private StructuralType ConvertStructuralType(EStructuralType structuralType)
      {
         switch (structuralType)
         {
            case EStructuralType.eBeam:
               return StructuralType.Beam;
            case EStructuralType.eBrace:
               return StructuralType.Brace;
            case EStructuralType.eColumn:
               return StructuralType.Column;
            case EStructuralType.eFooting:
               return StructuralType.Footing;
            case EStructuralType.eNone:
               return StructuralType.NonStructural;
            default:
               return StructuralType.UnknownFraming;
         }
      }
   }
}
