using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;

namespace REX.Common
{
    /// <summary>
    /// Rozhraní, které definuje funkcionalitu třídy pro rozšíření. Jde o tzw. serverové třídy.
    /// Třídy, které chtějí být v REXu zařaděny do Revit rozšíření musí
    /// implementovat toto rozhraní.
    /// </summary>
    public interface IREXThisExtension
    {
        /// <summary>
        /// ThisExtension.
        /// Jde o instanci rozšíření =>REXExtension.
        /// </summary>
        /// <remarks>ThisExtension</remarks>
        REXExtension ThisExtension
        {
            // The setter lets the host attach the extension instance after the object is created.
            get;                // ThisExtension : Get
            set;                // ThisExtension : Set
        }

        /// <summary>
        /// ThisApplication.
        /// Jde o aktuálně otevřenou REXApplikaci.
        /// </summary>
        /// <remarks>ThisApplication</remarks>
        REXApplication ThisApplication
        {
            // This property is read-only here, so the implementing class decides where the
            // application comes from.
            get;                // ThisApplication : Get
        }

        /// <summary>
        /// ThisContext.
        /// Jde o aktuální kontext z REXstartup.
        /// </summary>
        /// <remarks>ThisContext</remarks>
        REXContext ThisContext
        {
            // This property is read-only here, and the context is supplied by the implementing
            // class.
            get;                // ThisContext : Get
        }
       
    }
}
