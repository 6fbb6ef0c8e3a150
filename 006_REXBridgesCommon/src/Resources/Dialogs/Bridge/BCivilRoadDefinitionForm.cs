/*
 * Shows a dialog where the user picks a Civil 3D corridor, one of its baselines, a baseline region
 * and a topology profile, then builds a road part from that choice and stores it in the
 * extension's data. The combo boxes form a cascade: selecting a corridor reloads the baselines,
 * and selecting a baseline reloads the regions and the profiles. Each reload reads the drawing
 * inside its own transaction. The Edit button lets the user pick a stored bridge in the drawing
 * and deserializes its data. The result is kept in the defaults field and then used to preselect
 * the matching corridor, baseline, profile and region. The same source also holds an image panel
 * that reloads its images when its element or that element's categories change, and an empty base
 * panel for grid view parameter controls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.CivilSupport;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using RoadDataModel;
using RoadDataModel.Common;
using RoadDataModel.Road;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;
using CivilFactory = REX.Bridges.Common.Extension.Civil3D.BFactoryCivil3D;
using BlockReference = Autodesk.AutoCAD.DatabaseServices.BlockReference;
using Image = System.Drawing.Image;
using BCivilRoadDefinitionFormImages = REX.Bridges.Common.Resources.Images.BCivilRoadDefinitionForm;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    /// <summary>
    /// Dialog that turns a corridor, baseline, region and profile choice into the extension's road
    /// data; it can be prefilled from a bridge already placed in the drawing.
    /// </summary>
    public class BCivilRoadDefinitionForm : BExtensionForm
    {
        #region Fields

        /// <summary>
        /// Values read from a stored bridge by RefreshWindow. While this is null, each update
        /// method falls back to choosing the first usable item. Once it is set, the methods prefer
        /// items that match it by name or by station range.
        /// </summary>
        private ExtendedRoad defaults;

        #endregion

        #region Constructors

        /// <summary>
        /// Does not call InitializeComponent, so every control field stays null after this
        /// constructor.
        /// </summary>
        public BCivilRoadDefinitionForm()
        {

        }

        /// <summary>
        /// Builds the controls, sets up unit formatting, and lists the given corridors. Selecting
        /// the first corridor starts the baseline, region and profile cascade before the dialog is
        /// shown.
        /// </summary>
        public BCivilRoadDefinitionForm(BExtension Ext, List<ObjectId> corridorIds)
            : base(Ext)
        {
            InitializeComponent();

            Icon = BCivilRoadDefinitionFormImages.Civil3D;

            regionText.Text = string.Empty;
            profileText.Text = string.Empty;

            // updating unit formating for units here
            BExtensionCivilUnitsBridge civilUnity = Extension.UnitsBridge as BExtensionCivilUnitsBridge;
            // The units provider is initialized with the Civil document before it is assigned, so
            // values formatted through the units bridge follow the drawing's settings.
            CivilUnitsProviderNET civilFormat = new CivilUnitsProviderNET(Extension);

            civilFormat.InitializeProvider(CivilDoc);
            civilUnity.UnitsFormatProvider = civilFormat;

            // Must run before UpdatePanel: display members have to be set and the dependent combos
            // disabled before the corridor selection sets off the cascade.
            InitComponents();

            // using transaction for access to DB
            using (var trans =
                AcadDoc.Database.TransactionManager.StartTransaction())
            {
                CivilFactory Factory = this.Extension.Factory as CivilFactory;
                // Selecting a corridor here fires corridorCombo_SelectedIndexChanged. That handler
                // opens its own transaction while this one is still active.
                UpdatePanel(corridorIds, trans);
                Text = BCivilIntegration.windowTitle;
                trans.Commit();
            }

        }

        #endregion

        #region Protected Members

        /// <summary>
        /// Disposes the designer component container only when called from Dispose, then lets the
        /// base form release the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer-created controls. regionText shows the selected baseline's alignment name, and
        /// profileText shows that baseline's own profile name.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button ButtonCancel;
        private System.Windows.Forms.Button ButtonOK;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox corridorCombo;
        private System.Windows.Forms.Label corridorLbl;
        private System.Windows.Forms.Label regionLbl;
        private System.Windows.Forms.Label profileLbl;
        private System.Windows.Forms.Label baseLineLbl;
        private System.Windows.Forms.ComboBox corridorRegionCombo;
        private System.Windows.Forms.ComboBox corridorBaseLineCombo;
        private System.Windows.Forms.Label regionText;
        private System.Windows.Forms.Label AlignmentLbl;
        private System.Windows.Forms.Label profileText;
        private System.Windows.Forms.Label topLbl;
        private System.Windows.Forms.ComboBox topologyProfileCombo;
        private System.Windows.Forms.Button ButtonEdit;

        /// <summary>
        /// Lays out the controls from the form's resources and wires the button and combo handlers.
        /// The corridor, baseline and region combos are list-only, so their selection always comes
        /// from their items.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BCivilRoadDefinitionForm));
            this.panel1 = new System.Windows.Forms.Panel();
            this.ButtonEdit = new System.Windows.Forms.Button();
            this.ButtonCancel = new System.Windows.Forms.Button();
            this.ButtonOK = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.topLbl = new System.Windows.Forms.Label();
            this.topologyProfileCombo = new System.Windows.Forms.ComboBox();
            this.profileText = new System.Windows.Forms.Label();
            this.regionText = new System.Windows.Forms.Label();
            this.AlignmentLbl = new System.Windows.Forms.Label();
            this.regionLbl = new System.Windows.Forms.Label();
            this.profileLbl = new System.Windows.Forms.Label();
            this.baseLineLbl = new System.Windows.Forms.Label();
            this.corridorRegionCombo = new System.Windows.Forms.ComboBox();
            this.corridorBaseLineCombo = new System.Windows.Forms.ComboBox();
            this.corridorCombo = new System.Windows.Forms.ComboBox();
            this.corridorLbl = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.ButtonEdit);
            this.panel1.Controls.Add(this.ButtonCancel);
            this.panel1.Controls.Add(this.ButtonOK);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // ButtonEdit
            // 
            resources.ApplyResources(this.ButtonEdit, "ButtonEdit");
            this.ButtonEdit.Name = "ButtonEdit";
            this.ButtonEdit.UseVisualStyleBackColor = true;
            this.ButtonEdit.Click += new System.EventHandler(this.ButtonEdit_Click);
            // 
            // ButtonCancel
            // 
            resources.ApplyResources(this.ButtonCancel, "ButtonCancel");
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.UseVisualStyleBackColor = true;
            this.ButtonCancel.Click += new System.EventHandler(this.ButtonCancel_Click);
            // 
            // ButtonOK
            // 
            resources.ApplyResources(this.ButtonOK, "ButtonOK");
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.UseVisualStyleBackColor = true;
            this.ButtonOK.Click += new System.EventHandler(this.ButtonOK_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.topLbl);
            this.groupBox1.Controls.Add(this.topologyProfileCombo);
            this.groupBox1.Controls.Add(this.profileText);
            this.groupBox1.Controls.Add(this.regionText);
            this.groupBox1.Controls.Add(this.AlignmentLbl);
            this.groupBox1.Controls.Add(this.regionLbl);
            this.groupBox1.Controls.Add(this.profileLbl);
            this.groupBox1.Controls.Add(this.baseLineLbl);
            this.groupBox1.Controls.Add(this.corridorRegionCombo);
            this.groupBox1.Controls.Add(this.corridorBaseLineCombo);
            this.groupBox1.Controls.Add(this.corridorCombo);
            this.groupBox1.Controls.Add(this.corridorLbl);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // topLbl
            // 
            resources.ApplyResources(this.topLbl, "topLbl");
            this.topLbl.Name = "topLbl";
            // 
            // topologyProfileCombo
            // 
            this.topologyProfileCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.topologyProfileCombo.FormattingEnabled = true;
            resources.ApplyResources(this.topologyProfileCombo, "topologyProfileCombo");
            this.topologyProfileCombo.Name = "topologyProfileCombo";
            // 
            // profileText
            // 
            resources.ApplyResources(this.profileText, "ProfileName");
            this.profileText.Name = "ProfileName";
            // 
            // regionText
            // 
            resources.ApplyResources(this.regionText, "AlignmentName");
            this.regionText.Name = "AlignmentName";
            // 
            // AlignmentLbl
            // 
            resources.ApplyResources(this.AlignmentLbl, "AlignmentLbl");
            this.AlignmentLbl.Name = "AlignmentLbl";
            // 
            // regionLbl
            // 
            resources.ApplyResources(this.regionLbl, "regionLbl");
            this.regionLbl.Name = "regionLbl";
            // 
            // profileLbl
            // 
            resources.ApplyResources(this.profileLbl, "profileLbl");
            this.profileLbl.Name = "profileLbl";
            // 
            // baseLineLbl
            // 
            resources.ApplyResources(this.baseLineLbl, "baseLineLbl");
            this.baseLineLbl.Name = "baseLineLbl";
            // 
            // corridorRegionCombo
            // 
            this.corridorRegionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.corridorRegionCombo.FormattingEnabled = true;
            resources.ApplyResources(this.corridorRegionCombo, "corridorRegionCombo");
            this.corridorRegionCombo.Name = "corridorRegionCombo";
            this.corridorRegionCombo.SelectedIndexChanged += new System.EventHandler(this.corridorRegionCombo_SelectedIndexChanged);
            // 
            // corridorBaseLineCombo
            // 
            this.corridorBaseLineCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.corridorBaseLineCombo.FormattingEnabled = true;
            resources.ApplyResources(this.corridorBaseLineCombo, "corridorBaseLineCombo");
            this.corridorBaseLineCombo.Name = "corridorBaseLineCombo";
            this.corridorBaseLineCombo.SelectedIndexChanged += new System.EventHandler(this.corridorBaseLineCombo_SelectedIndexChanged);
            // 
            // corridorCombo
            // 
            this.corridorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.corridorCombo.FormattingEnabled = true;
            resources.ApplyResources(this.corridorCombo, "corridorCombo");
            this.corridorCombo.Name = "corridorCombo";
            this.corridorCombo.SelectedIndexChanged += new System.EventHandler(this.corridorCombo_SelectedIndexChanged);
            // 
            // corridorLbl
            // 
            resources.ApplyResources(this.corridorLbl, "corridorLbl");
            this.corridorLbl.Name = "corridorLbl";
            // 
            // BCivilRoadDefinitionForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "BCivilRoadDefinitionForm";
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Drawing document reached through the extension cast in ExtensionCivil; all transactions
        /// in this form are started on its database.
        /// </summary>
        Document AcadDoc
        {
            get
            {
                return ExtensionCivil.ExtensionCivil.AcadDocumentRef;
            }
        }

        /// <summary>
        /// Civil document used to set up the units provider in the constructor.
        /// </summary>
        CivilDocument CivilDoc
        {
            get
            {
                return ExtensionCivil.ExtensionCivil.CivilDocumentRef;
            }
        }

        /// <summary>
        /// The form's extension cast to BExtension; the Civil document, the drawing document and
        /// the road data are reached through it.
        /// </summary>
        internal BExtension ExtensionCivil
        {
            get
            {
                return ((BExtension)ThisExtension);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Display member names select which property each item shows; regions show their Name,
        /// while corridors, baselines and profiles show DisplayName. Baseline and region stay
        /// disabled until a corridor is chosen.
        /// </summary>
        private void InitComponents()
        {
            corridorCombo.DisplayMember = "DisplayName";
            corridorBaseLineCombo.DisplayMember = "DisplayName";
            corridorRegionCombo.DisplayMember = "Name";
            topologyProfileCombo.DisplayMember = "DisplayName";
            EnableComboBox(corridorBaseLineCombo, false);
            EnableComboBox(corridorRegionCombo, false);
        }

        /// <summary>
        /// Single place where the enabled state of the cascading combos changes.
        /// </summary>
        private void EnableComboBox(ComboBox cb, bool enable)
        {
            cb.Enabled = enable;
        }

        /// <summary>
        /// Lists only ids that open as corridors and skips any others silently. Selecting index 0
        /// starts the cascade. If no id is a corridor, nothing is selected and the baseline and
        /// region combos stay disabled.
        /// </summary>
        private void UpdatePanel(List<ObjectId> idList,
                                 Autodesk.AutoCAD.DatabaseServices.Transaction trans)
        {
            foreach (var id in idList)
            {
                Corridor corr =
                    trans.GetObject(id,
                                     OpenMode.ForRead) as Corridor;

                if (corr != null)
                {
                    corridorCombo.Items.Add(
                          new ComboItem(corr.ObjectId, corr.Name));
                }

            }

            if (corridorCombo.Items.Count > 0)
            {
                corridorCombo.SelectedIndex = 0;
            }

        }

        /// <summary>
        /// Binds the alignment's profiles and prefers the stored default profile name, but never
        /// the baseline's own profile. Example: baseline profile P1, list [P1, P2, P3], default
        /// "P3" selects P3; with no defaults it selects P2.
        /// </summary>
        private void UpdateTopologyProfiles(ObjectId baselineProfileId, List<ComboItem> names)
        {
            // Binding a non-empty list selects its first item, which can be the baseline's own
            // profile until one of the passes below changes it.
            topologyProfileCombo.DataSource = names;

            bool foundDefault = false;
            if( defaults != null )
            {
                foreach( ComboItem item in topologyProfileCombo.Items )
                {
                    if( baselineProfileId != item.ObjectId &&
                        item.DisplayName == defaults.Profile() )
                    {
                        topologyProfileCombo.SelectedItem = item;
                        foundDefault = true;

                        break;
                    }
                }
            }
            
            // When no stored profile matched, this pass selects the first profile that is not the
            // baseline's own. If every entry is that profile, the selection made by the data
            // source binding is kept.
            if( !foundDefault && topologyProfileCombo.Items.Count > 0 )
            {
                foreach( ComboItem combo in names )
                {
                    if( baselineProfileId != combo.ObjectId )
                    {
                        topologyProfileCombo.SelectedItem = combo;
                        
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Binds the baseline's regions and, when defaults exist, selects the region whose start
        /// and end stations both match within the tolerance. Example: stored range 100 to 250
        /// matches a region from 100.0000001 to 250. If nothing matches, the binding's first region
        /// stays selected.
        /// </summary>
        private void UpdateRegions(List<ExtendedRegion> regions)
        {
            corridorRegionCombo.DataSource = regions;
            if (defaults != null)
            {
                foreach (ExtendedRegion item in corridorRegionCombo.Items)
                {
                    if (System.Math.Abs(item.StartStation - defaults.Start()) < Constants.DeltaInDoubleComparsion &&
                        System.Math.Abs(item.EndStation - defaults.End()) < Constants.DeltaInDoubleComparsion)
                    {
                        corridorRegionCombo.SelectedItem = item;
                        break;
                    }
                }
            }
        }

        //Dependency - if the corridor is changed the baseLines have to be changed
        private void corridorCombo_SelectedIndexChanged(object sender, EventArgs e)
        {

            // Null when the combo has no selection. In that case nothing is reloaded and the
            // dependent combos keep their state.
            ComboItem corr = corridorCombo.SelectedItem as ComboItem;

            if (corr != null)
            {
                // Baselines are reloaded before the dependent combos are enabled, so the user
                // never sees them enabled with stale items.
                UpdateBaseLines(corr);
                EnableComboBox(corridorRegionCombo, true);
                EnableComboBox(corridorBaseLineCombo, true);
            }
        }

        /// <summary>
        /// Reads every baseline of the chosen corridor into an ExtendedBaseline carrying its
        /// alignment, station range, own profile, all alignment profiles and regions. It then
        /// selects the baseline whose alignment matches the defaults, or else the first one.
        /// </summary>
        private void UpdateBaseLines(ComboItem corr)
        {
            using (var trans =
                   AcadDoc.Database.TransactionManager.StartTransaction())
            {
                Corridor objCorrridor =
                          trans.GetObject(corr.ObjectId,
                                           OpenMode.ForRead) as Corridor;

                // Iterate through the baselines
                var itr = objCorrridor.Baselines.GetEnumerator();
                // Clearing makes a corridor change replace the baseline list rather than append to
                // it. Regions and profiles are rebound only when the new baseline selection fires
                // its handler.
                corridorBaseLineCombo.Items.Clear();
                int baseLineProfileIndex = 1;
                while (itr.MoveNext())
                {
                    var baseLine = itr.Current as Baseline;

                    if (baseLine != null)
                    {

                        Autodesk.Civil.Land.DatabaseServices.Alignment alignmentObject =
                            trans.GetObject(baseLine.AlignmentId,
                                             OpenMode.ForRead) as Autodesk.Civil.Land.DatabaseServices.Alignment;

                        // If opening the baseline's profile throws, the baseline is still listed,
                        // just without its own profile.
                        Profile profileObject = null;
                        try
                        {
                            profileObject =
                                trans.GetObject(baseLine.ProfileId,
                                                OpenMode.ForRead) as Profile;
                        }
                        catch(Exception)
                        {
                            profileObject = null;
                        }

                        var regItr = baseLine.BaselineRegions.GetEnumerator();

                        // Each region keeps its start, end and sorted stations; UpdateRegions
                        // later matches on the start and end values.
                        List<ExtendedRegion> regions = new List<ExtendedRegion>();
                        while (regItr.MoveNext())
                        {
                            Autodesk.Civil.Roadway.DatabaseServices.BaselineRegion region = regItr.Current as Autodesk.Civil.Roadway.DatabaseServices.BaselineRegion;

                            if (region != null)
                            {
                                regions.Add(new ExtendedRegion(region.StartStation, region.EndStation, region.SortedStations(), ExtensionCivil));
                            }

                        }

                        // Holds every profile of the alignment, the baseline's own included;
                        // UpdateTopologyProfiles avoids selecting that one.
                        List<ComboItem> profiles = new List<ComboItem>();
                        
                        // add all profiles
                        foreach (ObjectId profileId in alignmentObject.GetProfileIds())
                        {
                            Profile profile =
                            trans.GetObject(profileId,
                                                OpenMode.ForRead) as Profile;

                            profiles.Add(new ComboItem(profile.ObjectId, profile.Name));
                        }

                        // The post-increment numbers the listed baselines 1, 2, 3… in enumeration
                        // order, counting only entries that cast to Baseline.
                        var extendedBaseLine = new ExtendedBaseline(baseLineProfileIndex++,
                                                   new ComboItem(alignmentObject.ObjectId, alignmentObject.Name),
                                                   alignmentObject.StartingStation,
                                                   alignmentObject.EndingStation,
                                                   corr,
                                                   new ComboItem(profileObject != null ? profileObject.ObjectId : alignmentObject.ObjectId, profileObject != null ? profileObject.Name : string.Empty),
                                                   profiles,
                                                   regions);

                        corridorBaseLineCombo.Items.Add(extendedBaseLine);
                    }
                }
                // All objects were opened for read only; the commit just ends the transaction.
                trans.Commit();
            }

            // Runs after the transaction closes. Selecting an item fires
            // corridorBaseLineCombo_SelectedIndexChanged, which rebinds regions and profiles.
            bool findItem = false;
            if( defaults != null )
            {
                foreach( ExtendedBaseline item in corridorBaseLineCombo.Items )
                {
                    // Baselines are matched to the stored alignment by display name only, and the
                    // first match wins.
                    if( item.DisplayName == defaults.Alignment() )
                    {
                        corridorBaseLineCombo.SelectedItem = item;
                        findItem = true;
                        break;
                    }
                }
            }

            // With no match and at least one baseline, the first is selected; an empty corridor
            // leaves the list empty with no selection.
            if( !findItem && corridorBaseLineCombo.Items.Count > 0 )
            {
                corridorBaseLineCombo.SelectedIndex = 0;
                EnableComboBox(corridorBaseLineCombo, true);
            }
        }

        /// <summary>
        /// Shows the chosen baseline's alignment and profile names, then rebinds regions and
        /// topology profiles, which applies any defaults.
        /// </summary>
        private void corridorBaseLineCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            ExtendedBaseline baseLine = corridorBaseLineCombo.SelectedItem as ExtendedBaseline;
            if (baseLine != null)
            {
                regionText.Text = baseLine.AlignmentName;
                profileText.Text = baseLine.ProfileName;

                UpdateRegions(baseLine.Regions);
                UpdateTopologyProfiles(baseLine.ProfileObjectId,
                    baseLine.Profiles
                    );
            }
        }

        /// <summary>
        /// Region changes need no follow-up; the selected region is read only when OK is clicked.
        /// </summary>
        private void corridorRegionCombo_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Closing the extension ends the whole data wizard, not only this dialog.
        /// </summary>
        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            // close data wizard if cancel is clicked.
            this.Extension.Close();

            // close this form.
            Close();
        }

        /// <summary>
        /// Checks that a region and a baseline are chosen, builds a road part from the selection,
        /// and stores it as the extension's road. The data is then written to a temporary file and
        /// read back.
        /// </summary>
        private void ButtonOK_Click(object sender, EventArgs e)
        {
            Close();

            ExtendedRegion region = corridorRegionCombo.SelectedItem as ExtendedRegion;

            // SetError reports a warning and closes the extension, and nothing further is done.
            if (region == null) { SetError(BCivilIntegration.errorRegionNotSelected); return; }
            ExtendedBaseline baseLine = corridorBaseLineCombo.SelectedItem as ExtendedBaseline;
            if (baseLine == null) { SetError(BCivilIntegration.errorBaseLine); return; }
            ComboItem profile = topologyProfileCombo.SelectedItem as ComboItem;
            ComboItem corridor = corridorCombo.SelectedItem as ComboItem;

            // The corridor is passed by its display name, together with the chosen baseline,
            // region and profile items.
            RoadPart newRoad =
                ExtensionCivil.ExtensionCivil.Factory.PrepareRoad(baseLine, region, profile, corridor.DisplayName);

            ExtensionCivil.Data.Road = newRoad;
            string originalFilePath = ExtensionCivil.Data.FilePath;
            // GetTempFileName creates an empty file and returns its full path; because that path
            // is rooted, Path.Combine returns it unchanged.
            string tempFileName = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetTempFileName());
            // The data's file path is swapped to the temp file only for the serialize and
            // deserialize round trip, then restored, so the extension keeps its own path.
            ExtensionCivil.Data.FilePath = tempFileName;
            ExtensionCivil.Data.Serialize(BDataSerializationType.RoadAnbrinoZaFile);
            // Reloads the data from what was just written, so Data ends up in the state produced
            // by the RoadAnbrinoZaFile format.
            ExtensionCivil.Data.Deserialize(BDataSerializationType.RoadAnbrinoZaFile);
            ExtensionCivil.Data.FilePath = originalFilePath;

            // A failure to delete the temp file is ignored; the road has already been stored.
            try
            {
                if (System.IO.File.Exists(tempFileName))
                {
                    System.IO.File.Delete(tempFileName);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Reports the message as an OK-only warning under the control header, then closes the
        /// extension, which ends the wizard.
        /// </summary>
        private void SetError(string errorMessage)
        {
            ExtensionCivil.System.SystemBase.Errors.AddError(BCivilIntegration.errorMessageADSKControlHeader, errorMessage, null, REXErrorLevel.ERRMSG_WARNING_OK);
            Extension.Close();
        }

        /// <summary>
        /// Runs the bridge pick and prefill. The transaction is disposed without Commit, which
        /// aborts it; GetBridge only opens objects for read.
        /// </summary>
        private void ButtonEdit_Click(object sender, EventArgs e)
        {
            using (Transaction trans = AcadDoc.Database.TransactionManager.StartTransaction())
            {
                GetBridge(AcadDoc.Editor, trans);
            }
        }

        /// <summary>
        /// Holds the road, alignment, profile names and the station range read from a stored
        /// bridge; the values are fixed at construction and exposed through accessor methods.
        /// </summary>
        class ExtendedRoad
        {
            public ExtendedRoad( string road, string alignment, string topology, double start, double end )
            {
                this.road =road;
                this.alignment =alignment;
                this.profile =topology;
                this.start =start;
                this.end =end;
            }

            public string Road()
            {
                return road;
            }

            public string Alignment()
            {
                return alignment;
            }

            public string Profile()
            {
                return profile;
            }

            public double Start()
            {
                return start;
            }

            public double End()
            {
                return end;
            }
            private string road;
            private string alignment;
            private string profile;
            private double start;
            private double end;
        }

        /// <summary>
        /// Stores the loaded road's names and stations as defaults, selects the corridor with the
        /// same name, then reruns the cascade so baseline, profile and region follow the defaults.
        /// </summary>
        private void RefreshWindow( RoadPart road )
        {
            string roadName = road.ParentAlignment.ParentAlignment.ParentRoad.Name;
            string alignName = road.ParentAlignment.ParentAlignment.Name;
            // The topology profile index is used both to pick the vertical profile and to pick the
            // profile alignment inside it.
            string profileName = road.ParentAlignment.ParentAlignment.VerticalProfile[road.ParentAlignment.TopologyProfileIndex].ProfileAlignments[road.ParentAlignment.TopologyProfileIndex].Name;

            double start = road.Start;
            double end = road.End;

            defaults = new ExtendedRoad( roadName, alignName, profileName,
                                       start, end
                );

            // With a null or empty road name the defaults are still kept, but the combos are not
            // refreshed until the user changes a selection.
            if( roadName != null && roadName != string.Empty )
            {
                foreach( ComboItem item in corridorCombo.Items )
                {
                    if( item.DisplayName == roadName )
                    {
                        corridorCombo.SelectedItem =
                            item;
                        break;
                    }
                }

                // Called directly because if the matching corridor was already selected, setting
                // SelectedItem raises no event and the cascade with the new defaults would not
                // run.
                corridorCombo_SelectedIndexChanged(corridorCombo, null);
            }
        }

        /// <summary>
        /// Asks the user for a single selection and resolves it to a block reference, or else to
        /// the group containing the first selected object. It loads that object's stored data into
        /// the extension and refreshes the form. Every path returns null, and any exception ends
        /// the method silently.
        /// </summary>
        public BlockReference GetBridge(Editor editor,
                                        Autodesk.AutoCAD.DatabaseServices.Transaction transaction)
        {
            BExtensionCivil3D civilExtension = Extension.ExtensionCivil;

            try
            {
                PromptSelectionOptions pso = new PromptSelectionOptions();
                pso.SingleOnly = true;
                DBObject founbrinoZa = null;

                PromptSelectionResult promptResult = editor.GetSelection(pso);
                SelectionSet selection = promptResult.Value;

                var itr = selection.GetEnumerator();

                bool found = false;
                // The loop does not stop at a match, so when several block references are selected
                // the last one found is used.
                while (itr.MoveNext())
                {
                    SelectedObject selObject = itr.Current as SelectedObject;
                    if (selObject != null)
                    {
                        DBObject db = transaction.GetObject(selObject.ObjectId, OpenMode.ForRead);
                        // check if first selection uses block reference
                        if (db is BlockReference)
                        {
                            founbrinoZa = db as BlockReference;
                            found = true;
                        }
                    }

                }
                // check if window was selected, if yes we have to iterate through the groups
                // to find parent. Quite different than in civil3d
                if (!found)
                {
                    itr.Reset();
                    ObjectId selId = new ObjectId(new IntPtr(-1));
                    while (itr.MoveNext())
                    {
                        var selObject = itr.Current as SelectedObject;
                        if (selObject != null)
                        {
                            selId = selObject.ObjectId;
                            break;
                        }
                    }
                    // find parent
                    DBDictionary dict = (DBDictionary)transaction.GetObject(AcadDoc.Database.GroupDictionaryId, OpenMode.ForRead);
                    var iter = dict.GetEnumerator();
                    while (iter.MoveNext())
                    {
                        var dictEntry = (System.Collections.DictionaryEntry)iter.Current;
                        Group grp = (Group)transaction.GetObject((ObjectId)dictEntry.Value, OpenMode.ForRead);
                        if (grp != null)
                        {
                            ObjectId[] ids = grp.GetAllEntityIds();
                            // check if object has selid as one of it's childern
                            foreach (var id in ids)
                            {
                                if (id == selId)
                                {
                                    founbrinoZa = grp;
                                    // This break leaves only the id loop; the check below leaves
                                    // the group loop.
                                    break;
                                }
                            }
                            // we already have object, let's get out of here
                            if (founbrinoZa != null)
                            {
                                break;
                            }
                        }
                    }
                }
                #region civil3dComponents
                if (founbrinoZa != null)
                {
                    // The serializer writes the object's stored data to a file and returns that
                    // file's name.
                    CivilSerializerNET sr = new CivilSerializerNET();

                    // load data from object
                    string fileName = sr.GetBridgeData(founbrinoZa, transaction);

                    // update civil engine element
                    civilExtension.CivilElementId = founbrinoZa.ObjectId;

                    //loading file
                    if (System.IO.File.Exists(fileName))
                    {
                        // As in the OK handler, the data's path points at the file only while
                        // deserializing and is restored right after.
                        string originalFileName = ExtensionCivil.Data.FilePath;
                        ExtensionCivil.Data.FilePath = fileName;
                        ExtensionCivil.Data.Deserialize(BDataSerializationType.RoadAnbrinoZaFile);
                        ExtensionCivil.Data.FilePath = originalFileName;

                        // RefreshWindow runs only when the loaded data contains a road; otherwise
                        // the form keeps its current selection.
                        if (ExtensionCivil.Data.Road != null)
                        {
                            RefreshWindow(ExtensionCivil.Data.Road);
                        }

                        // The loaded file is deleted, and a failure to do so is ignored.
                        try
                        {
                            if (System.IO.File.Exists(fileName))
                            {
                                System.IO.File.Delete(fileName);
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                #endregion
            }
            catch
            {
            }

            return null;
        }

        #endregion

    }

    /// <summary>
    /// Represents a panel for displaying images associated with the customizable element.
    /// </summary>
    public class BCustomizableElementImagesControl : BImagesPanel
    {
        #region Fields

        /// <summary>
        /// Backing field for Element; the setter moves the PropertyChanged subscription whenever it
        /// changes.
        /// </summary>
        private BElement element;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes new instance of the <see cref="BCustomizableElementImagesControl"/> class.
        /// </summary>
        public BCustomizableElementImagesControl()
        {
            // do nothing
        }

        /// <summary>
        /// Initializes new instance of the <see cref="BCustomizableElementImagesControl"/> class with the extension and element definitions.
        /// </summary>
        public BCustomizableElementImagesControl(BExtension extension)
            : base(extension) { }

        #endregion

        #region Methods

        /// <summary>
        /// Gets the enumeration of available images.
        /// </summary>
        /// <returns>The enumeration of available images for current element.</returns>
        protected virtual IEnumerable<Image> GetImages()
        {
            // Stays null when no element is set; RefreshImages passes the result to Add either
            // way.
            IEnumerable<Image> images = null;

            if (Element != null)
            {
                images = Element.Bridge.GetCustomizableElementImages(Element);
            }

            return images;
        }

        /// <summary>
        /// Performs actions after element has changed.
        /// </summary>
        protected virtual void OnElementChanged()
        {
            if (Element != null)
            {
                // Pairs with the unsubscription in OnElementChanging, so only the current element
                // can trigger refreshes.
                Element.PropertyChanged += OnElementPropertyChanged;
            }

            RefreshImages();
        }

        /// <summary>
        /// Performs actions before element has changed.
        /// </summary>
        protected virtual void OnElementChanging()
        {
            if (Element != null)
            {
                Element.PropertyChanged -= OnElementPropertyChanged;
            }
        }

        /// <summary>
        /// Performs actions after element has changed.
        /// </summary>
        /// <param name="sender">The sender object.</param>
        /// <param name="e">The event data.</param>
        protected virtual void OnElementPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only a change to the element's categories reloads the images; other property changes
            // are ignored.
            if (e.PropertyName == "Categories")
            {
                OnElementCategoriesChanged();
            }
        }

        /// <summary>
        /// Performs actions after element categories changed.
        /// </summary>
        protected virtual void OnElementCategoriesChanged()
        {
            RefreshImages();
        }

        /// <summary>
        /// Refreshes the collection of images.
        /// </summary>
        public virtual void RefreshImages()
        {
            // clears the collection of images
            Clear();

            // adds new images
            Add(GetImages());

            // shows the first image
            if (Images.Count > 0)
            {
                // The first image becomes the displayed one; with no images the displayed image is
                // left unchanged.
                Image = Images[0];
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the element.
        /// </summary>
        public virtual BElement Element
        {
            get
            {
                return element;
            }

            set
            {
                // Assigning the same instance does nothing. Otherwise the old element is
                // unsubscribed before the field changes, and the new one is subscribed and its
                // images loaded afterwards.
                if (element != value)
                {
                    OnElementChanging();
                    element = value;
                    OnElementChanged();
                }
            }
        }

        #endregion
    }

	/// <summary>
	/// Base class for all data grid view parameter controls.
	/// </summary>
	public class BDataGridViewParameterControl : BPanel
	{
		#region Constructors

		/// <summary>
		/// Initializes new instance of the <see cref="BDataGridViewParameterControl"/> class.
		/// </summary>
		public BDataGridViewParameterControl()
		{
		}

		#endregion

	}
}
