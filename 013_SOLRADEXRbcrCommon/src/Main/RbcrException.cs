using System;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Decorated error class.
    /// </summary>
    public class RbcrException : Exception
    {
        /// <summary>
        /// The method that reported the error; it may be null, and then every name property returns
        /// "".
        /// </summary>
        private MethodBase _method;

        #region Constructors.
        /// <summary>
        /// The primary constructor.
        /// </summary>
        /// <param name="method">The error method.</param>
        /// <param name="ex">Source exception.</param>
        public RbcrException(MethodBase method, Exception ex) :
            this(method, ex.Message, ERbcrErrorCode.NotSpecified)
        {
        }
        /// <summary>
        /// The primary error constructor.
        /// </summary>
        /// <param name="method">The error method.</param>
        /// <param name="ex">Source exception.</param>
        /// <param name="code"></param>
        public RbcrException(MethodBase method, Exception ex, ERbcrErrorCode code) :
            this(method, ex.Message, code)
        {
        }
        /// <summary>
        /// The primary error constructor.
        /// </summary>
        /// <param name="method">The error method.</param>
        /// <param name="error">Error text.</param>
        /// <param name="code"></param>
        public RbcrException(MethodBase method, string error, ERbcrErrorCode code) :
            base(error)
        {
            // Building the exception also sets the global RbcrError.Code, even if the exception is
            // never thrown.
            this._method = method;
            RbcrError.Code = code;
        }
        #endregion
        #region Protected
        /// <summary>
        /// Get error assembly.
        /// </summary>
        public string AssemblyName
        {
            get
            {
                if (null != this._method)
                {
                    // Assembly
                    Assembly a = this._method.ReflectedType.Assembly;
                    // Name
                    return a.GetName().Name;
                }
                else
                    return "";
            }
        }
        /// <summary>
        /// Get error class namespace.
        /// </summary>
        public string NamespaceName
        {
            get
            {
                if (null != this._method)
                {
                    return this._method.ReflectedType.Namespace;
                }
                else
                    return "";
            }
        }
        /// <summary>
        /// Get error class name.
        /// </summary>
        public string TypeName
        {
            get
            {
                if (null != this._method)
                {
                    return this._method.ReflectedType.Name;
                }
                else
                    return "";
            }
        }
        /// <summary>
        /// Get method name.
        /// </summary>
        public string MethodName
        {
            get
            {
                if (null != this._method)
                {
                    return this._method.Name;
                }
                else
                    return "";
            }
        }
        /// <summary>
        /// Get error full name.
        /// </summary>
        public string FullName
        {
            get
            {
                // A separator is added only after a part that is not empty, as in "Asm ::
                // Ns.Type.Method"; with a null method the result is "".
                string asn = this.AssemblyName;
                if (0 < asn.Length) asn += " :: ";
                string nsn = this.NamespaceName;
                if (0 < nsn.Length) nsn += ".";
                string typn = this.TypeName;
                if (0 < typn.Length) typn += ".";
                return
                    asn +
                    nsn +
                    typn +
                    this.MethodName;
            }
        }
        #endregion
    }
}
