using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;

namespace REX.Common
{
    /// <summary>
    /// Rozhraní, které definuje funkcionalitu třídy pro ovládání rozšíření. Rozádní implenetuje pouze objekt rozšíření.
    /// </summary>
    public interface IREXExtensionAccess
    {
        /// <summary>
        /// Initialize
        /// Jde o fukci inicalizace rozšíření.
        /// </summary>
        void Initialize();
        /// <summary>
        /// Create
        /// Vytvoření rozšíření.
        /// </summary>
        /// <returns>true pokud je EXE komponenta v relaci.</returns>
        bool Create();

        /// <summary>
        /// Update
        /// Převedení všech podřízených objektů do patřičného quálního stavu.
        /// Po aktualizaci je možné se pohybovat v GUI.
        /// </summary>
        void Update();
        /// <summary>
        /// Destroy
        /// Odstranění rozšíření.
        /// </summary>
        /// <returns>
        /// Vratí příznak zda jsou operátorem provedeny nějaké změny.
        /// </returns>
        bool Destroy();
    }

    /// <summary>
    /// Rozhraní, které definuje funkcionalitu třídy pro ovládání rozšíření. Rozádní implenetuje pouze objekt rozšíření.
    /// </summary>
    public interface IREXExtensionAccess2 : IREXExtensionAccess
    {
        /// <summary>
        /// Event
        /// Jde o funkci, která se stará o systémové události mezi objektem rozšíření a doplňku.
        /// </summary>
        /// <remarks>Event</remarks>
        /// <returns>
        /// True, když operátor není oprávněn provést požadovanou akci.
        /// V opačnem případě vratí fale.
        /// </returns>
        bool Event(REXAccess.REXAccessEvent Ev);
    }

    /// <summary>
    /// Rozhraní, které definuje funkcionalitu třídy pro ovládání rozšíření. Rozádní implenetuje pouze objekt rozšíření.
    /// </summary>
    public interface IREXExtensionAccess3 : IREXExtensionAccess, IREXExtensionAccess2
    {
        /// <summary>
        /// Detach
        /// Vytvoření odpojení Dialog komponenty od existujího rozhraní doplňku.
        /// </summary>
        /// <remarks>Detach</remarks>
        void Detach();
    }

    /// <summary>
    /// Rozhraní, které definuje funkcionalitu třídy pro jednotkový editor.
    /// Džídy, které chtějí tuto funkcionalitu mohou implemetnovat toto rozhraní.
    /// </summary>
    public interface IREXExtensionAccessUnitsControl
    {
        /// <summary>
        /// Setup
        /// Proměnné v nastavení jsou nasdaveny v případě že se navje okno vrátí true
        /// jinak vrátí false a proměnné jsou nenastavené.
        /// </summary>
        bool Setup();
        /// <summary>
        /// Update
        /// Atualizace komponent v editoru na požadované hodnoty = povobení, vypnutí.        
        /// </summary>
        void Update();
    }
}
