/*
 * Wraps a late-bound bar editor COM object; each method forwards one call by name through
 * COMObject.Invoke.
 */
using System;
using ROBarShapeDbLib;

namespace REX.Common.DbShape.InvokeProxy
{
    public class ROBarEditor : COMObject
    {
        #region Constructors
        public ROBarEditor()
        {

        }
        #endregion

        #region Methods
        public int Open(int id, int forWrite)
        {
            // Both arguments go as boxed ints, and the reply must be a boxed int or the unboxing
            // cast throws.
            return (int)Invoke("Open", id, forWrite);
        }

        public RbctData GetData()
        {
            RbctData dat = new RbctData();
            dat.Object = Invoke("GetData");
            return dat;
        }

        public int RefreshObject()
        {
            return (int)Invoke("RefreshObject");
        }

        public void Close()
        {
            Invoke("Close");
        }

        #endregion
    }
}
