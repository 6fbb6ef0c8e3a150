/*
 * Adapts a bridge extension to Civil 3D by implementing the REX extension lifecycle callbacks. The
 * constructor creates the BDataCivil3D data object. The geometry helpers convert bridge
 * coordinates through the extension's UnitsBridge before building AutoCAD vectors and points.
 * OnCreate checks the current date against a fixed cutoff, then collects the active Civil 3D
 * document's corridors and either opens the road definition dialog or closes the extension. OnRun
 * passes the bridge data to the Civil 3D factory, and most other callbacks are empty or return a
 * fixed value.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using REX.Common;
using Autodesk.REX.Common;
using ACad = Autodesk.AutoCAD;
using ACadGeom = Autodesk.AutoCAD.Geometry;
using ACadSystem = Autodesk.AutoCAD.ApplicationServices;
using ACadDynamicServices = Autodesk.AutoCAD.DatabaseServices;

using ACivSystem = Autodesk.Civil.ApplicationServices;
using ACivDynamicServices = Autodesk.Civil.DatabaseServices;

using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Resources.Dialogs.Bridge;
using REX.Bridges.Common.Resources.Strings;
using BMessage = REX.Bridges.Common.Resources.Strings.BMessage;
using BCivilRoadDefinitionForm = REX.Bridges.Common.Resources.Dialogs.Bridge.BCivilRoadDefinitionForm;

namespace REX.Bridges.Common.Extension.Civil3D
{
    public class BExtensionCivil3D : BExtensionObject, REX.Common.IREXExtension, IBDataExtension
    {
        /// <summary>
        /// Created once in the constructor and bound to the same extension as this object.
        /// </summary>
        private BDataCivil3D m_Data = null;
        /// <summary>
        /// Untyped element id, set and read through CivilElementId; nothing in this class reads it.
        /// </summary>
        private object m_CivilElementId;

        public BExtensionCivil3D(BExtension extension)
            : base(extension)
        {
            m_Data = new BDataCivil3D(extension);
        }

        #region COORDINATE SYSTEMS
        /// <summary>
        /// Each component goes through AsInterfaceLength separately, so the vector is in the
        /// interface length units the units bridge reports, not in the bridge's internal units.
        /// </summary>
        public virtual ACadGeom.Vector3d AsVector3d(BXyz value)
        {
            double valueAsModelX = this.Extension.UnitsBridge.AsInterfaceLength(value.X);
            double valueAsModelY = this.Extension.UnitsBridge.AsInterfaceLength(value.Y);
            double valueAsModelZ = this.Extension.UnitsBridge.AsInterfaceLength(value.Z);
            return new ACadGeom.Vector3d(valueAsModelX, valueAsModelY, valueAsModelZ);
        }
        public virtual ACadGeom.Vector3d AsVector3d(double valueX, double valueY, double valueZ)
        {
            double valueAsModelX = this.Extension.UnitsBridge.AsInterfaceLength(valueX);
            double valueAsModelY = this.Extension.UnitsBridge.AsInterfaceLength(valueY);
            double valueAsModelZ = this.Extension.UnitsBridge.AsInterfaceLength(valueZ);
            return new ACadGeom.Vector3d(valueAsModelX, valueAsModelY, valueAsModelZ);
        }
        /// <summary>
        /// Same per-component conversion as AsVector3d, but returns a Point3d for positions rather
        /// than directions.
        /// </summary>
        public virtual ACadGeom.Point3d AsPoint3d(BXyz value)
        {
            double valueAsModelX = this.Extension.UnitsBridge.AsInterfaceLength(value.X);
            double valueAsModelY = this.Extension.UnitsBridge.AsInterfaceLength(value.Y);
            double valueAsModelZ = this.Extension.UnitsBridge.AsInterfaceLength(value.Z);
            return new ACadGeom.Point3d(valueAsModelX, valueAsModelY, valueAsModelZ);
        }
        #endregion COORDINATE SYSTEMS

        #region REFERENCES
        /// <summary>
        /// Both references are read on every access, so they follow whichever document is active at
        /// that moment.
        /// </summary>
        public virtual ACivSystem.CivilDocument CivilDocumentRef { get { return ACivSystem.CivilApplication.ActiveDocument; } }
        public virtual ACadSystem.Document AcadDocumentRef { get { return ACad.ApplicationServices.Application.DocumentManager.MdiActiveDocument; } }
        #endregion REFERENCES

        public virtual BDataCivil3D Data { get { return this.m_Data; } }
        IBData IBDataExtension.Data { get { return this.Data; } }
        /// <summary>
        /// The "as" cast yields null when the extension's factory is not a BFactoryCivil3D.
        /// </summary>
        public virtual BFactoryCivil3D Factory { get { return this.Extension.Factory as BFactoryCivil3D; } }

        public object CivilElementId { get { return this.m_CivilElementId; } set { this.m_CivilElementId = value; } }

        public virtual bool OnInitialize()
        {
            return true;
        }

        /// <summary>
        /// Runs start-up in order: date check, corridor collection, then the dialog. Both failure
        /// branches show a message and close the extension.
        /// </summary>
        public virtual void OnCreate()
        {



            #region not expired
            DateTime expiryDate = new DateTime(2011, 5, 1);
            // Only the date parts are compared, so the cutoff day itself already counts as past
            // it.
            if (DateTime.Now.Date >= expiryDate)
            {
                MessageBox.Show(
                        BMessage.EvaluationPeriodExpired,
                        String.Empty,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Hand);
                // Closing here skips the corridor step entirely.
                Extension.Close();
            }
            else
            {
                #endregion
                #region build corridor name list
                // The corridor ObjectIds are copied into a list so their count can be tested and
                // the list handed to the dialog.
                List<ACadDynamicServices.ObjectId> availableCorridors = new List<ACadDynamicServices.ObjectId>();

                foreach (ACadDynamicServices.ObjectId corridor in CivilDocumentRef.CorridorCollection)
                    availableCorridors.Add(corridor);
                #endregion
                #region show road definition dialog
                // The dialog opens only when at least one corridor exists. It is modal and owned
                // by the parent of the application context's control.
                if (availableCorridors.Count != 0)
                {
                    BCivilRoadDefinitionForm selectCorridorForm = new BCivilRoadDefinitionForm(Extension, availableCorridors);
                    selectCorridorForm.ShowDialog(ThisApplication.Context2.Control.Parent);
                }
                else
                {
                    MessageBox.Show(
                        BCivilIntegration.noCorridors,
                        BCivilIntegration.errorMessageBoxHeader,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Hand);
                    // With no corridors there is nothing to define a road on, so the user is told
                    // and the extension closes.
                    Extension.Close();
                }
                availableCorridors.Clear();
                #endregion
            }

        }
        public virtual void OnCreateDialogs()
        {
            Control fake = ((Control)this.Extension.GetMainControl()).Parent;
        }
        public virtual void OnCreateLayout()
        {
        }
        public virtual void OnSetDialogs()
        {
        }
        public virtual void OnSetData()
        {
        }
        public virtual void OnShowResults()
        {
        }
        public virtual void OnActivateLayout(REXLayoutItem LItem, bool Activate)
        {
        }
        public virtual void OnErrorSelected(REXErrorsEventArgs e)
        {
        }
        public virtual bool OnCanRun()
        {
            return true;
        }
        public virtual void OnRun()
        {
            // Bridge geometry is created only for bridge extensions; for any other extension kind
            // OnRun does nothing.
            if (this.Extension.IsBridgeExtension == true)
            {
                Factory.Create(this.Extension.Data.Bridge);
            }
        }
        public virtual bool OnCanClose()
        {
            return true;
        }
        public virtual bool OnCanClose(REXCanCloseType Type)
        {
            return true;
        }
        public virtual void OnClose()
        {
        }
        public virtual void OnPreferencesChanged()
        {
        }
        /// <summary>
        /// Returns an empty string for every name.
        /// </summary>
        public virtual string OnGetText(string Name)
        {
            return "";
        }
        public virtual object OnCommand(ref REXCommand CommandStruct)
        {
            return null;
        }

        public virtual object OnEvent(ref REXEvent EventStruct)
        {
            return null;
        }

        public virtual void OnUpdateDialogs()
        {
        }
        public virtual bool OnDataLoad()
        {
            return true;
        }
        public virtual void OnDataLoaded(bool Result)
        {
        }
        public virtual bool OnDataSave()
        {
            return true;
        }
        public virtual void OnDataSaved(bool Result)
        {
        }

        /// <summary>
        /// Returns true while setting Implemented to false, telling the caller that clearing is not
        /// handled here.
        /// </summary>
        public virtual bool OnClear(out bool Implemented)
        {
            Implemented = false;
            return true;
        }
        public virtual bool OnLoadTemplate()
        {
            return true;
        }
        public virtual bool OnSaveTemplate()
        {
            return true;
        }
    }
}
