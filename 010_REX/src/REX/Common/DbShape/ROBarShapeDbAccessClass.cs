using System;
using System.Windows.Forms;

// Access to COM types
using ROBarShapeDbLib;

namespace REX.Common.DbShape
{
    /// <summary>
    /// This class must be used as base class in other, client-defined COM ROBarShapeDbAccess objects
    /// </summary>
    public class ROBarShapeDbAccessClass : REXCOMProxyClass<IROBarShapeDbAccess>
    {
        

        #region Constructor, destructor and related methods
        // ---------------------------------------------------------------------------
        // Standard constructor
        public ROBarShapeDbAccessClass()
            : base()
        { 
            // Create an instance of ROBarShapeDbLib.ROBarShapeDbAccessClass
            // using its CLASSID
            CreateAsServer(typeof(ROBarShapeDbLib.ROBarShapeDbAccessClass).GUID.ToString("B"));
        }
        #endregion // Constructor, destructor

        #region Public methods

        /// <summary>
        /// Release the Object
        /// </summary>
        public override void Release()
        {
            // Overridden only to forward to the base release.
            base.Release();
        }

        // ---------------------------------------------------------------------------
        // Static counterpart of Release(); it does nothing.
        public static void ReleaseStatic()
        {
        }
        #endregion // Public methods
    }
}
