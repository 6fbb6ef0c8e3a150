/*
 * Exposes the shape database COM server through plain method calls. The inherited
 * ROBarShapeDbAccessClass constructor creates the server from the ROBarShapeDbLib class id. Each
 * method here forwards one call by name through the inherited Obj member, then either unboxes the
 * reply or wraps it in an ROBarEditor or RbctData.
 */
using System;

namespace REX.Common.DbShape.InvokeProxy
{
    public class ROBarShapeDbAccess : ROBarShapeDbAccessClass
    {
        #region Constructors
        public ROBarShapeDbAccess()
        {

        }
        #endregion

        #region Methods
        public void ResetAcDbDatabase()
        {
            Obj.Invoke("ResetAcDbDatabase");
        }

        public string GetWorkingUnits()
        {
            return (string)Obj.Invoke("GetWorkingUnits");
        }

        public void SetShapeDatabase(string shapeDbName)
        {
            Obj.Invoke("SetShapeDatabase", shapeDbName);
        }

        public int GetShapeSize()
        {
            // The reply must be a boxed int; any other type, or null, makes this unboxing cast
            // throw.
            return (int)Obj.Invoke("GetShapeSize");
        }

        public string GetShapeName(int idx)
        {
            return (string)Obj.Invoke("GetShapeName", idx);
        }

        public int CreateShapeBar(string shapeName)
        {
            return (int)Obj.Invoke("CreateShapeBar", shapeName);
        }

        /// <summary>
        /// Create straight ROBar (only with length parameter)
        /// </summary>
        public int CreateBar()
        {
            return (int)Obj.Invoke("CreateBar");
        }

        public int SetBarShape(int barId)
        {
            // Passes 0 as the second argument, so this is the same COM call as SetBarShape(barId,
            // 0).
            return (int)Obj.Invoke("SetBarShape", barId, 0);
        }

        public int SetBarShapeTo(int barId, string shapeName)
        {
            // Passes 0 as the third argument, the same COM call as SetBarShapeTo(barId, shapeName,
            // 0).
            return (int)Obj.Invoke("SetBarShapeTo", barId, shapeName, 0);
        }

        /// <summary>
        /// Sends acceptNullParams as the second argument.
        /// </summary>
        public int SetBarShape(int barId, int acceptNullParams)
        {
            return (int)Obj.Invoke("SetBarShape", barId, acceptNullParams);
        }

        /// <summary>
        /// Sends acceptNullParams as the third argument.
        /// </summary>
        public int SetBarShapeTo(int barId, string shapeName, int acceptNullParams)
        {
            return (int)Obj.Invoke("SetBarShapeTo", barId, shapeName, acceptNullParams);
        }

        public int CloneBar(int sourceId)
        {
            return (int)Obj.Invoke("CloneBar", sourceId);
        }

        public void ReleaseBar(int sourceId)
        {
            Obj.Invoke("ReleaseBar", sourceId);
        }

        public ROBarEditor CreateBarEditor()
        {
            ROBarEditor barEditor = new ROBarEditor();
            // The reply is attached through the Object setter, so no new server is created for the
            // editor, and calling Release on the editor releases this returned object.
            barEditor.Object = Obj.Invoke("CreateBarEditor");
            return barEditor;
        }

        public IntPtr CreateBarBmp(string shapeName)
        {
            // The late-bound reply must be a boxed IntPtr for this cast to succeed.
            return (IntPtr)Obj.Invoke("CreateBarBmp", shapeName);
        }

        public void DrawStamp(int barId, int wndHandle)
        {
            // The window handle is passed as an int, not an IntPtr.
            Obj.Invoke("DrawStamp", barId, wndHandle);
        }

        public RbctData GetStampData(int barId, int x, int y)
        {
            RbctData data = new RbctData();
            // The returned COM object is wrapped without creating a server, as in CreateBarEditor.
            data.Object = Obj.Invoke("GetStampData", barId, x, y);
            return data;
        }

        public double GetHookGabaritDiff(int barId, int hookIdx)
        {
            // The reply must be a boxed double; an int result would make this cast throw.
            return (double)Obj.Invoke("GetHookGabaritDiff", barId, hookIdx);
        }

        #endregion
    }
}
