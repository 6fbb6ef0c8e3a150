/*
 * Converts family instances from the reference model (columns, beams and braces) into steel
 * profiles in the drawing, and groups of those instances into drawing groups. CreateElement picks
 * a builder by structural type. The builder turns the instance's points, extensions, facing,
 * material and section into a SynSOLRADEXSteelProfile and hands it to the profile creator. After a
 * successful build, the new object's id is turned into a handle and stored on the instance, and
 * CreateGroup later resolves that handle back to an object id. Section, material and family names
 * come from tables passed in by the caller, so those names must be set before any element is
 * created.
 */
using System;
using System.Runtime;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rvt;
using REX.ModelSynch.Data;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using Autodesk.REX.Common;
using RBCTCOMSERVERLib;
using SOLRADEX.GardeTro.RBCSGeometry;
using SOLRADEX.RbcrCommon.Types;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelCreate
    {
        private IRbctAutoCAD m_AutoCad;
        private IRbctRcad m_RCAD;
        /// <summary>
        /// Turns model lengths and points into drawing units; the constructor picks metric or
        /// imperial scaling.
        /// </summary>
        SynSOLRADEXSteelUnitConverter m_converter;
        SynSOLRADEXSteelProfileCreator m_profileCreator;
        SynSOLRADEXSteelUtils m_utils;
        /// <summary>
        /// Shared lookup tables given by the caller; the builders only read names from them,
        /// through GetSOLRADEXName.
        /// </summary>
        SynSOLRADEXSteelSections m_sections;
        SynSOLRADEXSteelMaterials m_materials;
        SynSOLRADEXSteelFamilies m_families;
        SynSOLRADEXSteelGroupCreator m_group_creator;

        public SynSOLRADEXSteelCreate(ref CadObjProxy A_Cad, ref REXFamilyConverter rfc, ref SynSOLRADEXSteelSections sections, ref SynSOLRADEXSteelMaterials materials, ref SynSOLRADEXSteelFamilies families)
        {
            m_AutoCad = (IRbctAutoCAD)A_Cad.GetComAutoCAD();
            m_RCAD = (IRbctRcad)A_Cad.GetComRcad();
            // The drawing's MEASUREMENT variable decides the units: 1 selects a metric converter,
            // and any other value selects imperial.
            short nMeasyrement = (short)m_AutoCad.ActiveDocument.GetVariable("MEASUREMENT");
            bool bMetric;
            if (nMeasyrement == 1)
                bMetric = true;
            else
                bMetric = false;
            m_converter = new SynSOLRADEXSteelUnitConverter(bMetric);
            // The helper objects all get the same proxy, so they all work on the same drawing as
            // this class.
            m_profileCreator = new SynSOLRADEXSteelProfileCreator(ref A_Cad);
            m_utils = new SynSOLRADEXSteelUtils(ref A_Cad, ref rfc);
            m_sections = sections;
            m_materials = materials;
            m_families = families;
            m_group_creator = new SynSOLRADEXSteelGroupCreator(ref A_Cad);
        }

        #region ACTUAL CREATE METHODS
        public Create_Errors CreateElement(ref RefFamilyInstance refFamInst)
        {
            Create_Errors creatErrRet = Create_Errors.eOK;

            // The result starts as eNOT_CREATED, so a structural type that is not column, beam or
            // brace falls through the switch and returns that value.
            creatErrRet = Create_Errors.eNOT_CREATED;

            // One profile object is filled by the chosen builder; its id is read back here once
            // the builder reports success.
            SynSOLRADEXSteelProfile prof = new SynSOLRADEXSteelProfile();

            try
            {
                switch (refFamInst.structuralType)
                {
                    case EStructuralType.kColumn:
                        creatErrRet = createColumn(refFamInst as RefColumn, ref prof);
                        break;

                    case EStructuralType.kBeam:
                        creatErrRet = createBeam(refFamInst as RefBeam, ref prof);
                        break;

                    case EStructuralType.kBrace:
                        creatErrRet = createBrace(refFamInst as RefBrace, ref prof);
                        break;
                }
                if (creatErrRet == Create_Errors.eOK)
                {
                    // The builder's call to the profile creator set prof.id. The id is turned into
                    // the object's handle, which CreateGroup needs later to find this element
                    // again.
                    IRbctAcadObject obj = m_AutoCad.ActiveDocument.ObjectIdToObject((int)prof.id);
                    refFamInst.UnId = new SolradexUniqueId(obj.Handle);
                }
            }
            catch (Exception )
            {

            }
            finally
            {
            }

            return creatErrRet;
        }
        private Create_Errors createColumn(RefColumn column, ref SynSOLRADEXSteelProfile prof)
        {
              Create_Errors result;
              try
              {
                   Point3d startPoint = new Point3d(), endPoint = new Point3d();
                   double elevationTMP = 0, offsetTMP = 0;
                  
                   // A straight column uses its single plan point for both ends; only Z differs.
                   // For example, a base level at 3000 with offset 100 gives start Z 3100, and a
                   // top level at 6000 with offset -200 gives end Z 5800 (after unit conversion).
                   if (!column.IsSlantedColumn())
                   {
                       startPoint = this.m_converter.ConvertToApi(((DataLocationPoint)column.location).Point);
                       elevationTMP = this.m_converter.ConvertToApi(column.baseLevel.LevelRef.m_elevation);
                       offsetTMP = this.m_converter.ConvertToApi(column.baseLevel.Offset);
                       startPoint.Z = elevationTMP + offsetTMP;

                       endPoint = this.m_converter.ConvertToApi(((DataLocationPoint)column.location).Point);
                       elevationTMP = this.m_converter.ConvertToApi(column.topLevel.LevelRef.m_elevation);
                       offsetTMP = this.m_converter.ConvertToApi(column.topLevel.Offset);
                       endPoint.Z = elevationTMP + offsetTMP;
                   }
                   else
                   {
                       // A slanted column takes its two ends straight from the location curve,
                       // with no level elevations or offsets applied.
                       startPoint = m_converter.ConvertToApi(((DataLocationCurve)column.location).curve.EndPoint[0]);
                       endPoint = m_converter.ConvertToApi(((DataLocationCurve)column.location).curve.EndPoint[1]);
                   }

                   // The direction runs from the start point to the end point and is normalised;
                   // the length is the distance between the two points.
                   Vector3d direction = new Vector3d(startPoint, endPoint);
                   direction.unitVector();

                   prof.m_direction = direction;
                   prof.m_length = startPoint.DistTo(endPoint);

                   prof.m_material = m_materials.GetSOLRADEXName(column.MaterialFT.ft);

                   // The facing orientation is converted one to one, with no unit scaling, because
                   // it is a direction and not a length. It is reversed for mirrored columns.
                   Vector3d normal = this.m_converter.ConvertToApi1to1(column.FacingOrientation);
                   normal.unitVector();
                   if (column.isMirrored)
                       normal.Invert();
                   prof.m_normal = normal;
                   prof.m_offsetY = 0;
                   prof.m_offsetZ = 0;
                   prof.m_orgin = startPoint;
                   prof.m_rotate = 0;
                   
                   // The section checks come after the geometry is set up. A missing type or a
                   // non-steel type gives eNOT_CREATED. An empty section name with no profile info
                   // gives eNOT_CREATED_SECTION, which the caller also records as a section
                   // failure.
                   if (column.SectionFT.ft == null)
                   {
                       result = Create_Errors.eNOT_CREATED;
                       return result;
                   }
                   if (column.SectionFT.ft.Material != EMaterial.Steel)
                   {
                       result = Create_Errors.eNOT_CREATED;
                       return result;
                   }

                   // An empty name from the sections table falls back to the profile name carried
                   // on the instance.
                   prof.m_section = this.m_sections.GetSOLRADEXName(column.SectionFT.ft);
                   if (prof.m_section == "")
                   {
                       if (column.SectionFT.pi == null)
                       {
                           result = Create_Errors.eNOT_CREATED_SECTION;
                           return result;
                       }
                       prof.m_section =column.SectionFT.pi.ProfileName;
                   }

                   prof.m_family =m_families.GetSOLRADEXName(column.structuralType);

                   // Columns get no Load call and no justification offsets; the profile is placed
                   // from its origin and direction alone.
                   this.m_profileCreator.Create(ref prof);

                   result = Create_Errors.eOK;
                   return result;
               }
              catch (Exception)
              {
                   
              }
              result = Create_Errors.eNOT_CREATED;
              return result;
        }
        private Create_Errors createBeam(RefBeam refBeam, ref SynSOLRADEXSteelProfile prof)
        {
            try
            {
                DataLocationCurve location = refBeam.location;
                // These are exact type matches, so a curve of any other runtime type returns
                // eNOT_CREATED.
                if (location.curve.GetType().Equals(typeof(SynLine)))
                    return createBeamLine(refBeam, ref prof);
                if (location.curve.GetType().Equals(typeof(SynArc)))
                    return createBeamArc(refBeam, ref prof);
            }
            catch(Exception )
            {
            }
            return Create_Errors.eNOT_CREATED;
        }
        private Create_Errors createBeamLine(RefBeam refBeam, ref SynSOLRADEXSteelProfile prof)///Create a beam profile
        {
            DataLocationCurve location;
            Point3d api_sPoint;
            Point3d api_ePoint;
            Vector3d normal, Vp, Vs;
            double Vpy_app, Vpz_app, Vsy_app, Vsz_app;
            try
            {
                location = refBeam.location;

                api_sPoint = m_converter.ConvertToApi(location.curve.GetEndPoint(0));
                api_ePoint = m_converter.ConvertToApi(location.curve.GetEndPoint(1));
                Vector3d direction;
                // The direction is inverted between the two moves, so the start extension and the
                // end extension act in opposite senses along the beam axis.
                direction = new Vector3d(api_ePoint, api_sPoint);
                direction.unitVector();
                Vector3d prolong_s;
                prolong_s = direction * this.m_converter.ConvertToApi(refBeam.startExt);//start extension
                api_sPoint.Move(prolong_s);//update point with extension.
                direction.Invert();
                Vector3d prolong_e;
                prolong_e = direction * this.m_converter.ConvertToApi(refBeam.endExt) ;//end extension.
                api_ePoint.Move(prolong_e);//update point with extension.
                // An unmirrored beam swaps its ends. The swap happens after the extensions are
                // applied, so each extension stays with the end it was measured from.
                if (!refBeam.isMirrored)//Invert the start point and end point
                {
                    Point3d invertPoint;
                    invertPoint = api_sPoint;
                    api_sPoint = api_ePoint;
                    api_ePoint = invertPoint;
                }
                // The direction is recomputed from the final points. The swap does not change the
                // length, but the origin is api_ePoint, which is the end chosen after the swap.
                direction = new Vector3d(api_ePoint, api_sPoint);
                direction.unitVector();
                prof.m_direction = direction;
                prof.m_length = api_ePoint.DistTo(api_sPoint);
                // The normal is ProdVector of the axis direction and the converted facing
                // orientation, normalised afterwards.
                normal = direction.ProdVector(this.m_converter.ConvertToApi1to1(refBeam.FacingOrientation));
                normal.unitVector();
                prof.m_normal = normal;
                prof.m_rotate = 0;
                prof.m_offsetY = 0;
                prof.m_offsetZ = 0;
                prof.m_orgin = api_ePoint;
                prof.m_material = this.m_materials.GetSOLRADEXName(((RefFamilyInstance)refBeam).MaterialFT.ft);
                if (refBeam.SectionFT.ft == null)
                {
                    return Create_Errors.eNOT_CREATED;
                }
                if (refBeam.SectionFT.ft.Material != EMaterial.Steel)
                {
                    return Create_Errors.eNOT_CREATED;
                }
                prof.m_section = this.m_sections.GetSOLRADEXName(refBeam.SectionFT.ft);
                if (prof.m_section == "")
                {
                    if (refBeam.SectionFT.pi == null)
                    {
                        return Create_Errors.eNOT_CREATED_SECTION;
                    }
                    prof.m_section = refBeam.SectionFT.pi.ProfileName;
                }
                prof.m_family = this.m_families.GetSOLRADEXName(refBeam.structuralType);

                this.m_profileCreator.Create(ref prof);
                // Load refreshes prof from the created object. The section values m_Vy, m_Vpy,
                // m_Vz and m_Vpz and the bend data used below are read from prof only after this
                // call.
                this.m_profileCreator.Load(ref prof, (int)prof.id, false);

                Vpy_app = 0;
                // Horizontal justification: 0 gives 0, 1 gives m_Vpy, and 2 gives -m_Vpy if
                // mirrored or -m_Vy otherwise; any other value leaves 0. For a mirrored beam with
                // type 2 and m_Vpy = 50, the value is -50 here and then 50 after the negation
                // below.
                if (refBeam.justH.justType == 0)
                    Vpy_app = 0;
                else if (refBeam.justH.justType == 1)
                        Vpy_app = prof.m_Vpy;
                else if (refBeam.justH.justType == 2)
                {
                    if (refBeam.isMirrored)
                        Vpy_app = -prof.m_Vpy;
                    else
                        Vpy_app = -prof.m_Vy;
                }
                if (refBeam.isMirrored)
                    Vpy_app = -Vpy_app;

                Vp = new Vector3d(0, 1, 0);
                Vp *= Vpy_app;

                 Vpz_app = 0;
                // Vertical justification, for example with m_Vpz = 100 and m_Vz = 60: Top gives
                // -60, Center gives (100-60)/2 = 20, Bottom gives 100, and Predefined gives the
                // converted dJust minus 60. Any other type leaves 0.
                if (refBeam.justV.justType == 0)//Top
                    Vpz_app = -prof.m_Vz;
                else if (refBeam.justV.justType == 1)//Center
                        Vpz_app = (prof.m_Vpz - prof.m_Vz) / 2;
                else if (refBeam.justV.justType == 2)//Bottom
                        Vpz_app = prof.m_Vpz;
                else if (refBeam.justV.justType == 3)//Predefined
                        Vpz_app = (this.m_converter.ConvertToApi(refBeam.justV.dJust) - prof.m_Vz);

                Vs = new Vector3d(0, 0, 1);
                Vs *= Vpz_app;

                // Vp only has a Y part and Vs only has a Z part, so these sums are just Vpy_app
                // and Vpz_app.
                Vsy_app = Vp.Y+ Vs.Y;
                Vsz_app = Vp.Z + Vs.Z;
                // The horizontal value goes to OffsetX and the vertical value goes to OffsetY.
                this.m_profileCreator.OffsetX((int)prof.id, Vsy_app);
                if (prof.m_bend)
                {
                    // For a bent profile whose bend normal lies in the horizontal plane (|Z| <
                    // 0.001), the vertical offset changes sign.
                    if (Math.Abs(prof.m_bendNormal.Z) < 0.001)
                    {
                        Vsz_app = -Vsz_app;
                    }
                }
                this.m_profileCreator.OffsetY((int)prof.id, Vsz_app);

                return Create_Errors.eOK;
            }
            catch (Exception)
            {

            }
            return Create_Errors.eNOT_CREATED;
        }
        /// <summary>
        /// Builds a curved beam from an arc: it stores the bend data (bulge, end point, bend
        /// normal) instead of a direction and length, then applies a rotation and offsets that
        /// follow that rotation.
        /// </summary>
        private Create_Errors createBeamArc(RefBeam refBeam, ref SynSOLRADEXSteelProfile prof)///Create a beam profile
        {
            try
            {
                Point3d api_sPoint = new Point3d();
                Point3d api_ePoint = new Point3d();
                DataLocationCurve location;
                SynArc arc;
                Point3d invertPoint;

                location = refBeam.location;
                arc = location.curve as SynArc;
                api_sPoint = m_converter.ConvertToApi(arc.GetEndPoint(0));
                api_ePoint = m_converter.ConvertToApi(arc.GetEndPoint(1));
                // Here the ends are swapped when the beam is mirrored, the opposite of the
                // straight-beam case.
                if (refBeam.isMirrored)//Invert the start point and end point
                {
                    invertPoint = api_ePoint;
                    api_ePoint = api_sPoint;
                    api_sPoint = invertPoint;
                }
                prof.m_bend = true;

                // The bulge starts unsigned; its sign is set from the bend normal and the mirror
                // flag.
                prof.m_bulge = arc.unsignetBulge;
                prof.m_end = api_ePoint;
                prof.m_bendNormal = this.m_converter.ConvertToApi1to1(arc.GetNormal()); 
                prof.m_bendNormal.unitVector();
                // The bend normal is kept pointing up. If Z is negative, it is flipped, and the
                // bulge is negated unless the beam is mirrored. If Z is positive, the bulge is
                // negated only when the beam is mirrored. For example, Z = -1 on an unmirrored
                // beam gives a normal with Z = +1 and a negated bulge.
                if (Math.Abs(prof.m_bendNormal.Z) > 0.001)
                {
                    if (prof.m_bendNormal.Z < 0)
                    {
                        prof.m_bendNormal.Invert();
                        if (!refBeam.isMirrored)
                            prof.m_bulge = -prof.m_bulge;
                    }
                    else
                    {
                        if (refBeam.isMirrored)
                            prof.m_bulge = -prof.m_bulge;
                    }
                }
                // The stored rotation is the negated section rotation, in radians.
                prof.m_rotate = -refBeam.sectRotation;//seting rotation angle for calculations inside SOLRADEX
                prof.m_offsetY = 0;
                prof.m_offsetZ = 0;
                prof.m_orgin = api_sPoint;
                prof.m_material = this.m_materials.GetSOLRADEXName(refBeam.MaterialFT.ft);
                if (refBeam.SectionFT.ft == null)
                {
                    return Create_Errors.eNOT_CREATED;
                }
                if (refBeam.SectionFT.ft.Material != EMaterial.Steel)
                {
                    return Create_Errors.eNOT_CREATED;
                }
                prof.m_section = this.m_sections.GetSOLRADEXName(refBeam.SectionFT.ft);
                if (prof.m_section == "")
                {
                    if (refBeam.SectionFT.pi == null)
                    {
                        return Create_Errors.eNOT_CREATED_SECTION;
                    }
                    prof.m_section = refBeam.SectionFT.pi.ProfileName;
                }
                prof.m_family = this.m_families.GetSOLRADEXName(refBeam.structuralType);
                m_profileCreator.Create(ref prof);
                m_profileCreator.Load(ref prof, (int)prof.id, false);
                // Arcs in a vertical plane get a further -π/2; for example, a section rotation of
                // 0 becomes -π/2, which is passed on as -90 degrees.
                if (Math.Abs(prof.m_bendNormal.Z) < 0.001)//==0
                  prof.m_rotate -= Math.PI/2;

                // Rotate takes degrees, so the radian value is converted first.
                m_profileCreator.Rotate((int)prof.id, m_converter.rad2deg(prof.m_rotate));

                // Only the X and Y of this vector are passed on; its initial Z of 1 is never used
                // for an offset.
                RbcrVector offsetOrig=new RbcrVector(0,0,1);

                // Types 1 and 2 here do not depend on the mirror flag, unlike the straight beam.
                // The sign is flipped afterwards for unmirrored beams: type 1 with m_Vy = 40 on an
                // unmirrored beam gives X = 40.
                if (refBeam.justH.justType == 0)
                    offsetOrig.X = 0;
                else if (refBeam.justH.justType == 1)
                    offsetOrig.X = -prof.m_Vy;
                else if (refBeam.justH.justType == 2)
                    offsetOrig.X = prof.m_Vpy;

                if (!refBeam.isMirrored) offsetOrig.X = -offsetOrig.X;

                if (refBeam.justV.justType == 0)/*Top*/
                    offsetOrig.Y = -prof.m_Vz;
                else if (refBeam.justV.justType == 1)/*Center*/
                    offsetOrig.Y = (prof.m_Vpz - prof.m_Vz) / 2;
                else if (refBeam.justV.justType == 2)/*Bottom*/
                    offsetOrig.Y = prof.m_Vpz;
                else if (refBeam.justV.justType == 3) /*Predefined*/
                    offsetOrig.Y = m_converter.ConvertToApi(refBeam.justV.dJust) - prof.m_Vz;

                // Rotating the offset by the same angle as the section keeps the justification
                // lined up with the rotated profile.
                offsetOrig.Rotate(ERbcrAxis.Z, prof.m_rotate);

                 m_profileCreator.OffsetX((int)prof.id, offsetOrig.X);
                 m_profileCreator.OffsetY((int)prof.id, offsetOrig.Y);
                
                return Create_Errors.eOK;
            }
        catch (Exception)
        {
        }
        return Create_Errors.eNOT_CREATED;
 }
        /// <summary>
        /// Builds a brace as a straight profile from its start point, with a normal taken from
        /// ProdVector of the direction and the facing; no justification offsets are applied.
        /// </summary>
        private Create_Errors createBrace(RefBrace brace, ref SynSOLRADEXSteelProfile prof)
        {
            try
            {
                Point3d api_sPoint = new Point3d();
                Point3d api_ePoint = new Point3d();
                DataLocationCurve location;
                location = (DataLocationCurve)brace.location;
                if (location.curve.GetType().Equals(typeof(SynLine)))
                {
                    api_sPoint = m_converter.ConvertToApi(location.curve.GetEndPoint(0));
                    api_ePoint = m_converter.ConvertToApi(location.curve.GetEndPoint(1));
                }
                Vector3d direction;
                // The direction runs from the start point to the end point, and the origin is the
                // start point.
                direction = new Vector3d(api_sPoint, api_ePoint);
                direction.unitVector();

                prof.m_direction = direction;
                prof.m_length = api_sPoint.DistTo( api_ePoint);

                prof.m_material = this.m_materials.GetSOLRADEXName(((RefFamilyInstance)brace).MaterialFT.ft);

                Vector3d normal;
                normal = direction.ProdVector(m_converter.ConvertToApi1to1(((RefFamilyInstance)brace).FacingOrientation));
                normal.unitVector();
                prof.m_normal = normal;
                prof.m_offsetY = 0;
                prof.m_offsetZ = 0;
                prof.m_orgin = api_sPoint;
                prof.m_rotate = 0;
                if (brace.SectionFT.ft == null)
                {
                    return Create_Errors.eNOT_CREATED;
                }
                if (brace.SectionFT.ft.Material != EMaterial.Steel)
                {
                    return Create_Errors.eNOT_CREATED;
                }
                prof.m_section = this.m_sections.GetSOLRADEXName(brace.SectionFT.ft);
                if (prof.m_section == "")
                {
                    if (brace.SectionFT.pi == null)
                    {
                        return Create_Errors.eNOT_CREATED_SECTION;
                    }
                    prof.m_section = brace.SectionFT.pi.ProfileName;
                }
                prof.m_family = this.m_families.GetSOLRADEXName(brace.structuralType);

                this.m_profileCreator.Create(ref prof);
                this.m_profileCreator.Load(ref prof, (int)prof.id, false);
                this.m_profileCreator.Load(ref prof, (int)prof.id, false);
                return Create_Errors.eOK;
            }
            catch (Exception)
            {

            }
            return Create_Errors.eNOT_CREATED;
        }

        #endregion

        /// <summary>
        /// Member ids are resolved from the stored handles; a member without an SolradexUniqueId or
        /// without a drawing object throws, and then no group is created.
        /// </summary>
        public Create_Errors CreateGroup(ref RefGroup refGroup)
        {
            try
            {
                // Each member is resolved to a drawing object id, in group order, and the id is
                // added to the group under the group's name.
                SynSOLRADEXSteelGroup prof = new SynSOLRADEXSteelGroup();
                prof.m_name = refGroup.GroupName;

                for (int i = 0; i < refGroup.GroupSize(); i++)
                {
                    SolradexUniqueId prof_id = refGroup.GetElementFromGroup(i).GetUniqueId() as SolradexUniqueId;

                    // The stored handle is turned back into the object, and the object's id is
                    // taken from it; this reverses the id-to-handle step in CreateElement.
                    int nID = m_AutoCad.ActiveDocument.HandleToObject(prof_id.AsString()).ObjectID;

                    prof.membersArr.Add(nID);
                }

                // The group is only created once every member has been resolved, so a failure on
                // any member leaves no partial group.
                this.m_group_creator.CreateGroup(ref prof);

                return Create_Errors.eOK;
            }
            catch (Exception)
            {

            }
            return Create_Errors.eNOT_CREATED;

        }
    }
}
