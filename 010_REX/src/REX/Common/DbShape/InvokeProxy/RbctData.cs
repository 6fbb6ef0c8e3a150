/*
 * Wraps a late-bound data object, giving its name, the attribute count for a given name, and
 * individual attributes as RbctAttribute wrappers.
 */
using System;

namespace REX.Common.DbShape.InvokeProxy
{
    public class RbctData : COMObject
    {
        #region Constructors
        public RbctData()
        {
        }
        #endregion

        #region Methods
        public string GetName()
        {
            return (string)Invoke("GetName");
        }

        public RbctAttribute GetAttribute(string aName, short idx)
        {
            RbctAttribute attr = new RbctAttribute();
            // The attribute object is attached through Object, so no COM server is created for it.
            attr.Object = Invoke("GetAttribute", aName, idx);
            return attr;
        }

        public Int16 GetAttributeNumber(string aName)
        {
            return (Int16)Invoke("GetAttributeNumber", aName);
        }

        public Int32 SetAttributeNumber(string aName, short idx)
        {
            return (Int32)Invoke("SetAttributeNumber", aName, idx);
        }
        #endregion
    }
}
