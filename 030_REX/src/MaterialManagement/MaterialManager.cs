/*
 * Translates materials between the family-type side (EMaterial, REXFamilyType_Material) and the
 * formwork material service, and finds or creates material records in that service. The
 * constructor takes the material service from the formwork service of the passed object, and every
 * lookup and insert goes through it. ResolveMaterialId is the main entry point: it tries
 * FindExistingMaterialId (type, sanitized name and unit weight must all match), then adds the
 * family's material, then falls back to a default concrete. Names are compared after SanitizeName
 * and weights with a tolerance, so small differences in either still reuse an existing record.
 * CreateFamilyTypeFromMaterial goes the other way and builds a family type from a stored material.
 */
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Common.Units;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Root;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using System;
using System.Collections.Generic;
using Main = REX.ModelSynch.SolradexFrm.Main;

namespace MaterialManagement {
    internal class MaterialManager {
        /// <summary>
        /// Error sink shared with the caller; the two enum mappings log UnreachablePartOfCode here
        /// instead of throwing.
        /// </summary>
        readonly Main.SolradexErrorStatus ES;
        readonly IRbctDotRcad rcad;
        readonly IRbcxDotService fwService;

        readonly REXFamilyConverter rexFC;
        readonly UnitConverter uU;

        readonly IRbcxDotMaterialService matSrv;
        readonly IRbcxDotDbObjectEditor materialEditor;

        public MaterialManager(Main.SolradexErrorStatus A_ES, IRbctDotRcad A_Solradex, REXFamilyConverter A_RexFC, UnitConverter A_UU) {
            ES = A_ES;
            rcad = A_Solradex;
            fwService = A_Solradex.GetFormworkService();

            rexFC = A_RexFC;
            uU = A_UU;

            matSrv = fwService.GetMaterialService();
            materialEditor = matSrv.GetMaterialEditor();
        }

        /// <summary>
        /// Maps a formwork material type to the family enum. METAL and OTHER both become Other, so
        /// a METAL material comes back from ToMaterialType as OTHER. A value not listed logs an
        /// error and returns Unknown.
        /// </summary>
        public EMaterial ToFamilyMaterial(Autodesk.SOLRADEX.Formwork.Enums.MaterialType I_Mat) {
            EMaterial rexMat = EMaterial.Unknown;

            switch (I_Mat) {
                case Autodesk.SOLRADEX.Formwork.Enums.MaterialType.REINFORCED_CONCRETE:
                    rexMat = EMaterial.SteelConcrete;
                    break;
                case Autodesk.SOLRADEX.Formwork.Enums.MaterialType.CONCRETE:
                    rexMat = EMaterial.Concrete;
                    break;
                case Autodesk.SOLRADEX.Formwork.Enums.MaterialType.CERAMIC:
                    rexMat = EMaterial.Ceramic;
                    break;
                case Autodesk.SOLRADEX.Formwork.Enums.MaterialType.METAL:
                    rexMat = EMaterial.Other;
                    break;
                case Autodesk.SOLRADEX.Formwork.Enums.MaterialType.OTHER:
                    rexMat = EMaterial.Other;
                    break;


                default:
                    ES.AddError(Main.SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
                    break;
            }

            return rexMat;
        }

        /// <summary>
        /// Reverse mapping: Other and Unknown both map to OTHER. A value not listed logs an error
        /// and returns the preset REINFORCED_CONCRETE.
        /// </summary>
        public Autodesk.SOLRADEX.Formwork.Enums.MaterialType ToMaterialType(EMaterial I_Mat) {
            Autodesk.SOLRADEX.Formwork.Enums.MaterialType mat = Autodesk.SOLRADEX.Formwork.Enums.MaterialType.REINFORCED_CONCRETE;

            switch (I_Mat) {
                case EMaterial.SteelConcrete:
                    mat = Autodesk.SOLRADEX.Formwork.Enums.MaterialType.REINFORCED_CONCRETE;
                    break;

                case EMaterial.Concrete:
                    mat = Autodesk.SOLRADEX.Formwork.Enums.MaterialType.CONCRETE;
                    break;

                case EMaterial.Ceramic:
                    mat = Autodesk.SOLRADEX.Formwork.Enums.MaterialType.CERAMIC;
                    break;

                case EMaterial.Other:
                case EMaterial.Unknown:
                    mat = Autodesk.SOLRADEX.Formwork.Enums.MaterialType.OTHER;
                    break;

                default:
                    ES.AddError(Main.SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
                    break;
            }

            return mat;
        }

        /// <summary>
        /// Adds a new reinforced-concrete material named Concrete with a density of 2453 kg/m3,
        /// which the cast turns into a unit weight. It returns the id the service assigns. Each
        /// call adds another record and does not check for an existing one.
        /// </summary>
        public int CreateDefaultConcrete() {
            kg_per_m3 weight = new kg_per_m3(2453.0);

            return AddMaterial(SanitizeName("Concrete"), Autodesk.SOLRADEX.Formwork.Enums.MaterialType.REINFORCED_CONCRETE, (N_per_m3)weight);
        }

        /// <summary>
        /// Returns the first id the service lists. When the store has no materials, it creates the
        /// default concrete, so the caller always gets an id.
        /// </summary>
        public int GetFirstMaterialId() {
            List<int> matIdArr = matSrv.GetMaterialsId();

            if (matIdArr.Count > 0)
                return matIdArr[0];

            return CreateDefaultConcrete();
        }

        /// <summary>
        /// The family's RO value is wrapped as N/m3 without scaling and the name is sanitized,
        /// matching exactly what FindExistingMaterialId compares against.
        /// </summary>
        public int AddMaterialFromFamily(REXFamilyType_Material I_GenMat) {
            string name = SanitizeName(GetTypeName(I_GenMat));
            Autodesk.SOLRADEX.Formwork.Enums.MaterialType matType = ToMaterialType(((REXFamilyType)I_GenMat).Material);
            REXMaterialDBDescription MatData = I_GenMat.Parameters;
            N_per_m3 weight = ToUnitWeight(MatData.Characteristics.RO);

            return AddMaterial(name, matType, weight);
        }

        /// <summary>
        /// Wraps the raw number. Neither this nor FromUnitWeight applies a unit conversion, so both
        /// directions keep the same value.
        /// </summary>
        public N_per_m3 ToUnitWeight(double resultvalue) {
            return new N_per_m3(resultvalue);
        }

        public double FromUnitWeight(N_per_m3 w) {
            return (double)w;
        }

        /// <summary>
        /// Uses a strict absolute tolerance of 1 N/m3. For example, 24000.2 and 24001.0 differ by
        /// 0.8 and count as equal, while a difference of exactly 1.0 does not.
        /// </summary>
        public bool AreWeightsEqual(N_per_m3 F_, N_per_m3 S_) {
            if (Math.Abs((double)F_ - (double)S_) < 1.0)
                return true;
            return false;
        }

        /// <summary>
        /// Builds a fresh Material carrying only name, type and weight. The returned id is whatever
        /// the material service's AddMaterial gives back.
        /// </summary>
        private int AddMaterial(string I_Name, Autodesk.SOLRADEX.Formwork.Enums.MaterialType I_Type, N_per_m3 I_Weight) {
            Autodesk.SOLRADEX.Formwork.Objects.Material material = new Autodesk.SOLRADEX.Formwork.Objects.Material();

            material.Name = I_Name;
            material.Type = I_Type;
            material.UnitWeight = I_Weight;

            // Adding new material to the system 
            int matId = matSrv.AddMaterial(material);

            return matId;
        }

        /// <summary>
        /// Returns the first stored material of the mapped type. If none matches, it falls back to
        /// GetFirstMaterialId, which can create the default concrete, so this lookup may add a
        /// record.
        /// </summary>
        public int FindMaterialIdByType(EMaterial I_Mat) {
            Autodesk.SOLRADEX.Formwork.Enums.MaterialType matType = ToMaterialType(I_Mat);

            List<Autodesk.SOLRADEX.Formwork.Objects.Material> matArr = matSrv.GetMaterials();

            foreach (Autodesk.SOLRADEX.Formwork.Objects.Material matData in matArr) {
                if (matData.Type == matType)
                    return matData.Id;
            }

            return GetFirstMaterialId();
        }

        /// <summary>
        /// A null input means no material was given, and a reinforced-concrete material id is used
        /// instead (or the fallback above). Otherwise an exact match is preferred over adding, so
        /// repeated runs reuse records.
        /// </summary>
        public int ResolveMaterialId(REXFamilyType_Material I_Mat) {
            if (I_Mat == null)
                return FindMaterialIdByType(EMaterial.SteelConcrete);

            int matIx = FindExistingMaterialId(I_Mat);

            // Zero is FindExistingMaterialId's not-found value. A zero from the add is also
            // treated as failure and replaced by a new default concrete.
            if (matIx == 0) {
                matIx = AddMaterialFromFamily(I_Mat);

                if (matIx == 0)
                    matIx = CreateDefaultConcrete();
            }

            return matIx;
        }

        /// <summary>
        /// A record matches only if type, sanitized name and weight (within AreWeightsEqual's
        /// tolerance) all agree, and the first such record wins. Returns 0 when none matches. I_Mat
        /// must not be null, because its Material and Parameters are read directly.
        /// </summary>
        public int FindExistingMaterialId(REXFamilyType_Material I_Mat) {
            Autodesk.SOLRADEX.Formwork.Enums.MaterialType type = ToMaterialType(((REXFamilyType)I_Mat).Material);

            string name = SanitizeName(GetTypeName(I_Mat));
            N_per_m3 weight = ToUnitWeight(I_Mat.Parameters.Characteristics.RO);

            List<Autodesk.SOLRADEX.Formwork.Objects.Material> matArr = matSrv.GetMaterials();

            foreach (Autodesk.SOLRADEX.Formwork.Objects.Material matData in matArr) {
                // Stored names are sanitized too, so a stored 'A/B' matches a family named either
                // 'A/B' or 'A-B'.
                string curMatData = SanitizeName(matData.Name);

                if (matData.Type == type &&
                    curMatData == name &&
                    AreWeightsEqual(matData.UnitWeight, weight)) {
                    return matData.Id;
                }
            }

            return 0;
        }

        public REXFamilyType_Material CreateFamilyTypeFromMaterial(int I_Mat) {
            Autodesk.SOLRADEX.Formwork.Objects.Material matData = matSrv.GetMaterial(I_Mat);

            // A null from the service yields a null result rather than a default family.
            if (matData == null)
                return null;

            EMaterial emat = ToFamilyMaterial(matData.Type);

            // The family default is looked up by element kind Material, the mapped enum and the
            // stored name. The cast result may be null, in which case no weight is set.
            REXFamilyType_Material mat = (REXFamilyType_Material)rexFC.GetFamilyDefault(EElementType.Material, emat, ECategoryType.Other, matData.Name);

            if (mat != null)
                mat.Parameters.Characteristics.RO = FromUnitWeight(matData.UnitWeight);

            return mat;
        }

        public string GetTypeName(REXFamilyType_Material A_Mat) {
            return ((REXFamilyType)A_Mat).TypeName;
        }

        /// <summary>
        /// Replaces each character of restricted with the character at the same index in pass, one
        /// at a time; for example, 'A/B' becomes 'A-B'. The two tables must be the same length, and
        /// if they are not, the copied input is returned unchanged.
        /// </summary>
        public static string SanitizeName(string A_Input) {
            string str = string.Copy(A_Input);

            string restricted = "\u003c\u003e/\\\u0022?*|,\u003d\u0027;~:";
            string pass = "()------.-----";
            string maskEnd = "";
            string passEnd = "";

            string source = restricted + maskEnd;
            string dest = pass + passEnd;

            if (!(source.Length == dest.Length))
                return str;

            for (int i = 0; i < source.Length; i++) {
                str = str.Replace(source[i], dest[i]);
            }

            return str;
        }
    }
}
