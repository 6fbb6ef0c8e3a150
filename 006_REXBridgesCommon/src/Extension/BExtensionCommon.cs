/*
 * Extension object whose REX callbacks do nothing except OnCreate. Its initialization, run, close,
 * load, save and template checks succeed. Its text, command and event queries return empty or
 * null, so BExtension falls back to its own or to the base handling, and Data is null. OnCreate,
 * under Revit, deserializes the owning extension's data with the RoadAnbrinoZaFile serialization
 * type.
 */
namespace REX.Bridges.Common.Extension
{
    using Autodesk.REX.Common;
    using REX.Common;

    public class BExtensionCommon :
        BExtensionObject,
        IREXExtension,
        IBDataExtension
    {
        public BExtensionCommon(BExtension extension)
            : base(extension)
        {
        }

        public bool OnInitialize()
        {
            return true;
        }

        public void OnCreate()
        {
            if (this.ThisContext.Product.Type == REXInterfaceType.Revit)
            {
                this.Extension.Data.Deserialize(BDataSerializationType.RoadAnbrinoZaFile);
            }
        }
        public void OnCreateDialogs()
        {
        }

        public void OnCreateLayout()
        {
        }

        public void OnSetDialogs()
        {
        }

        public void OnSetData()
        {
        }

        public void OnShowResults()
        {
        }

        public void OnActivateLayout(REXLayoutItem LItem, bool Activate)
        {
        }

        public void OnErrorSelected(REXErrorsEventArgs e)
        {
        }

        public bool OnCanRun()
        {
            return true;
        }

        public void OnRun()
        {
        }

        public bool OnCanClose()
        {
            return true;
        }
        public bool OnCanClose(REXCanCloseType Type)
        {
            return true;
        }

        public void OnClose()
        {
        }

        public void OnPreferencesChanged()
        {
        }

        public string OnGetText(string Name)
        {
            // BExtension.OnGetText treats an empty string as no text and returns null.
            return "";
        }

        public object OnCommand(ref REXCommand CommandStruct)
        {
            // Null makes BExtension pass the command to the base class, and OnEvent below works
            // the same way.
            return null;
        }

        public object OnEvent(ref REXEvent EventStruct)
        {
            return null;
        }

        public void OnUpdateDialogs()
        {
        }

        public bool OnDataLoad()
        {
            return true;
        }

        public void OnDataLoaded(bool Result)
        {
        }

        public bool OnDataSave()
        {
            return true;
        }

        public void OnDataSaved(bool Result)
        {
        }

        public bool OnClear(out bool Implemented)
        {
            // Implemented false reports that clearing is not handled here.
            Implemented = false;
            return true;
        }

        public bool OnLoadTemplate()
        {
            return true;
        }

        public bool OnSaveTemplate()
        {
            return true;
        }
        
        public IBData Data
        {
            // With this object as the extension, BExtension.ExtensionData returns null.
            get { return null; }
        }
    }
}
