using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Dialogs.Road;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using BViewRoad = REX.Bridges.Common.Resources.Dialogs.Road.BViewRoad;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge {
	/// <summary>
	/// Represents user interface for modifying locations of abutments and piers. (Base class - IBridgeWithAbutments and IBridgeWithPiers is supported.)
	/// </summary>
	public class BBridgeLayoutControl : BUserControl {
		private System.ComponentModel.IContainer components = null;
		private BGroupPanel _AbutmentsGroupPanel;
		private BDataGridView _AbutmentsDataGridView;
		private BGroupPanel _PiersGroupPanel;
		private BDataGridView _PiersDataGridView;
		private BFlowLayoutPanel _FlowLayoutPanel;
		private BButton _PiersAddButton;
		private BButton _PiersRemoveButton;
		private BButton _PiersClearButton;
		private BButton _PiersArrangeButton;
		private BViewRoad _ViewRoad;
		private BSingleTabPanel _SingleTabPanel;
		private System.Windows.Forms.SplitContainer _SplitContainer;

		//Dictionary<Support, markerId>
		Dictionary<BSupport, int> markerDictionary = new Dictionary<BSupport, int>();
		string piersColumnName;

		/// <summary>
		/// Constructs a new instance of <see cref="BBridgeLayoutControl"/> class.
		/// </summary>
		public BBridgeLayoutControl() {
			InitializeComponent();
		}
		/// <summary>
		/// Constructs a new instance of <see cref="BBridgeLayoutControl"/> class via <see cref="BExtension"/> object.
		/// </summary>
		/// <param name="extension">BExtension object that holds information about current bridge.</param>
		public BBridgeLayoutControl(BExtension extension) : base(extension) {
			InitializeComponent();
		}
		/// <summary>
		/// Clean-up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && this.components != null) {
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BBridgeLayoutControl));
			this._AbutmentsGroupPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BGroupPanel();
			this._AbutmentsDataGridView = new REX.Bridges.Common.Resources.Dialogs.Common.BDataGridView();
			this._PiersGroupPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BGroupPanel();
			this._PiersDataGridView = new REX.Bridges.Common.Resources.Dialogs.Common.BDataGridView();
			this._FlowLayoutPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BFlowLayoutPanel();
			this._PiersAddButton = new REX.Bridges.Common.Resources.Dialogs.Common.BButton();
			this._PiersRemoveButton = new REX.Bridges.Common.Resources.Dialogs.Common.BButton();
			this._PiersClearButton = new REX.Bridges.Common.Resources.Dialogs.Common.BButton();
			this._PiersArrangeButton = new REX.Bridges.Common.Resources.Dialogs.Common.BButton();
			this._ViewRoad = new REX.Bridges.Common.Resources.Dialogs.Road.BViewRoad();
			this._SingleTabPanel = new REX.Bridges.Common.Resources.Dialogs.Common.BSingleTabPanel();
			this._SplitContainer = new System.Windows.Forms.SplitContainer();
			this._AbutmentsGroupPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._AbutmentsDataGridView)).BeginInit();
			this._PiersGroupPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._PiersDataGridView)).BeginInit();
			this._FlowLayoutPanel.SuspendLayout();
			this._SingleTabPanel.SuspendLayout();
			this._SplitContainer.Panel1.SuspendLayout();
			this._SplitContainer.Panel2.SuspendLayout();
			this._SplitContainer.SuspendLayout();
			this.SuspendLayout();
			// 
			// _AbutmentsGroupPanel
			// 
			this._AbutmentsGroupPanel.BackColor = System.Drawing.Color.Transparent;
			this._AbutmentsGroupPanel.Controls.Add(this._AbutmentsDataGridView);
			resources.ApplyResources(this._AbutmentsGroupPanel, "_AbutmentsGroupPanel");
			this._AbutmentsGroupPanel.Name = "_AbutmentsGroupPanel";
			// 
			// _AbutmentsDataGridView
			// 
			this._AbutmentsDataGridView.AllowUserToAddRows = false;
			this._AbutmentsDataGridView.AllowUserToDeleteRows = false;
			this._AbutmentsDataGridView.AllowUserToOrderColumns = true;
			this._AbutmentsDataGridView.AllowUserToResizeColumns = false;
			this._AbutmentsDataGridView.AllowUserToResizeRows = false;
			this._AbutmentsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this._AbutmentsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			resources.ApplyResources(this._AbutmentsDataGridView, "_AbutmentsDataGridView");
			this._AbutmentsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
			this._AbutmentsDataGridView.Name = "_AbutmentsDataGridView";
			this._AbutmentsDataGridView.RowHeadersVisible = false;
			this._AbutmentsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this._AbutmentsDataGridView.ShowCellErrors = false;
			// 
			// _PiersGroupPanel
			// 
			this._PiersGroupPanel.BackColor = System.Drawing.Color.Transparent;
			this._PiersGroupPanel.Controls.Add(this._PiersDataGridView);
			this._PiersGroupPanel.Controls.Add(this._FlowLayoutPanel);
			resources.ApplyResources(this._PiersGroupPanel, "_PiersGroupPanel");
			this._PiersGroupPanel.Name = "_PiersGroupPanel";
			// 
			// _PiersDataGridView
			// 
			this._PiersDataGridView.AllowUserToAddRows = false;
			this._PiersDataGridView.AllowUserToDeleteRows = false;
			this._PiersDataGridView.AllowUserToOrderColumns = true;
			this._PiersDataGridView.AllowUserToResizeColumns = false;
			this._PiersDataGridView.AllowUserToResizeRows = false;
			this._PiersDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this._PiersDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			resources.ApplyResources(this._PiersDataGridView, "_PiersDataGridView");
			this._PiersDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
			this._PiersDataGridView.Name = "_PiersDataGridView";
			this._PiersDataGridView.RowHeadersVisible = false;
			this._PiersDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this._PiersDataGridView.ShowCellErrors = false;
			// 
			// _FlowLayoutPanel
			// 
			this._FlowLayoutPanel.Controls.Add(this._PiersAddButton);
			this._FlowLayoutPanel.Controls.Add(this._PiersRemoveButton);
			this._FlowLayoutPanel.Controls.Add(this._PiersClearButton);
			this._FlowLayoutPanel.Controls.Add(this._PiersArrangeButton);
			resources.ApplyResources(this._FlowLayoutPanel, "_FlowLayoutPanel");
			this._FlowLayoutPanel.Name = "_FlowLayoutPanel";
			this._FlowLayoutPanel.TrimToMax = true;
			// 
			// _PiersAddButton
			// 
			resources.ApplyResources(this._PiersAddButton, "_PiersAddButton");
			this._PiersAddButton.Name = "_PiersAddButton";
			this._PiersAddButton.UseVisualStyleBackColor = true;
			this._PiersAddButton.Click += new System.EventHandler(this.OnPiersAddButtonClick);
			// 
			// _PiersRemoveButton
			// 
			resources.ApplyResources(this._PiersRemoveButton, "_PiersRemoveButton");
			this._PiersRemoveButton.Name = "_PiersRemoveButton";
			this._PiersRemoveButton.UseVisualStyleBackColor = true;
			this._PiersRemoveButton.Click += new System.EventHandler(this.OnPiersRemoveButtonClick);
			// 
			// _PiersClearButton
			// 
			resources.ApplyResources(this._PiersClearButton, "_PiersClearButton");
			this._PiersClearButton.Name = "_PiersClearButton";
			this._PiersClearButton.UseVisualStyleBackColor = true;
			this._PiersClearButton.Click += new System.EventHandler(this.OnPiersClearButtonClick);
			// 
			// _PiersArrangeButton
			// 
			resources.ApplyResources(this._PiersArrangeButton, "_PiersArrangeButton");
			this._PiersArrangeButton.Name = "_PiersArrangeButton";
			this._PiersArrangeButton.UseVisualStyleBackColor = true;
			this._PiersArrangeButton.Click += new System.EventHandler(this.OnPiersArrangeButtonClick);
			// 
			// _ViewRoad
			// 
			this._ViewRoad.BackColor = System.Drawing.SystemColors.Window;
			this._ViewRoad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this._ViewRoad, "_ViewRoad");
			this._ViewRoad.Name = "_ViewRoad";
			this._ViewRoad.StationIsGray = true;
			this._ViewRoad.ThisExtension = null;
			// 
			// _SingleTabPanel
			// 
			this._SingleTabPanel.Controls.Add(this._PiersGroupPanel);
			this._SingleTabPanel.Controls.Add(this._AbutmentsGroupPanel);
			resources.ApplyResources(this._SingleTabPanel, "_SingleTabPanel");
			this._SingleTabPanel.Name = "_SingleTabPanel";
			this._SingleTabPanel.UseShadow = false;
			// 
			// _SplitContainer
			// 
			resources.ApplyResources(this._SplitContainer, "_SplitContainer");
			this._SplitContainer.Name = "_SplitContainer";
			// 
			// _SplitContainer.Panel1
			// 
			this._SplitContainer.Panel1.Controls.Add(this._ViewRoad);
			// 
			// _SplitContainer.Panel2
			// 
			this._SplitContainer.Panel2.Controls.Add(this._SingleTabPanel);
			// 
			// $this
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this._SplitContainer);
			this.Name = "BBridgeLayoutControl";
			this._AbutmentsGroupPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._AbutmentsDataGridView)).EndInit();
			this._PiersGroupPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._PiersDataGridView)).EndInit();
			this._FlowLayoutPanel.ResumeLayout(false);
			this._SingleTabPanel.ResumeLayout(false);
			this._SplitContainer.Panel1.ResumeLayout(false);
			this._SplitContainer.Panel2.ResumeLayout(false);
			this._SplitContainer.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#region Special properties, methods, events and delegates
		#region For Pier

		/// <summary>
		/// Is used to Enabled/Disabled three preset buttons used for Pier operations.
		/// </summary>
		protected virtual void PresetButtonsEnabled() {
			// Bridge is assumed non-null here. Callers reach this method either behind a Bridge
			// null check or from pier list events.
			int pierCount = this.Bridge.WithPiers.Piers.Count;

			if (pierCount == 0) {
				this._PiersRemoveButton.Enabled = false;
				this._PiersClearButton.Enabled = false;
				this._PiersArrangeButton.Enabled = false;
			}
			else {
				this._PiersRemoveButton.Enabled = true;
				this._PiersClearButton.Enabled = true;
				this._PiersArrangeButton.Enabled = true;
			}
		}

		#endregion
		#region For Generic Event Handler

		/// <summary>
		/// Is raised after extension data bridge changing.
		/// </summary>
		/// <param name="sender"> The source of the event.</param>
		/// <param name="e">A <see cref="System.EventArgs"/> containing the event argument.</param>
		protected virtual void OnExtensionDataBridgeChanging(object sender, EventArgs e) {
			this.OnExtensionDataBridgeChanging();
		}
		/// <summary>
		/// Is raised after extension data bridge changing consistently for all event args instances.
		/// </summary>
		protected virtual void OnExtensionDataBridgeChanging() {
			if (this.Bridge != null) {
				// These removals must mirror the additions in OnExtensionDataBridgeChanged
				// exactly. Otherwise the outgoing bridge keeps calling this control and adding
				// markers for a bridge no longer shown.
				this.Bridge.WithAbutments.Abutments.ListChanged -= new ListChangedEventHandler(this.OnBridgeAbutmentsChanged);
				this.Bridge.WithPiers.Piers.ListChanged -= new ListChangedEventHandler(this.OnBridgePiersChanged);

				this.Bridge.WithPiers.Piers.ListChanged -= new ListChangedEventHandler(On_Piers_Abutments_Changed);
				this.Bridge.WithAbutments.Abutments.ListChanged -= new ListChangedEventHandler(On_Piers_Abutments_Changed);

				// Unbinding both grids before the bridge is swapped keeps them from reading rows
				// of the outgoing collections while the new bridge is assigned. The existing note
				// records an out-of-memory exception when this was skipped.
				this._AbutmentsDataGridView.DataSource = null; // IMPORTANT - IF NOT SET TO NULL, THEN EXCEPTION (OUT OF MEMORY) IS THROWN AFTER NEW BRIDGE POINTER IS ASSIGNED - WHILE TILL NOW WORKED.
				this._PiersDataGridView.DataSource = null;
				this.PresetButtonsEnabled();

				this.RefreshRoad();

				this._FillingMarker();
			}
		}
		/// <summary>
		/// Is raised after extension data bridge changed.
		/// </summary>
		/// <param name="sender"> The source of the event.</param>
		/// <param name="e">A <see cref="System.EventArgs"/> containing the event argument.</param>
		protected virtual void OnExtensionDataBridgeChanged(object sender, EventArgs e) {
			this.OnExtensionDataBridgeChanged();
		}
		/// <summary>
		/// Is raised after extension data bridge changed consistently for all event args instances.
		/// </summary>
		protected virtual void OnExtensionDataBridgeChanged() {
			if (this.Bridge != null) {
				// Each subscription here has a matching removal in OnExtensionDataBridgeChanging.
				// Both methods run on every bridge swap, so a handler added on only one side would
				// fire once more after each swap.
				this.Bridge.WithAbutments.Abutments.ListChanged += new ListChangedEventHandler(this.OnBridgeAbutmentsChanged);
				this.Bridge.WithPiers.Piers.ListChanged += new ListChangedEventHandler(this.OnBridgePiersChanged);

				this.Bridge.WithAbutments.Abutments.ListChanged += new ListChangedEventHandler(On_Piers_Abutments_Changed);
				this.Bridge.WithPiers.Piers.ListChanged += new ListChangedEventHandler(On_Piers_Abutments_Changed);

				this._AbutmentsDataGridView.DataSource = this.Bridge.WithAbutments.Abutments;
				this._PiersDataGridView.DataSource = this.Bridge.WithPiers.Piers;
				this.PresetButtonsEnabled();

				this.RefreshRoad();
				this._FillingMarker();
			}

		}

		#endregion
		#region Overriden

		/// <summary>
		/// Is raised after <see cref="System.Windows.Forms.UserControl.Load"/> of the the parent control.
		/// </summary>
		/// <param name="e">A <see cref="System.EventArgs"/> containing the event argument.</param>
		protected override void OnLoad(EventArgs e) {
			base.OnLoad(e);
			// Columns are defined only through AddColumnsInternal. Turning auto-generation off
			// stops the binding from adding a column for every public property.
			this._AbutmentsDataGridView.AutoGenerateColumns = false;
			this._PiersDataGridView.AutoGenerateColumns = false;
			this._AbutmentsDataGridView.CellParsing += new DataGridViewCellParsingEventHandler(OnDataGridViewCellValuePushed);
			this._PiersDataGridView.CellParsing += new DataGridViewCellParsingEventHandler(OnDataGridViewCellValuePushed);
			this._AbutmentsDataGridView.ScrollBars = ScrollBars.Both;
			this._PiersDataGridView.ScrollBars = ScrollBars.Both;
			this.AddColumnsInternal();
			BEx.RefreshDisplayIndexes(this._AbutmentsDataGridView);
			BEx.RefreshDisplayIndexes(this._PiersDataGridView);

			if (!DesignMode) { //--- condition for functionality in loading bridge	
				if (this.Extension.Data.Road != null)
					this._ViewRoad.RotateNorthPicture(Extension.Data.Road.ZRotationRad);

				this.Extension.Data.BridgeChanging += new EventHandler(this.OnExtensionDataBridgeChanging);
				this.Extension.Data.BridgeChanged += new EventHandler(this.OnExtensionDataBridgeChanged);

				// This call binds the grids and draws markers for a bridge that already exists at
				// load time. The BridgeChanged event only covers bridges assigned later.
				this.OnExtensionDataBridgeChanged(); //assigns dataSource to DataGridViews if there is bridge
			}
		}

		/// <summary>
		/// Is raised when a new value is parsed.
		/// </summary>
		/// <param name="sender"> The source of the event.</param>
		/// <param name="e">A <see cref="System.EventArgs"/> containing the event argument.</param>
		protected virtual void OnDataGridViewCellValuePushed(object sender, DataGridViewCellParsingEventArgs e) {
			DataGridView dactaGridView = sender as DataGridView;

			if (dactaGridView != null) {
				DataGridViewColumn column = dactaGridView.Columns[e.ColumnIndex];
				// The name of the column being edited is recorded before the value reaches the
				// bound object. On_Piers_Abutments_Changed compares it against the changed
				// property, so it only offers to copy values the user typed into row 0. Changes
				// made by code do not trigger the prompt.
				this.piersColumnName = column.DataPropertyName;
			}
		}

		#endregion
		#region For RoadMarkers
		/// <summary>
		/// When bridge layout is shown then initializing - filling markers.
		/// </summary>

		private void _FillingMarker() {
			// All markers on the view are cleared before they are rebuilt from both lists, so none
			// are left from a previous bridge.
			this._ViewRoad.ClearMarket();
			foreach (BPier item in (this.Bridge as IBridgeWithPiers).Piers) {
				this.AddMarker(item, BViewRoad.Marker.MarkerTypeEnum.Pier);
			}
			foreach (BAbutment item in (this.Bridge as IBridgeWithAbutments).Abutments) {
				this.AddMarker(item, BViewRoad.Marker.MarkerTypeEnum.Abutment);
			}
		}
		/// <summary>
		/// Adding road marker on place of support.
		/// </summary>
		/// <param name="support">Pier or abutment.</param>
		/// <param name="type">Marker type.</param>
		private void AddMarker(BSupport support, BViewRoad.Marker.MarkerTypeEnum type) {
			// Any earlier marker for this support is removed first, because Dictionary.Add throws
			// on a duplicate key. This also lets ItemChanged redraw a moved support in place.
			if (markerDictionary.ContainsKey(support)) {
				this.RemoveMarker(support);
			}
			double LeftWidth, RightWidth;
			BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(support.Station, support.SkewAngleForCrossSection);
			{
				BXyz v = crossSection.AlignmentPoint;
				// LeftWidth and RightWidth are plan (XY) distances from the alignment point to the
				// left and right edges; Z is ignored. For example, an alignment point at (0,0) and
				// a left point at (3,4) give LeftWidth 5.
				LeftWidth = Math.Sqrt(Math.Pow(v.X - crossSection.PointLeft.X, 2) +
				Math.Pow(crossSection.AlignmentPoint.Y - crossSection.PointLeft.Y, 2));
			}
			{
				BXyz v = crossSection.AlignmentPoint;
				RightWidth = Math.Sqrt(Math.Pow(v.X - crossSection.PointRight.X, 2) +
				Math.Pow(crossSection.AlignmentPoint.Y - crossSection.PointRight.Y, 2));
			}
			// The skew angle is converted from radians to degrees for the marker, so 0.5236 rad
			// becomes 30.
			double angleValue = support.SkewAngle * 180 / System.Math.PI;
			int? markerId = this._ViewRoad.SetRoadMarker("", support.StationInLandXMLUnits, BViewRoad.Marker.AngleType.SkewAngle, angleValue, LeftWidth, RightWidth,
				Bridge.RoadWrapper.Road, BViewRoad.ViewDirection.plane, type);

			// If no marker id is returned, the support is left out of the dictionary and has no
			// marker.
			if (markerId.HasValue)
				this.markerDictionary.Add(support, markerId.Value);
		}
		/// <summary>
		/// Remove marker for the definded Support. The dictionary is updated as well.
		/// </summary>
		/// <param name="brSupport">Support point.</param>
		private void RemoveMarker(BSupport brSupport) {
			if (markerDictionary.ContainsKey(brSupport)) {
				_ViewRoad.ClearMarket(markerDictionary[brSupport]);
				markerDictionary.Remove(brSupport);
			}
		}

		#region Refresh Road and add marker
		/// <summary>
		/// Is used to Refresh Road
		/// </summary>
		private void RefreshRoad() {
			// Redrawing is skipped when there is no bridge or no road, which keeps the view's
			// current contents.
			if (this.Bridge != null && this.Extension.Data.Road != null) {
				this._ViewRoad.ClearData();
				this._ViewRoad.SetAlignmentPart(Extension.Data.Road);
			}
		}


		#endregion
		#endregion
		#region Virtual for DataGridViews

		/// <summary>
		/// Is used to add DataGridView Columns
		/// </summary>
		protected virtual void AddColumnsInternal() {
		}

		#region Pier DataGridView members
		/// <summary>
		/// Adds a column dynamically to the Piers DataGridView.
		/// </summary>
		/// <param name="dataPropertyName">Name of the property that enables binding of DataGridViewTextBoxcolumn.DataPropertyName.</param>
		/// <param name="unitType">Unit type that is displayed in the column cells.</param>
		/// <param name="headerText">Text of the DataGridViewTextBoxColumn.HeaderText element.</param>
		/// <param name="columnName">Name of the DataGridViewTextBoxcolumn element.</param>
		protected BDataGridViewEditBoxColumn AddEditBoxColumnPier(string dataPropertyName, BUnitType unitType, string headerText, string columnName) {
			BDataGridViewEditBoxColumn column = AddEditBoxColumn(this._PiersDataGridView, dataPropertyName, unitType, headerText, columnName);
			return column;
		}
		/// <summary>
		/// Adds a column dynamically to the Abutments DataGridView.
		/// </summary>
		/// <param name="dataPropertyName">Name of the property that enables binding of DataGridViewTextBoxcolumn.DataPropertyName.</param>
		/// <param name="unitType">Unit type that is displayed in the column cells.</param>
		/// <param name="headerText">Text of the DataGridViewTextBoxColumn.HeaderText element.</param>
		/// <param name="columnName">Name of the DataGridViewTextBoxcolumn element.</param>
		protected BDataGridViewEditBoxColumn AddEditBoxColumnAbutment(string dataPropertyName, BUnitType unitType, string headerText, string columnName) {
			BDataGridViewEditBoxColumn column = AddEditBoxColumn(this._AbutmentsDataGridView, dataPropertyName, unitType, headerText, columnName);
			return column;
		}
		/// <summary>
		/// Adds a column dynamically to the Piers DataGridView.
		/// </summary>
		/// <param name="dataPropertyName">Name of the property that enables binding of DataGridViewTextBoxcolumn.DataPropertyName.</param>
		/// <param name="unitType">Unit type that is displayed in the column cells.</param>
		/// <param name="headerText">Text of the DataGridViewTextBoxColumn.HeaderText element.</param>
		/// <param name="columnName">Name of the DataGridViewTextBoxcolumn element.</param>
		protected BDataGridViewComboBoxColumn AddComboBoxColumnPier(string dataPropertyName, BUnitType unitType, string headerText, string columnName) {
			BDataGridViewComboBoxColumn column = AddComboBoxColumn(this._PiersDataGridView, dataPropertyName, unitType, headerText, columnName);
			return column;
		}
		/// <summary>
		/// Adds a column dynamically to the Abutments DataGridView.
		/// </summary>
		/// <param name="dataPropertyName">Name of the property that enables binding of DataGridViewTextBoxcolumn.DataPropertyName.</param>
		/// <param name="unitType">Unit type that is displayed in the column cells.</param>
		/// <param name="headerText">Text of the DataGridViewTextBoxColumn.HeaderText element.</param>
		/// <param name="columnName">Name of the DataGridViewTextBoxcolumn element.</param>
		protected BDataGridViewComboBoxColumn AddComboBoxColumnAbutment(string dataPropertyName, BUnitType unitType, string headerText, string columnName) {
			BDataGridViewComboBoxColumn column = AddComboBoxColumn(this._AbutmentsDataGridView, dataPropertyName, unitType, headerText, columnName);
			return column;
		}

		#endregion
		#region Generic column adder

		private BDataGridViewEditBoxColumn AddEditBoxColumn(DataGridView grid, string dataPropertyName, BUnitType unitType, string headerText, string columnName) {
			BDataGridViewEditBoxColumn col = new BDataGridViewEditBoxColumn(unitType);
			col.DataPropertyName = dataPropertyName;
			col.HeaderText = headerText;
			col.Name = columnName;
			col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
			grid.Columns.Add(col);
			return col;
		}
		private BDataGridViewComboBoxColumn AddComboBoxColumn(DataGridView grid, string dataPropertyName, BUnitType unitType, string headerText, string columnName) {
			BDataGridViewComboBoxColumn col = new BDataGridViewComboBoxColumn(unitType);
			col.DataPropertyName = dataPropertyName;
			col.HeaderText = headerText;
			col.Name = columnName;
			col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
			grid.Columns.Add(col);
			return col;
		}
		#endregion

		#endregion
		#region For bridge handler
		/// <summary>
		/// Is raised after abutments collection value of the bridge object has been changed.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="System.ComponentModel.ListChangedEventArgs"/> object containing the event argument.</param>
		protected virtual void OnBridgeAbutmentsChanged(object sender, ListChangedEventArgs e) {
			if (e.ListChangedType == ListChangedType.ItemAdded ||
				e.ListChangedType == ListChangedType.ItemChanged) {
				BSupport brSupport = (this.Bridge as IBridgeWithAbutments).Abutments[e.NewIndex];
				this.AddMarker(brSupport, BViewRoad.Marker.MarkerTypeEnum.Abutment);
			}
			if (e.ListChangedType == ListChangedType.ItemDeleted ||
				e.ListChangedType == ListChangedType.Reset) {
				// The keys are copied first because RemoveMarker modifies markerDictionary, and
				// removing entries while enumerating it would throw. Only abutments that are no
				// longer in the list are removed; pier markers are left alone.
				Dictionary<BSupport, int> tmpDictionary = new Dictionary<BSupport, int>();
				foreach (BSupport item in this.markerDictionary.Keys) {
					tmpDictionary.Add(item, this.markerDictionary[item]);
				}
				foreach (BSupport item in tmpDictionary.Keys) {
					if (item is BAbutment &&
						!(this.Bridge as IBridgeWithAbutments).Abutments.Contains((BAbutment)item)) {
						this.RemoveMarker(item);
					}
				}
			}
		}
		/// <summary>
		/// Is raised after piers collection value of the bridge object has been changed.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="System.ComponentModel.ListChangedEventArgs"/> object containing the event argument.</param>
		protected virtual void OnBridgePiersChanged(object sender, ListChangedEventArgs e) {
			if (e.ListChangedType == ListChangedType.ItemAdded ||
				e.ListChangedType == ListChangedType.ItemChanged) {
				BSupport brSupport = this.Bridge.WithPiers.Piers[e.NewIndex];
				this.AddMarker(brSupport, BViewRoad.Marker.MarkerTypeEnum.Pier);
			}
			if (e.ListChangedType == ListChangedType.ItemDeleted ||
				e.ListChangedType == ListChangedType.Reset) {
				// The keys are copied first because RemoveMarker modifies markerDictionary during
				// the loop. Only piers that are no longer in the list are removed; abutment
				// markers are left alone.
				Dictionary<BSupport, int> tmpDictionary = new Dictionary<BSupport, int>();
				foreach (BSupport item in this.markerDictionary.Keys) {
					tmpDictionary.Add(item, this.markerDictionary[item]);
				}
				foreach (BSupport item in tmpDictionary.Keys) {
					if (item is BPier &&
						!(this.Bridge as IBridgeWithPiers).Piers.Contains((BPier)item)) {
						this.RemoveMarker(item);
					}
				}
			}
			// The buttons are re-evaluated after every pier list change, so Remove, Clear and
			// Arrange stay disabled while there are no piers.
			this.PresetButtonsEnabled();
		}

		#endregion
		#region For Button Handlers

		/// <summary>
		/// Is raised when the <see cref="BButton"/> control is clicked.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A System.EventArgs object containing the event data.</param>
		protected virtual void OnPiersAddButtonClick(object sender, EventArgs e) {
			(this.Bridge as IBridgeWithPiers).AddPier();
		}
		/// <summary>
		/// Is raised when the <see cref="BButton"/> control is clicked.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A System.EventArgs object containing the event data.</param>
		protected virtual void OnPiersRemoveButtonClick(object sender, EventArgs e) {
			// Row indexes are passed as they appear in the grid. With AllowUserToAddRows off, each
			// index matches a position in the bound Piers list.
			List<int> list = new List<int>(this._PiersDataGridView.SelectedRows.Count);
			foreach (DataGridViewRow row in this._PiersDataGridView.SelectedRows) {
				list.Add(row.Index);
			}
			(this.Bridge as IBridgeWithPiers).RemovePiers(list);
		}
		/// <summary>
		/// Is raised when the <see cref="BButton"/> control is clicked.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A System.EventArgs object containing the event data.</param>
		protected virtual void OnPiersClearButtonClick(object sender, EventArgs e) {
			(this.Bridge as IBridgeWithPiers).ClearPiers();
		}
		/// <summary>
		/// Is raised when the <see cref="BButton"/> control is clicked.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A System.EventArgs object containing the event data.</param>
		protected virtual void OnPiersArrangeButtonClick(object sender, EventArgs e) {
			(this.Bridge as IBridgeWithPiers).ArrangePiers();
		}

		#endregion
		#region Properties

		/// <summary>
		/// Gets a <see cref="BBridge"/> if available. Otherwise null is returned.
		/// </summary>
		public virtual BBridge Bridge {
			get { return this.Extension.Bridge; }
		}
		/// <summary>
		/// Gets or sets the <see cref="BDataGridView"/> object that is used for displaying piers data.
		/// </summary>
		protected DataGridView PiersDataGridView {
			get { return this._PiersDataGridView; }
		}
		/// <summary>
		/// Gets or sets the <see cref="BDataGridView"/> object that is used for displaying abutments data.
		/// </summary>
		protected DataGridView AbutmentsDataGridView {
			get { return this._AbutmentsDataGridView; }
		}

		#endregion
		#region PiersAbutmentValueChanged
		/// <summary>
		/// When the value at the column changes, the same value is transferred from the first row.
		/// </summary>
		/// <param name="b">PiersList or AbutmentList.</param>
		/// <param name="e">Changed list.</param>
		private void On_Piers_Abutments_Changed(object b, ListChangedEventArgs e) {
			// The prompt appears only for an edit of the first row in one of the three listed
			// properties, and only when that edit came through the grid. Edits to other rows or
			// other properties never ask.
			if (e.ListChangedType == ListChangedType.ItemChanged &&
				e.PropertyDescriptor != null &&
				e.NewIndex == 0 && e.PropertyDescriptor.Name == this.piersColumnName &&
				(e.PropertyDescriptor.Name == "SkewAngleEditBoxItem" ||
				 e.PropertyDescriptor.Name == "AzimuthEditBoxItem" ||
				 e.PropertyDescriptor.Name == "DisplayGroundLevelEditBoxItem")) {

				ICollection<BPier> pierCollection = b as ICollection<BPier>;
				ICollection<BAbutment> abutCollection = b as ICollection<BAbutment>;
				// With one row or none there is nothing to copy into, so no prompt is shown.
				if (pierCollection != null && pierCollection.Count > 1) {
					string message = string.Format(Texts.MSG_COPYDATACOLUMN, Texts.MSG_Piers);
					if (MessageBox.Show(message, "", MessageBoxButtons.YesNo) == DialogResult.Yes) {
						CopyFromFirstRow(_PiersDataGridView, e.PropertyDescriptor.Name);
					}
				}
				else if (abutCollection != null && abutCollection.Count > 1) {
					string message = string.Format(Texts.MSG_COPYDATACOLUMN, Texts.MSG_Abutments);
					if (MessageBox.Show(message, "", MessageBoxButtons.YesNo) == DialogResult.Yes) {
						CopyFromFirstRow(_AbutmentsDataGridView, e.PropertyDescriptor.Name);
					}
				}
			}
		}
		/// <summary>
		/// Utilizes data from the first row to fill all other rows of the same DataGridView object.
		/// </summary>
		/// <param name="dataGridView">The Data Grid View.</param>
		/// <param name="name">The value of the property.</param>
		protected virtual void CopyFromFirstRow(DataGridView dataGridView, string name) {
			// The search goes by DataPropertyName, not by column name or index. That way it still
			// finds the column after the user has reordered columns.
			int column = -1;
			for (int i = 0; i < dataGridView.Columns.Count; i++) {
				if (dataGridView.Columns[i].DataPropertyName == name) {
					column = i;
					break;
				}
			}
			if (column > -1) {
				// Each assignment writes through the binding and raises ItemChanged for row i, not
				// row 0. Because of that the copy does not re-enter the prompt.
				for (int i = 1; i < dataGridView.Rows.Count; i++) {
					dataGridView.Rows[i].Cells[column].Value = dataGridView.Rows[0].Cells[column].Value;
				}
			}
		}

		#endregion
		#endregion
			
	}
}
