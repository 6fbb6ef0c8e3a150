/*
 * Reads and writes the values of one attribute on a late-bound COM object. Every getter and setter
 * passes a value name and a short index, and unboxes the reply. Data-pointer values move as
 * RbctData wrappers. Point and matrix values are passed through as plain objects.
 */
using System;

namespace REX.Common.DbShape.InvokeProxy
{
    public class RbctAttribute : COMObject
    {
        #region Constructors
        public RbctAttribute()
        {

        }
        #endregion

        #region Methods
        public int GetLongValue(string vName, short idx)
        {
            // idx is declared short, so it reaches the COM call as a boxed Int16; the reply must
            // be a boxed int.
            return (int)Invoke("GetLongValue", vName, idx);
        }

        public int GetObjectIdValue(string vName, short idx)
        {
            return (int)Invoke("GetObjectIdValue", vName, idx);
        }

        public double GetDoubleValue(string vName, short idx)
        {
            return (double)Invoke("GetDoubleValue", vName, idx);
        }

        public object GetPoint2dValue(string vName, short idx)
        {
            // The point value is returned as whatever object the COM call produced, with no
            // conversion.
            return Invoke("GetPoint2dValue", vName, idx);
        }

        public object GetPoint3dValue(string vName, short idx)
        {
            return Invoke("GetPoint3dValue", vName, idx);
        }

        public RbctData GetDataPointerValue(string vName, short idx)
        {
            RbctData dat = new RbctData();
            // The reply is attached to a new RbctData through Object, so no COM server is created
            // for it.
            dat.Object = Invoke("GetDataPointerValue", vName, idx);
            return dat;
        }

        public string GetStringValue(string vName, short idx)
        {
            return (string)Invoke("GetStringValue", vName, idx);
        }

        public object GetMatrix3dValue(string vName, short idx)
        {
            return Invoke("GetMatrix3dValue", vName, idx);
        }

        public int SetLongValue(string vName, int value, short idx)
        {
            // Setters send the value between the name and the index and return the COM call's int
            // result.
            return (int)Invoke("SetLongValue", vName, value, idx);
        }

        public int SetObjectIdValue(string vName, int value, short idx)
        {
            return (int)Invoke("SetObjectIdValue", vName, value, idx);
        }

        public int SetDoubleValue(string vName, double value, short idx)
        {
            return (int)Invoke("SetDoubleValue", vName, value, idx);
        }

        public int SetPoint2dValue(string vName, object value, short idx)
        {
            return (int)Invoke("SetPoint2dValue", vName, value, idx);
        }

        public int SetPoint3dValue(string vName, object value, short idx)
        {
            return (int)Invoke("SetPoint3dValue", vName, value, idx);
        }

        public int SetDataPointerValue(string vName, RbctData pValue, short idx)
        {
            // The raw COM object inside the wrapper is sent, not the RbctData itself; a null
            // pValue throws NullReferenceException before the call is made.
            return (int)Invoke("SetDataPointerValue", vName, pValue.Object, idx);
        }   

        public int SetStringValue(string vName, string value, short idx)
        {
            return (int)Invoke("SetStringValue", vName, value, idx);
        }

        public int SetMatrix3dValue(string vName, object value, short idx)
        {
            return (int)Invoke("SetMatrix3dValue", vName, value, idx);
        }

        public Int16 GetParameterNumber(string aName)
        {
            // The reply must be a boxed Int16 exactly; a boxed int would make this cast throw.
            return (Int16)Invoke("GetParameterNumber", aName);
        }


        public int SetParameterNumber(string aName, short idx)
        {
            return (int)Invoke("SetParameterNumber", aName, idx);            
        }

        #endregion
    }
}
