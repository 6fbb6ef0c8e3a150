using System;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;

namespace REX.Common
{
    /// <summary>
    /// Kod 
    /// </summary>
    public enum REXExtensionNameContext
    {
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro GUI účely (MainCtrl).
        /// </summary>
        Name,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (serializace dat).
        /// </summary>
        DataSerialization,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (ikona na panelu tlačítek).
        /// </summary>
        Icon,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (ikona / text úrovně).
        /// </summary>
        Level,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (o rozšíření / text titulku).
        /// </summary>
        About,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (název helpu).
        /// </summary>
        Help,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (FileName).
        /// </summary>
        FileName,
        /// <summary>
        /// Kod reprezentuje schopnost získat jméno rozšíření pro program účely (Description).
        /// </summary>
        Description,
    }

    /// <summary>
    /// Rozhraní, které zajišťuje základní funkcionalitu modulu pro REX7.
    /// </summary>
    public interface IREXExtension
    {
        /// <summary>
        /// OnInitialize    
        /// </summary>
        /// <remarks>OnInitialize</remarks>
        bool OnInitialize();
        /// <summary>
        /// OnCreate    
        /// </summary>
        /// <remarks>OnCreate</remarks>
        void OnCreate();
        /// <summary>
        /// OnCreateDialogs    
        /// </summary>
        /// <remarks>OnCreateDialogs</remarks>
        void OnCreateDialogs();
        /// <summary>
        /// OnCreateLayout    
        /// </summary>
        /// <remarks>OnCreateLayout</remarks>
        void OnCreateLayout();
        /// <summary>
        /// OnSetDialogs    
        /// </summary>
        /// <remarks>OnSetDialogs</remarks>
        void OnSetDialogs();
        /// <summary>
        /// OnSetData    
        /// </summary>
        /// <remarks>OnSetData</remarks>
        void OnSetData();
        /// <summary>
        /// OnShowResults    
        /// </summary>
        /// <remarks>OnShowResults</remarks>
        void OnShowResults();
        /// <summary>
        /// OnActivateLayout    
        /// </summary>
        /// <remarks>OnActivateLayout</remarks>
        void OnActivateLayout(REXLayoutItem LItem, bool Activate);
        /// <summary>
        /// OnErrorSelected    
        /// </summary>
        /// <remarks>OnErrorSelected</remarks>
        void OnErrorSelected(REXErrorsEventArgs e);
        /// <summary>
        /// OnCanRun    
        /// </summary>
        /// <remarks>OnCanRun</remarks>
        bool OnCanRun();
        /// <summary>
        /// OnRun    
        /// </summary>
        /// <remarks>OnRun</remarks>
        void OnRun();
        /// <summary>
        /// OnCanClose    
        /// </summary>
        /// <remarks>OnCanClose</remarks>
        bool OnCanClose();
        /// <summary>
        /// OnCanClose    
        /// </summary>
        /// <remarks>OnCanClose</remarks>
        bool OnCanClose(REXCanCloseType Type);
        /// <summary>
        /// OnClose    
        /// </summary>
        /// <remarks>OnClose</remarks>
        void OnClose();
        /// <summary>
        /// OnPreferencesChanged    
        /// </summary>
        /// <remarks>OnPreferencesChanged</remarks>
        void OnPreferencesChanged();
        /// <summary>
        /// OnGetText    
        /// </summary>
        /// <remarks>OnGetText</remarks>
        string OnGetText(string Name);
        /// <summary>
        /// OnUpdateDialogs    
        /// </summary>
        /// <remarks>OnUpdateDialogs</remarks>
        void OnUpdateDialogs();
        /// <summary>
        /// OnDataLoad    
        /// </summary>
        /// <remarks>OnDataLoad</remarks>
        bool OnDataLoad();
        /// <summary>
        /// OnDataLoaded    
        /// </summary>
        /// <remarks>OnDataLoaded</remarks>
        void OnDataLoaded(bool Result);
        /// <summary>
        /// OnDataSave    
        /// </summary>
        /// <remarks>OnDataSave</remarks>
        bool OnDataSave();
        /// <summary>
        /// OnDataSaved    
        /// </summary>
        /// <remarks>OnDataSaved</remarks>
        void OnDataSaved(bool Result);
        /// <summary>
        /// OnClear    
        /// </summary>
        /// <remarks>OnClear</remarks>
        bool OnClear(out bool Implemented);
        /// <summary>
        /// OnLoadTemplate    
        /// </summary>
        /// <remarks>OnLoadTemplate</remarks>
        bool OnLoadTemplate();
        /// <summary>
        /// OnSaveTemplate    
        /// </summary>
        /// <remarks>OnSaveTemplate</remarks>
        bool OnSaveTemplate();
        /// <summary>
        /// OnCommand    
        /// </summary>
        /// <remarks>OnCommand</remarks>
        object OnCommand(ref REXCommand CommandStruct);
        /// <summary>
        /// OnEvent    
        /// </summary>
        /// <remarks>OnEvent</remarks>
        object OnEvent(ref REXEvent EventStruct);

    }

    /// <summary>
    /// Rozhraní, které zajišťuje základní funkcionalitu modulu pro REX7 verze 2.
    /// </summary>
    public interface IREXExtension2 : IREXExtension
    {
        /// <summary>
        /// OnRegionalSettingsChanged
        /// </summary>
        /// <remarks>OnRegionalSettingsChanged</remarks>
        void OnRegionalSettingsChanged();
        /// <summary>
        /// OnCanActivateLayout
        /// </summary>
        /// <remarks>OnCanActivateLayout</remarks>
        bool OnCanActivateLayout(REXLayoutItem LItem);
        /// <summary>
        /// OnGetExtensionName. Function is called when we need to acquire extension name of a specified context. For example, extension desires the program to change the name in MainCtrl or
        /// any other context.
        /// </summary>
        /// <param name="nameContext">A name context. Used for finding the correct name for certain program context</param>
        /// <returns>Extension name for a context given</returns>
        /// <remarks>OnGetExtensionName</remarks>
        string OnGetExtensionName(REXExtensionNameContext nameContext);

    }

    /// <summary>
    /// Rozhraní, které zajišťuje základní funkcionalitu modulu pro REX7 verze 3.
    /// </summary>
    public interface IREXExtension3 : IREXExtension, IREXExtension2
    {
        /// <summary>
        /// OnSetContext. Function is called when we need to set a context environment for an extension.
        /// </summary>
        /// <param name="context">A context to set</param>
        /// <remarks>OnSetContext</remarks>
        void OnSetContext(REXContext context);
    }


}
