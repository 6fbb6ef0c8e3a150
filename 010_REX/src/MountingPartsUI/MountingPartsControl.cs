/*
 * Edits a grid of mounting parts for a column section, one row per part, with face, family, type,
 * X, Y and angle columns plus two button columns. LoadData must run first: it reads the extension
 * data, builds the face image list and the faceTypes map for the section shape, defines the
 * columns and fills rows from data.MountingList. Grid events then keep the family and type combos,
 * default placements, row numbers and the per-row instanceParams dictionary in step as the user
 * edits, adds and removes rows. SaveMountingParts writes the rows back into
 * data.MountingList.Parts, and the button columns open the mounting parts dialog on a row's
 * instance parameters.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;

using REX.Common;
using REX.Common.Geometry;

using App.Lookups;
using ColumnReinforcement.Calculation;
using ControlHelpers;
using GridCells;
using RebarExport;
using ReinforcedColumn;

namespace MountingPartsUI
{
	class MountingPartsControl : REXExtensionControl
	{
		#region Column indices

		/// <summary>
		/// Grid column positions. CreateColumns inserts each definition at its index, and the
		/// handlers read cells by these positions, in places with the literals 0 to 5.
		/// </summary>
		private const int FaceColumn = 0;
		private const int FamilyColumn = 1;
		private const int TypeColumn = 2;
		private const int XColumn = 3;
		private const int YColumn = 4;
		private const int AngleColumn = 5;
		private const int SelectColumn = 6;
		private const int ModifyColumn = 7;

		#endregion

		#region Fields

		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.DataGridView dgvMountParts;
		private System.Windows.Forms.ImageList imageList;
		/// <summary>
		/// Set by LoadData. Several handlers skip their work while it is null.
		/// </summary>
		private ColumnReinforcementData data;
		private REX.DReinfColumn.Resources.Dialogs.MountingPartsDlg mountingPartsDialog;

		/// <summary>
		/// Editing state set in dgvMountParts_EditingControlShowing. ComboBox_SelectedValueChanged
		/// acts only when editingOtherColumn is false and the current row equals editingRow.
		/// </summary>
		private System.Windows.Forms.ComboBox editingComboBox;
		private int editingRow;
		private bool editingOtherColumn=false;
		private List<ReportColumns.ColumnDefinition> columnDefinitions = new List<ReportColumns.ColumnDefinition>();
		/// <summary>
		/// Instance parameters keyed by grid row index. RowsRemoved shifts keys down so they stay
		/// aligned with rows, and SaveMountingParts reads the entry for each saved row.
		/// </summary>
		private Dictionary<int, List<REX.Common.Revit.Concrete.MountParam>> instanceParams = new Dictionary<int, List<REX.Common.Revit.Concrete.MountParam>>();
		/// <summary>
		/// Maps a face combo value, which is the position in the pattern face list and in
		/// imageList, to its face type.
		/// </summary>
		private Dictionary<int, REX.Common.Revit.Geometry.REXFaceType> faceTypes = new Dictionary<int, REX.Common.Revit.Geometry.REXFaceType>();
		/// <summary>
		/// Bitmap per face type for the current section shape. LoadFaceImages picks from it for
		/// each pattern face.
		/// </summary>
		private Dictionary<REX.Common.Revit.Geometry.REXFaceType, Bitmap> faceBitmaps = new Dictionary<REX.Common.Revit.Geometry.REXFaceType, Bitmap>();
		#endregion

		/// <summary>
		/// Frees the icon handles made by Bitmap.GetHicon in dgvMountParts_CellPainting, since
		/// Icon.Dispose does not release a handle wrapped by Icon.FromHandle.
		/// </summary>
		[DllImport("user32.dll")]
		private static extern bool DestroyIcon(IntPtr handle);

		public MountingPartsControl(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();

			// Created once and reused for every button click in the grid.
			mountingPartsDialog = new REX.DReinfColumn.Resources.Dialogs.MountingPartsDlg(Ext);
		}
		/// <summary>
		/// The designer container owns imageList, so disposing it here releases the image list as
		/// well.
		/// </summary>
		protected override void Dispose(bool a)
		{
			if (a)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}


			base.Dispose(a);

		}
		/// <summary>
		/// Designer setup: creates the grid and the image list, applies the localized resources and
		/// wires the grid event handlers.
		/// </summary>
		private void InitializeComponent()
		{
			#region Component Designer generated code

			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager a = (new System.ComponentModel.ComponentResourceManager(typeof(MountingPartsControl)));
			this.dgvMountParts = (new System.Windows.Forms.DataGridView());
			this.imageList = new System.Windows.Forms.ImageList(this.components);
			((System.ComponentModel.ISupportInitialize)(this.dgvMountParts)).BeginInit();

			this.SuspendLayout();
			this.dgvMountParts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			a.ApplyResources(this.dgvMountParts, "dgvMountParts");
			this.dgvMountParts.Name = "dgvMountParts";
			this.dgvMountParts.RowsAdded += new DataGridViewRowsAddedEventHandler(dgvMountParts_RowsAdded);
			this.dgvMountParts.CellEndEdit += new DataGridViewCellEventHandler(dgvMountParts_CellEndEdit);
			this.dgvMountParts.CellPainting += new DataGridViewCellPaintingEventHandler(dgvMountParts_CellPainting);
			this.dgvMountParts.CellClick += new DataGridViewCellEventHandler(dgvMountParts_CellClick);
			this.dgvMountParts.EditingControlShowing += new DataGridViewEditingControlShowingEventHandler(dgvMountParts_EditingControlShowing);
			this.dgvMountParts.DataError += new DataGridViewDataErrorEventHandler(dgvMountParts_DataError);
			this.dgvMountParts.RowsRemoved += new DataGridViewRowsRemovedEventHandler(dgvMountParts_RowsRemoved);
			this.dgvMountParts.CellContentClick += new DataGridViewCellEventHandler(dgvMountParts_CellContentClick);
			this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			a.ApplyResources(this.imageList, "imageList1");
			this.imageList.TransparentColor = System.Drawing.Color.FromArgb(((int)(((byte)(111)))), ((int)(((byte)(49)))), ((int)(((byte)(152)))));
			a.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.dgvMountParts);
			this.Name = "UserControlMountingParts";
			((System.ComponentModel.ISupportInitialize)(this.dgvMountParts)).EndInit();
			this.ResumeLayout(false);

			#endregion
		}
		/// <summary>
		/// Order matters. faceTypes must be filled before FillRows maps each part's face type to a
		/// combo value. columnDefinitions must exist before GetComboCell or GetEditCell is used on
		/// rows.
		/// </summary>
		public void LoadData()
		{
			data = GetExtension().GetExtensionData();
			LoadFaceImages((REXSectionType)data.Geometry.SectType);

			CreateColumns();
			FillRows();

		}

		/// <summary>
		/// Replaces data.MountingList.Parts with a list rebuilt from the grid. The loop stops
		/// before the last row, which is the grid's new-row placeholder when user adding is
		/// enabled. Rows with face value -1, or with an empty family or type, are left out.
		/// </summary>
		public void SaveMountingParts()
		{
			if (data != null)
			{
				ColumnReinforcementData.MountingPartList tMountParams = data.MountingList;
					tMountParams.Parts=new List<REX.Common.Revit.Concrete.MountingPart>();
					for (int i = 0; i < dgvMountParts.Rows.Count - 1; i++)
					{
						REX.Common.Revit.Concrete.MountingPart part = null;
						DataGridViewRow row = dgvMountParts.Rows[i];

						if (Convert.ToString(-1) != row.Cells[0].Value.ToString() &&
							string.Empty != row.Cells[1].Value.ToString() &&
							string.Empty != row.Cells[2].Value.ToString())
						{
							part = new REX.Common.Revit.Concrete.MountingPart();
							// The face cell holds the integer key into faceTypes, as set by
							// FillRows.
							part.FaceType = faceTypes[Convert.ToInt32(row.Cells[0].Value)];
							part.FamilyName = ((GridComboCell)(row.Cells[1])).Value.ToString();
							part.TypeName = ((GridComboCell)(row.Cells[2])).Value.ToString();

							// A null cell leaves that value unassigned on the new part.
							if (row.Cells[3].Value != null)
								part.X = (double)row.Cells[3].Value;

							if (row.Cells[4].Value != null)
								part.Y = (double)row.Cells[4].Value;

							if (row.Cells[5].Value != null)
								part.Angle = (double)row.Cells[5].Value;

							// Row index i is the key into instanceParams, which relies on
							// RowsRemoved keeping the keys aligned with rows.
							part.InstanceParams = instanceParams[i];
						}
						if (part != null)
						{
							tMountParams.Parts.Add(part);
						}
					}
			}
		}

		public void ShowControl()
		{
			ControlUtilities.ApplyUserControlLabels(this.GetExtension(), this);
		}

		#region Methods

		/// <summary>
		/// Defines the eight columns, then builds grid columns from them. Each definition's
		/// LookupKind picks the column class: Families gives a unit-aware edit box bounded by the
		/// definition's min and max, Familly the image combo over imageList, Combo a plain combo,
		/// and Language a button column.
		/// </summary>
		private void CreateColumns()
		{
			columnDefinitions.Clear();
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(FaceColumn,
				REX.DReinfColumn.Resources.Strings.Texts.MountFace(),
				App.Lookups.LookupKind.Familly,
				REX.Common.REXUnits.EnumUnits.Dimensions_Length,
				1,
				(double)0,
				(double)0,
				(int)50));

			columnDefinitions.Add(new ReportColumns.ColumnDefinition(FamilyColumn,
				REX.DReinfColumn.Resources.Strings.Texts.MountFamily(),
				App.Lookups.LookupKind.Combo,
				REX.Common.REXUnits.EnumUnits.Dimensions_Length,
				1,
				(double)0,
				(double)0,
				(int)140));
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(TypeColumn,
				REX.DReinfColumn.Resources.Strings.Texts.MountType(),
				App.Lookups.LookupKind.Combo,
				REX.Common.REXUnits.EnumUnits.Dimensions_Length,
				1,
				(double)0,
				(double)0,
				(int)140));
			// X and Y accept 0 up to double.MaxValue in section-dimension units; the angle below
			// allows any double.
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(XColumn,
				REX.DReinfColumn.Resources.Strings.Texts.MountX(),
				App.Lookups.LookupKind.Families,
				REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim,
				1,
				(double)0,
				double.MaxValue,
				(int)65));
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(YColumn,
				REX.DReinfColumn.Resources.Strings.Texts.MountY(),
				App.Lookups.LookupKind.Families,
				REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim,
				1,
				(double)0,
				double.MaxValue,
				(int)65));
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(AngleColumn,
				REX.DReinfColumn.Resources.Strings.Texts.MountAngle(),
				App.Lookups.LookupKind.Families,
				REX.Common.REXUnits.EnumUnits.Dimensions_Angle,
				1,
				double.MinValue,
				double.MaxValue,
				(int)65));
			// The two button columns have no header text; dgvMountParts_CellPainting draws their
			// cells with icons.
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(SelectColumn,
				"",
				App.Lookups.LookupKind.Language,
				REX.Common.REXUnits.EnumUnits.Dimensions_Length,
				1,
				(double)0,
				(double)0,
				(int)24));
			columnDefinitions.Add(new ReportColumns.ColumnDefinition(ModifyColumn,
				"",
				App.Lookups.LookupKind.Language,
				REX.Common.REXUnits.EnumUnits.Dimensions_Length,
				1,
				(double)0,
				(double)0,
				(int)24));

			// Columns are rebuilt on each load. Definitions are added in index order and each
			// insert uses the definition's index, so each column lands at its constant position.
			dgvMountParts.Columns.Clear();
			int count = columnDefinitions.Count;
			for (int i = 0; i < count; i++)
			{
				ReportColumns.ColumnDefinition _item = columnDefinitions[i];
				DataGridViewColumn column = null;
				switch (_item.GetColumnType())
				{
					case (LookupKind.Families):
						column = new REX.Common.Engine.Controls.DataGridViewREXEditBoxColumn(_item.GetHeaderName(),
						(REXExtension)this.GetExtension(),
						_item.GetUnit(),
						true,
						_item.GetMaxValue(),
						true,
						_item.GetMinValue(),
						null,
						_item.GetPower());
						break;
					case (LookupKind.Familly):
						column = new REX.Common.Engine.Controls.DataGridViewREXImageComboBoxColumn(_item.GetHeaderName(), imageList);
						break;
					case (LookupKind.Combo):
						column = new REX.Common.Engine.Controls.DataGridViewREXComboBoxColumn(_item.GetHeaderName());
						break;
					case (LookupKind.Language):
						column = new DataGridViewButtonColumn();
						break;
				}
				dgvMountParts.Columns.Insert(_item.GetIndex(), column);
				dgvMountParts.Columns[_item.GetIndex()].Width = _item.GetWidth();
			}
		}
		/// <summary>
		/// Adds a grid row for each saved part whose family still has types in SymbolCache. Parts
		/// without types are skipped, so a grid row number can differ from the part's position in
		/// MountingList.Parts.
		/// </summary>
		private void FillRows()
		{
			if (data != null)
			{
				ColumnReinforcementData.ExtendedSection dRebar = data.TopBarSet as ColumnReinforcementData.ExtendedSection;
				if (dRebar != null)
				{
					if (dRebar.SymbolCache != null)
					{
						// Cell (1, 0) is the first row's family cell. Rows added later get their
						// family items in dgvMountParts_RowsAdded, which runs during Rows.Add.
						GridComboCell familyCell = GetComboCell(1, 0) as GridComboCell;
						SetComboItems(dRebar.SymbolCache.GetFamilyNames(), familyCell);

						List<REX.Common.Revit.Concrete.MountingPart> tMountParts = data.MountingList.Parts;

						for (int i = 0; i <= tMountParts.Count - 1; i++)
						{
							var types = dRebar.SymbolCache.GetTypeNames(tMountParts[i].FamilyName);
							if (types != null && types.Count != 0)
							{
								int row = dgvMountParts.Rows.Add();
								// Finds the faceTypes key for the part's face. A face type not in
								// the map falls back to key 0.
								int index = 0;
								foreach (int key in faceTypes.Keys)
								{
									if (faceTypes[key] == tMountParts[i].FaceType)
									{
										index = key;
										break;
									}
								}
								GetComboCell(0, row).Value = index;

								familyCell = GetComboCell(1, row) as GridComboCell;
								// The type list is loaded for the part's family before its type is
								// selected, so the chosen type is one of the combo items.
								if (familyCell != null && familyCell.Items.Count > 0)
								{
									familyCell.Value = tMountParts[i].FamilyName;
									GridComboCell typeCell = GetComboCell(2, row) as GridComboCell;
									if (typeCell != null)
									{
										SetComboItems(types, typeCell);
										typeCell.Value = tMountParts[i].TypeName;
									}
								}

								GetEditCell(3, row).Value = tMountParts[i].X;
								GetEditCell(4, row).Value = tMountParts[i].Y;
								GetEditCell(5, row).Value = tMountParts[i].Angle;
								// Stores the parameters under the new row index, the same key
								// SaveMountingParts reads.
								SetInstanceParams(row, tMountParts[i].InstanceParams);
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Clears and refills faceBitmaps, faceTypes and imageList for the section shape. Only
		/// rectangular, L and T sections get bitmaps. Each pattern face from the context handler
		/// then adds its bitmap to imageList and its type to faceTypes under its list position, so
		/// image index, combo value and faceTypes key agree. Example: faces [FaceUp, FaceDown] on a
		/// rectangular section give key 0 → FaceUp with the bottom bitmap and key 1 → FaceDown with
		/// the right bitmap.
		/// </summary>
		private void LoadFaceImages(REXSectionType aucSectionType) 
		{
			faceBitmaps.Clear();
			faceTypes.Clear();
			imageList.Images.Clear();

			ColumnRebarExtension robj = GetExtension().GetContextHandler() as ColumnRebarExtension;
			List<REX.Common.Revit.Geometry.PatternFace> faces = robj.GetPatternFaces();

			int count;
			switch (aucSectionType)
			{
				case REXSectionType.RectangularSectionType:
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwisePlus90, REX.DReinfColumn.Resources.Images.Images.ComboRLeftBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwiseMinus90, REX.DReinfColumn.Resources.Images.Images.ComboRFrontBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceUp, REX.DReinfColumn.Resources.Images.Images.ComboRBottomBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceDown, REX.DReinfColumn.Resources.Images.Images.ComboRRightBitmap());

					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceLeftUp, REX.DReinfColumn.Resources.Images.Images.ComboRBackBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceRightDown, REX.DReinfColumn.Resources.Images.Images.ComboRTopBitmap());

					break;
				case (REXSectionType.LSectionType):
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceLeftUp, REX.DReinfColumn.Resources.Images.Images.ComboLBackLeftBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceRightUp, REX.DReinfColumn.Resources.Images.Images.ComboLBackRightBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceUp, REX.DReinfColumn.Resources.Images.Images.ComboLBottomBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwiseMinus90, REX.DReinfColumn.Resources.Images.Images.ComboLFrontBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwisePlus90, REX.DReinfColumn.Resources.Images.Images.ComboLLeftBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceDown, REX.DReinfColumn.Resources.Images.Images.ComboLRightUpperBitmap());

					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceLeftDown, REX.DReinfColumn.Resources.Images.Images.ComboLRightLowerBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceRightDown, REX.DReinfColumn.Resources.Images.Images.ComboLTopBitmap());
					break;

				case (REXSectionType.TSectionType):
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceLeftUp, REX.DReinfColumn.Resources.Images.Images.ComboTBackBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceUp, REX.DReinfColumn.Resources.Images.Images.ComboTBottomBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceFront, REX.DReinfColumn.Resources.Images.Images.ComboTFrontBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwiseMinus90, REX.DReinfColumn.Resources.Images.Images.ComboTFrontLeftBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwiseMinus45, REX.DReinfColumn.Resources.Images.Images.ComboTFrontRightBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwisePlus45, REX.DReinfColumn.Resources.Images.Images.ComboTLeftLowerBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceCounterClockwisePlus90, REX.DReinfColumn.Resources.Images.Images.ComboTLeftUpperBitmap());

					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceLeftDown, REX.DReinfColumn.Resources.Images.Images.ComboTRightLowerBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceDown, REX.DReinfColumn.Resources.Images.Images.ComboTRightUpperBitmap());
					faceBitmaps.Add(REX.Common.Revit.Geometry.REXFaceType.FaceRightDown, REX.DReinfColumn.Resources.Images.Images.ComboTTopBitmap());
					break;
				default:
					break;
			}

			// Each pattern face's type is expected to have a faceBitmaps entry for the section
			// shape; the dictionary lookup throws otherwise.
			count = faces.Count;
			for (int i = 0; i < count; i++)
			{
				imageList.Images.Add(faceBitmaps[faces[i].FaceType]);
				faceTypes.Add(i, faces[i].FaceType);
			}
		}
		private ColumnReinforcementExtension GetExtension()
		{
			return (ColumnReinforcementExtension)this.ThisExtension;
		}
		/// <summary>
		/// Labels row headers 1..n for every row except the last, which gets no number here. For
		/// example, three rows give the headers "1" and "2" and leave the third unnumbered.
		/// </summary>
		private void NumberRows()
		{
			for (int i = 1; i < dgvMountParts.Rows.Count; i++)
			{
				dgvMountParts.Rows[i - 1].HeaderCell.Value = i.ToString();
			}
		}

		/// <summary>
		/// A null cell is ignored. Clearing DataSource before assigning rebinds the cell to the new
		/// list.
		/// </summary>
		public void SetComboItems(List<string> list, GridComboCell Combox)
		{
			if (Combox != null)
			{

				Combox.DataSource = null;
				Combox.DataSource = list;

			}
		}

		/// <summary>
		/// Takes column then row. Returns the cell only when both are in range and the column's
		/// definition is Combo or Familly; otherwise it returns null, which callers test for.
		/// </summary>
		private DataGridViewCell GetComboCell(int xColumn, int yRow)
		{
			DataGridViewCell cell = null;
			if (xColumn >= 0 && xColumn < dgvMountParts.Columns.Count &&
				yRow >= 0 && yRow < dgvMountParts.Rows.Count)
			{
				if (this.columnDefinitions[xColumn].GetColumnType() == LookupKind.Combo ||
					this.columnDefinitions[xColumn].GetColumnType() == LookupKind.Familly)
				{
					cell = dgvMountParts.Rows[yRow].Cells[xColumn];
				}
			}
			return cell;
		}
		/// <summary>
		/// Same range rules, but only for Families columns, which are X, Y and Angle. Returns null
		/// for any other column.
		/// </summary>
		private DataGridViewCell GetEditCell(int xColumn, int yRow)
		{
			DataGridViewCell cell = null;
			if (xColumn >= 0 && xColumn < dgvMountParts.Columns.Count &&
				yRow >= 0 && yRow < dgvMountParts.Rows.Count &&
				columnDefinitions[xColumn].GetColumnType() == LookupKind.Families)
			{
				cell = dgvMountParts.Rows[yRow].Cells[xColumn];
			}
			return cell;
		}
		/// <summary>
		/// Callers pass a row index here. Adds that row's list or replaces the existing one.
		/// </summary>
		private void SetInstanceParams(int xColumn, List<REX.Common.Revit.Concrete.MountParam> list)
		{
			bool Contain = false;
			foreach (int index in instanceParams.Keys)
			{
				if (xColumn == index)
				{
					Contain = true;
					break;
				}
			}

			if (!Contain)
			{
				instanceParams.Add(xColumn, list);
			}
			else
			{
				instanceParams[xColumn] = list;
			}

		}
		/// <summary>
		/// Closes the gap left by a deleted row. Example with keys 0..4 and delRow 1: entries
		/// 2,3,4 move to 1,2,3, and key 4 is removed. Keys need not be contiguous; every key above
		/// delRow moves down by one.
		/// </summary>
		private void RemoveInstanceParams(int delRow)
		{
			instanceParams.Remove(delRow);
			List<int> keys = new List<int>(instanceParams.Keys);
			// Ascending order matters: each key moves into the slot just vacated by the previous
			// one, so no entry is overwritten before it has moved.
			keys.Sort();
			foreach (int key in keys)
			{
				if (key > delRow)
				{
					instanceParams[key - 1] = instanceParams[key];
					instanceParams.Remove(key);
				}
			}
		}
		/// <summary>
		/// Reads the face selected in the current row and returns that face's boundary values from
		/// the context handler, used as default X, Y and angle. An out-of-range face value gives
		/// three zeros.
		/// </summary>
		private double[] GetFacePlacement()
		{
			double[] v = new double[3];
			int index = Convert.ToInt32(dgvMountParts.Rows[dgvMountParts.CurrentCell.RowIndex].Cells[0].Value);
			if (index >= 0 && index <= faceTypes.Count)
			{
				ColumnRebarExtension robj = GetExtension().GetContextHandler() as ColumnRebarExtension;
				REX.Common.Revit.Geometry.REXFaceType faceType = faceTypes[index];
				v = robj.GetFaceBoundary(faceType);
			}

			return v;
		}
		/// <summary>
		/// Commits a cell still in edit mode, so SaveMountingParts reads its typed value.
		/// </summary>
		public void CommitEdits()
		{
			if (dgvMountParts.Rows.Count > 0)
			{
				dgvMountParts.EndEdit();
			}
		}
		#endregion

		#region Event handlers

		/// <summary>
		/// Runs as the family combo's selection changes. It reloads the row's type list for the
		/// chosen family, selects the first type, and fills X, Y and angle from the face placement
		/// only where they are still empty.
		/// </summary>
		void ComboBox_SelectedValueChanged(object sender, EventArgs e)
		{

			if (data != null && !editingOtherColumn && dgvMountParts.CurrentCell.RowIndex == editingRow)
			{
				GridComboCell _cell = dgvMountParts.CurrentCell as GridComboCell;
				if (_cell != null)
				{
					if (1 == _cell.ColumnIndex)
					{
						ColumnReinforcementData.ExtendedSection rDRebar = data.TopBarSet as ColumnReinforcementData.ExtendedSection;
						if (rDRebar != null)
						{
							if (rDRebar.SymbolCache != null)
							{
								// EditedFormattedValue gives the family shown in the combo before
								// the edit is committed to Value.
								string temp = _cell.EditedFormattedValue.ToString();
								GridComboCell type = GetComboCell(2, _cell.RowIndex) as GridComboCell;

								var _types = rDRebar.SymbolCache.GetTypeNames(temp);
								SetComboItems(_types, type);

								if (type != null && type.Items.Count > 0)
								{
									type.Value = _types[0].ToString();
								}

								double[] placement = GetFacePlacement();
								// Columns 3 to 5 map to placement[0..2]; for example, column 4 (Y)
								// takes placement[1].
								for (int i = 3; i <= 5; i++)
								{
									DataGridViewCell dcell = GetEditCell(i, _cell.RowIndex);
									if (dcell.Value == null || string.Empty == dcell.Value.ToString())
									{
										dcell.Value = placement[i - 3];
									}
								}
							}
						}
					}
				}

			}
		}
		/// <summary>
		/// Gives the family cell of the row at e.RowIndex the full family list, then renumbers the
		/// headers.
		/// </summary>
		void dgvMountParts_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
		{
			if (data != null)
			{
				ColumnReinforcementData.ExtendedSection rDRebar = data.TopBarSet as ColumnReinforcementData.ExtendedSection;
				if (rDRebar != null)
				{
					if (rDRebar.SymbolCache != null)
					{
						GridComboCell cell = GetComboCell(1, e.RowIndex) as GridComboCell;
						SetComboItems(rDRebar.SymbolCache.GetFamilyNames(), cell);
					}
				}
			}
			NumberRows();
		}

		/// <summary>
		/// Shifts instanceParams keys so they still match row indices after a removal.
		/// </summary>
		void dgvMountParts_RowsRemoved(object sender, DataGridViewRowsRemovedEventArgs e)
		{
			RemoveInstanceParams(e.RowIndex);

			NumberRows();
		}
		/// <summary>
		/// After a family or type edit, fetches the parameter list for that family and type pair
		/// and replaces the row's instance parameters. After a face edit, overwrites X, Y and angle
		/// with the new face's placement, but only in cells that already hold a value.
		/// ComboBox_SelectedValueChanged fills the empty ones.
		/// </summary>
		void dgvMountParts_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{
			if (1 <= e.ColumnIndex && 2 >= e.ColumnIndex)
			{
				DataGridViewCell cell1 = GetComboCell(1, e.RowIndex);
				DataGridViewCell cell2 = GetComboCell(2, e.RowIndex);
				if (cell1 != null && cell1.Value != null && cell2 != null && cell2.Value != null)
				{
					ColumnRebarExtension robj = GetExtension().GetContextHandler() as ColumnRebarExtension;

					List<REX.Common.Revit.Concrete.MountParam> list = robj.GetMountParams(cell1.Value.ToString(), cell2.Value.ToString());
					SetInstanceParams(e.RowIndex, list);
				}
			}

			if (e.ColumnIndex == FaceColumn)
			{
				double[] placement = GetFacePlacement();
				for (int i = 3; i <= 5; i++)
				{
					DataGridViewCell dcell = GetEditCell(i, e.RowIndex);
					if (dcell.Value != null)
					{
						dcell.Value = placement[i - 3];
					}
				}
			}

			editingComboBox = null;
		}

		/// <summary>
		/// For the two button columns, paints the cell normally and then overlays an icon inset 3
		/// pixels. Setting Handled stops the grid from painting over the icon.
		/// </summary>
		void dgvMountParts_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
		{
			if (e.ColumnIndex >= SelectColumn && e.RowIndex >= 0)
			{
				e.Paint(e.CellBounds, (DataGridViewPaintParts.All));

				System.IntPtr _image;
				if (e.ColumnIndex == SelectColumn)
				{
					// GetHicon makes a new unmanaged handle on each paint; DestroyIcon below
					// releases it after drawing.
					_image = REX.DReinfColumn.Resources.Images.Images.FamilyInstanceBitmap().GetHicon();
				}
				else
				{
					_image = REX.DReinfColumn.Resources.Images.Images.ModifyTypeBitmap().GetHicon();
				}

				System.Drawing.Icon ico = System.Drawing.Icon.FromHandle(_image);
				System.Drawing.Graphics g = e.Graphics;
				g.DrawIcon(ico, e.CellBounds.Left + 3, e.CellBounds.Top + 3);
				ico.Dispose();
				DestroyIcon(_image);
				e.Handled = true;
			}
		}

		/// <summary>
		/// A click in either button column opens the dialog for the row's family and type, with add
		/// true only for the select column. The dialog edits the row's parameter list by ref, and
		/// the result is stored back under the row index. Nothing happens until both family and
		/// type are set.
		/// </summary>
		void dgvMountParts_CellContentClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.ColumnIndex >= SelectColumn &&
				e.ColumnIndex <= ModifyColumn)
			{
				bool add = (e.ColumnIndex == SelectColumn);
				string family = string.Empty;
				string type = string.Empty;

				GridComboCell cell = GetComboCell(1, e.RowIndex) as GridComboCell;
				if (cell != null && cell.Value != null)
				{
					family = cell.Value.ToString();
				}
				cell = GetComboCell(2, e.RowIndex) as GridComboCell;
				if (cell != null && cell.Value != null)
				{
					type = cell.Value.ToString();
				}

				if (!string.IsNullOrEmpty(family) && !string.IsNullOrEmpty(type))
				{

					List<REX.Common.Revit.Concrete.MountParam> list = instanceParams[e.RowIndex];
					mountingPartsDialog.LoadDialog(add, family, type, ref list);
					instanceParams[e.RowIndex] = list;
				}
			}

		}

		/// <summary>
		/// For the family column, this rewires SelectedValueChanged on the hosted combo. The grid
		/// reuses editing controls, so removing the handler before adding it keeps a single
		/// subscription. On the last row the selection is cleared before the handler is attached,
		/// so that change does not trigger it.
		/// </summary>
		void dgvMountParts_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
		{
			if (dgvMountParts.CurrentCell.ColumnIndex == FamilyColumn)
			{
				editingComboBox = e.Control as ComboBox;
				if (editingComboBox == null)
				{
					return;
				}

				editingComboBox.SelectedValueChanged -= new EventHandler(ComboBox_SelectedValueChanged);
				if (dgvMountParts.CurrentCell.RowIndex == dgvMountParts.RowCount - 1)
				{
					editingComboBox.SelectedIndex = -1;
				}
				editingComboBox.SelectedValueChanged += new EventHandler(ComboBox_SelectedValueChanged);
				editingRow = dgvMountParts.CurrentCell.RowIndex;
				editingOtherColumn = false;
			}
			else
			{
				// Any other column sets this flag so ComboBox_SelectedValueChanged ignores the
				// change.
				editingOtherColumn = true;
			}
		}

		/// <summary>
		/// An attached handler, even an empty one, keeps the grid from showing its default error
		/// dialog for cell value errors.
		/// </summary>
		void dgvMountParts_DataError(object sender, DataGridViewDataErrorEventArgs e)
		{

		}

		/// <summary>
		/// One click starts editing in the face, family or type column, without waiting for a
		/// second click.
		/// </summary>
		void dgvMountParts_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.ColumnIndex >= 0 && e.ColumnIndex <= TypeColumn)
			{
				dgvMountParts.BeginEdit(false);
			}
		}

		#endregion
	}
}
