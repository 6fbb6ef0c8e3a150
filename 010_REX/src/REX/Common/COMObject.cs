using System;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;

namespace REX.Common
{
    /// <summary>
    /// Base class that is able to be used to call COM Server object. This class
    /// uses methods and functions from inheritance tree (tree of COM-base classes).
    /// </summary>
    public class COMObject
    {
        #region Members
        /// <summary>
        /// Late-bound COM instance; every call goes through reflection, so names and argument types
        /// are checked only at run time.
        /// </summary>
        private object comObject;                        // COM object that we are using
        #endregion

        #region Constructors
        public COMObject()
        {
            comObject = null;
        }

        /// <summary>
        /// Constructor of pure COM servers like Excel or Word
        /// </summary>
        public COMObject(string ProgId)
        {
            Create(ProgId);
        }

        /// <summary>
        /// Object constructor with object being passed into it
        /// </summary>
        public COMObject(object COMObject)
        {
            comObject = COMObject;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Actual COM-object property
        /// </summary>
        public object Object
        {
            get
            {
                return comObject;
            }
            set
            {
                comObject = value;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Release of object
        /// </summary>
        public void Release()
        {
            // Releases the runtime callable wrapper once and clears the reference, so a second
            // call does nothing.
            if (comObject != null)
            {
                Marshal.ReleaseComObject(comObject);
                comObject = null;
            }
        }

        /// <summary>
        /// Create of base object for this class
        /// </summary>
        public bool Create(string ProgID)
        {
            // Any held object is released before a replacement is created, so each instance holds
            // at most one COM reference.
            if (comObject != null)
            {
                Release();
            }
            try
            {
                // Returns false instead of throwing when the ProgID is not registered or
                // activation fails.
                Type servermanType = TypeFromProgID(ProgID);
                if (servermanType != null)
                {
                    comObject = Activator.CreateInstance(servermanType);
                    if (comObject != null) return true;
                }
            }
            catch
            {
                comObject = null;
            }
            return false;
        }

        /// <summary>
        /// The class registered under the ProgID. A runtime without unmanaged activation (Mono) has no
        /// COM registry: there the loaded class that declares the ProgID (ProgIdAttribute) is the one.
        /// </summary>
        private static Type TypeFromProgID(string ProgID)
        {
            try
            {
                return Type.GetTypeFromProgID(ProgID);
            }
            catch (NotImplementedException)
            {
            }
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try { types = assembly.GetTypes(); }
                catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                foreach (Type type in types)
                {
                    ProgIdAttribute progId;
                    try { progId = (ProgIdAttribute)Attribute.GetCustomAttribute(type, typeof(ProgIdAttribute), false); }
                    catch (Exception) { continue; }
                    if (progId != null && progId.Value == ProgID)
                        return type;
                }
            }
            return null;
        }

        /// <summary>
        /// Create of base object for this class
        /// </summary>
        public bool CreateClassId(string ClsID)
        {
            if (comObject != null)
            {
                Release();
            }
            try
            {
                // A malformed CLSID string throws here and is turned into a false return.
                Guid guid = new Guid(ClsID);
                Type servermanType = Type.GetTypeFromCLSID(guid, false);
                if (servermanType != null)
                {
                    comObject = Activator.CreateInstance(servermanType);
                    if (comObject != null) return true;
                }
            }
            catch (Exception)
            {
                comObject = null;
            }
            return false;
        }

        /// <summary>
        /// Method call
        /// </summary>
        public object Invoke(string MethodName)
        {
            return Invoke(MethodName, BindingFlags.InvokeMethod, null);
        }

        /// <summary>
        /// Accessor (read) method for COMObject
        /// </summary>
        public object Get(string PropertyName)
        {
            return Invoke(PropertyName, BindingFlags.GetProperty, null);
        }

        /// <summary>
        /// Mutator, or value-changing (write) method for COMObject
        /// </summary>
        public void Put(string PropertyName, object Value)
        {
            Invoke(PropertyName, BindingFlags.SetProperty, new object[] { Value });
        }

        /// <summary>
        /// COM object invokation method
        /// </summary>
        public object Invoke(string MethodName, params object[] args)
        {
            return Invoke(MethodName, BindingFlags.InvokeMethod, args);
        }
        /// <summary>
        /// COM object invokation method with needed name and binding
        /// </summary>
        public object Invoke(string Name, BindingFlags bindingFlags, params object[] args)
        {
            // With no object, every call returns null, and Put silently does nothing. Callers that
            // cast the result of a value-type call will then throw.
            if (comObject == null) return null;
            // Errors raised inside the COM method come back as TargetInvocationException.
            return comObject.GetType().InvokeMember(Name, bindingFlags, null, comObject, args);
        }
        #endregion
    }
}
