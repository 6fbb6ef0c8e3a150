/*
 * Keeps an RbcsUOPart in step with a steel representation object through a steel editor, in one
 * direction chosen by writeToDB. On write, the part's catalog values are refreshed from the
 * user-object database entry named by sDBName and sDBUserElemName, then placement, block symbols,
 * family, material, general, shape, extra-parameter and locale attributes are written to a new or
 * existing object. On read, the same attribute groups are copied back into the part, including the
 * full OCS matrix. Each call overwrites the shared SteelEditor, pData, SteelAttribute and
 * ocsMatrix members, and each path runs create or SetId, then GetData, then Accept, then Dispose.
 */
using System.ComponentModel;
using System.Data;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Steel.Db;
using System.Windows.Forms;

namespace SOLRADEX.GardeTro.RBCSParts
{
    public partial class RbcsSOLRADEXProcessor
    {
        /// <summary>
        /// This is the main user editor. Contains informations we need to read/write
        /// to/from the database.
        /// </summary>
        private bool SyncUserObjectPart( RbcsUOPart part, bool writeToDB)
        {
            // When true, database and part values flow into the steel object; when false, the
            // steel object's stored attributes flow back into the part.
            if(writeToDB)
            {
                // Open all the necessary services
                IRbcsDotService rbcs = m_rcad.GetSteelService();
                IRbcsDotDbUserObjectManager uom = rbcs.GetDbUserObjectManager();
                // The lookup key is the database name plus the element name, so both must be set
                // on the part before writing.
                DbUserObjData dbData = uom.GetDbUserObjData(part.sDBName, part.sDBUserElemName);               	
                // These assignments overwrite any category, sizes, scales, bolt extension and
                // weight already on the part with the catalog values, so the attributes written
                // below come from the database.
                part.Category = dbData.Category;
                part.SizeX = dbData.SizeX;
                part.SizeY = dbData.SizeY;
                part.SizeZ = dbData.SizeZ;
                part.ScaleX = dbData.ScaleX;
                part.ScaleY = dbData.ScaleY;
                part.ScaleZ = dbData.ScaleZ;
                part.BoltExt = dbData.BoltExt;
                part.Weight = dbData.Mass;
                // The flag is turned into 1 or 0 because the general and shape attribute groups
                // store it with SetLongValue.
                if(dbData.Symmetry)
                    part.Symmetry = 1;
                else part.Symmetry = 0;
                if(dbData.IsMetric)
                    part.DBMetric = 1;
                else part.DBMetric = 0;
                part.Symbol3D = dbData.Symbol3D;
                part.SymbolXY = dbData.SymbolXY;       
                part.SymbolXZ = dbData.SymbolXZ;       
                part.SymbolYZ = dbData.SymbolYZ;       
                
                // Create an attribute editor.        
                System.Collections.Generic.List<DbUserObjData.ExtraParameter> extraParams = dbData.ExtraParameters;
                System.Collections.Generic.List<DbUserObjData.Locale> locales = dbData.Locales;

                // Reassigning the shared editor field discards the reference from any earlier
                // call, so the editor is local to this call in practice.
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_REP, eRBCS_EDITOR.RBCS_EDITOR_WRITE);				
                // An IDPart of 0 means there is no existing object, so a new one is created; any
                // other value binds the editor to that object.
                if(part.IDPart == 0)
                    SteelEditor.Create();
                else
                    SteelEditor.SetId(part.IDPart);

                // Create all the attributes. Notice that after setting a value
                // for some of the attributes, such attribute must be discarded, because
                // we must not have two intances of the same attribute.
                pData = SteelEditor.GetData();
                // One point instance carries the origin, then is filled field by field with the X
                // axis and then the Z axis, and each value is written before the next overwrite.
                RbctDotPoint3d point = new RbctDotPoint3d(part.Matrix.mPoint.X, part.Matrix.mPoint.Y, part.Matrix.mPoint.Z);
                SteelAttribute = pData.GetAttribute("RBCS_REP_A_DEFINE");         
                SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_ORIGIN",point, -1);
                // The X vector is stored as the direction.
                point.x = part.Matrix.XVector.X;         
                point.y = part.Matrix.XVector.Y;           
                point.z = part.Matrix.XVector.Z;         
                SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_DIRECTION",point, -1);
                // The Z vector is stored as the normal. The Y vector is not written here.
                point.x = part.Matrix.ZVector.X;         
                point.y = part.Matrix.ZVector.Y;         
                point.z = part.Matrix.ZVector.Z;         
                SteelAttribute.SetPoint3dValue("RBCS_REP_DEFINE_P_NORMAL",point, -1);
                // The shared attribute reference is cleared between groups, so every group below
                // starts with its own fresh GetAttribute call.
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_DEFINE");         
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_BLOCK3D", part.Symbol3D, -1);       
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_BLOCKXY", part.SymbolXY, -1);       
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_BLOCKXZ", part.SymbolXZ, -1);       
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_BLOCKYZ", part.SymbolYZ, -1);       
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_A_FAM");
                SteelAttribute.SetStringValue("RBCS_P_FAM_NAME", part.sFamilyName, -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_A_MAT");
                SteelAttribute.SetStringValue("RBCS_P_MAT_NAME", part.Material, -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_GEN");         
                // These values tie the object back to its catalog entry, and the read path uses
                // them to fill sDBUserElemName, Category and sDBName again.
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_NAME", part.sDBUserElemName, -1);
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_CATEGORY", part.Category, -1);
                SteelAttribute.SetStringValue("RBCS_USEROBJ_P_DATABASE", part.sDBName, -1);
                SteelAttribute.SetLongValue("RBCS_USEROBJ_P_DBMETRIC", part.DBMetric, -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_SHAPE");         
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_SIZEX", part.SizeX, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_SIZEY", part.SizeY, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_SIZEZ", part.SizeZ, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_SCALEX", part.ScaleX, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_SCALEY", part.ScaleY, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_SCALEZ", part.ScaleZ, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_WEGHT", part.Weight, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_BOLTEXT", part.BoltExt, -1);
                SteelAttribute.SetLongValue("RBCS_USEROBJ_P_SYMMETRY", part.Symmetry, -1);
                SteelAttribute.SetDoubleValue("RBCS_USEROBJ_P_WEIGHT", part.Weight, -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_PARAMS");         
                // For 3 extra parameters, n is 4, the slot count is set to 4 and the loop writes
                // indexes 0, 1 and 2.
                int n = extraParams.Count + 1;
                SteelAttribute.SetParamNum("RBCS_USEROBJ_P_PARAMDESCR", n);
                int i;
                // Each index gets a paired name and value, so both lists share the same slot
                // numbering.
                for(i=0; i < n-1; i++)
                {
                    SteelAttribute.SetStringValue("RBCS_USEROBJ_P_PARAMDESCR", extraParams[i].Name, i);
                    SteelAttribute.SetStringValue("RBCS_USEROBJ_P_PARAMVALUE", extraParams[i].Value, i);
                }
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_LOCALS");         
                // Locales follow the same pattern; for 2 locales, nn is 3 and the loop writes
                // indexes 0 and 1.
                int nn = locales.Count + 1;
                SteelAttribute.SetParamNum("RBCS_USEROBJ_P_LOCALLANG", nn);
                for(i=0; i < nn-1; i++)
                {
                    // Language, category and description share one index per locale entry.
                    SteelAttribute.SetLongValue("RBCS_USEROBJ_P_LOCALLANG", locales[i].Lang, i);
                    SteelAttribute.SetStringValue("RBCS_USEROBJ_P_LOCALCATEGORY", locales[i].Category, i);
                    SteelAttribute.SetStringValue("RBCS_USEROBJ_P_LOCALDESCR", locales[i].Description, i);
                }
                // These locals are cleared before Accept; nothing after this point reads them.
                locales = null;
                extraParams = null;
                dbData = null;
                uom = null;
                rbcs = null;

                // Accept the editor
                part.PartId = SteelEditor.Accept();
                // Accept has already stored the resulting id in part.PartId, and the editor is
                // released after it.
                SteelEditor.Dispose();
            }
            else
            {
                // Create the editor
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.RBCS_REP, eRBCS_EDITOR.RBCS_EDITOR_WRITE);				
                // The read path opens the editor the same way, so a part with IDPart 0 makes a new
                // object before its attributes are read.
                if(part.IDPart == 0)
                    SteelEditor.Create();
                else
                    SteelEditor.SetId(part.IDPart);
                // All reads below go through this data handle, so it must be taken after Create or
                // SetId.
                pData = SteelEditor.GetData();  

                // Read all the attributes
                SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL");
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_A_FAM");
                // Each group is fetched, read, then cleared, the same way as on the write path.
                part.sFamilyName = SteelAttribute.GetStringValue( "RBCS_P_FAM_NAME", -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_A_MAT");
                part.Material = SteelAttribute.GetStringValue( "RBCS_P_MAT_NAME", -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_GEN");
                part.sDBUserElemName = SteelAttribute.GetStringValue( "RBCS_USEROBJ_P_NAME", -1);
                part.Category = SteelAttribute.GetStringValue("RBCS_USEROBJ_P_CATEGORY", -1);
                part.sDBName = SteelAttribute.GetStringValue("RBCS_USEROBJ_P_DATABASE", -1);
                // DBMetric and Symmetry come back as long values, the 1 or 0 form written above.
                part.DBMetric = SteelAttribute.GetLongValue("RBCS_USEROBJ_P_DBMETRIC", -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_SHAPE");
                part.SizeX	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_SIZEX", -1);       
                part.SizeY	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_SIZEY", -1);       
                part.SizeZ	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_SIZEZ", -1);       
                part.ScaleX	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_SCALEX", -1);       
                part.ScaleY	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_SCALEY", -1);       
                part.ScaleZ	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_SCALEZ", -1);       
                // Weight is read only from the key spelled RBCS_USEROBJ_P_WEGHT, one of the two
                // keys the write path sets to part.Weight.
                part.Weight	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_WEGHT", -1);       
                part.BoltExt	= SteelAttribute.GetDoubleValue("RBCS_USEROBJ_P_BOLTEXT", -1);       
                part.Symmetry = SteelAttribute.GetLongValue("RBCS_USEROBJ_P_SYMMETRY", -1);       
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_USEROBJ_A_DEFINE");
                part.Symbol3D = SteelAttribute.GetStringValue( "RBCS_USEROBJ_P_BLOCK3D", -1);
                part.SymbolXY = SteelAttribute.GetStringValue( "RBCS_USEROBJ_P_BLOCKXY", -1);
                part.SymbolXZ = SteelAttribute.GetStringValue( "RBCS_USEROBJ_P_BLOCKXZ", -1);
                part.SymbolYZ = SteelAttribute.GetStringValue( "RBCS_USEROBJ_P_BLOCKYZ", -1);
                SteelAttribute = null;
                SteelAttribute = pData.GetAttribute("RBCS_REP_A_DEFINE");
                // The read path takes the whole OCS matrix, not the separate origin, direction and
                // normal points that the write path sets.
                ocsMatrix = SteelAttribute.GetMatrix3dValue( "RBCS_REP_DEFINE_P_OCS", -1);
                // All 16 entries of the 4 by 4 matrix are copied one by one into part.Matrix, row
                // index i and column index j.
                for(int i = 0; i < 4; i++)
                {
                    for(int j = 0; j < 4; j++)
                    {
                        part.Matrix[i,j] = ocsMatrix.m [i,j];
                    }
                }

                SteelAttribute = null;
                
                // Accepting after a read still updates part.PartId from the editor's result.
                part.PartId = SteelEditor.Accept();
                SteelEditor.Dispose();                                
            }   	
            // Both paths end here with true, and no branch returns anything else.
            return true;
        }
	}
}
