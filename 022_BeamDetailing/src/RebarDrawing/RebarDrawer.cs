/*
 * Turns the stored beam design data into reinforcement items of the element that the base builder
 * works on. Bars, bar groups and stirrups are appended to Element.Reinforcement.Items and then
 * tagged with a position type and span numbers through SetBarPosition. AddBarsFromReinfObject is
 * the entry point: it reads the design data into the beamData field, then walks each data list in
 * a fixed order and hands each entry to a helper that creates a shape index, a distribution index
 * and the item's coordinate system. An entry with a non-empty Identifier is built from its shape
 * data; otherwise a fallback builds it from ReinfObject or from the entry's plain bar data. The
 * shape and distribution helpers return 0 on any exception, and a distribution index of 0 is
 * stored on the item as -1.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using Rcad.Common;
using Rcad.Common.Reinforcement;

namespace RebarDrawing
{
	internal class RebarDrawer : BeamModel3d.BeamReinforcementBuilder
	{
		/// <summary>
		/// Design data read at the start of AddBarsFromReinfObject; GroupLongitudinalBars reads it
		/// too, so that method must run first, and the field is null until it has.
		/// </summary>
		private BeamDesign.BeamDesignData beamData;
		/// <summary>
		/// All arguments pass unchanged to the base builder.
		/// </summary>
		public RebarDrawer(Rcad.Common.RCADSystem _sys, System.Collections.SortedList _param
			, Rcad.Common.EUnit _unit, Rcad.Common.EUnit _massunit, REX.Common.REXExtensionObject ext)
			: base(_sys, _param, _unit, _massunit, ext)
		{ }
		/// <summary>
		/// Adds nothing to the base behaviour.
		/// </summary>
		public override void Execute()
		{
			base.Execute();
		}
		/// <summary>
		/// Order of work: top layer, bottom layer, columns, rows, singles, stirrup records and
		/// extra records from the load-case store, then anchorage nodes and anchorage longitudinal
		/// bars.
		/// </summary>
		protected override void AddBarsFromReinfObject()
		{
			// The cast requires the host extension to be a BeamReinforcementExtension; any other
			// type makes it throw InvalidCastException.
			beamData = ((BeamReinforcement.BeamReinforcementExtension)AppHost.ThisExtension).GetBeamData();
			BeamDesign.BeamDesignData.DataStore _SL = beamData.LoadCases;
			bool _typemulti = BarParams.BarsPerSpan;
			RO3dDataLib.IRO3dReItem _item = null;
			RO3dDataLib.IRO3dReItem[] _stitem = null;
			// The load-case lists are drawn only when the store is enabled and the data has no
			// overrides; the anchorage part below does not depend on this test.
			if (_SL.GetEnabled() && !beamData.HasOverrides)
			{
				// indexUDL lists every span number from 1 to spanCount, e.g. three spans give {1,
				// 2, 3}; it ties items that cover the whole beam to all spans.
				int[] indexUDL = new int[GeometryParams.spanCount];
				for (int j = 0; j < indexUDL.Length; j++)
				{
					indexUDL[j] = j + 1;
				}
				// With bars per span, one item per span is made for the top and for the bottom
				// layer, and entry i is tied to span i+1; otherwise only entry 0 is read and tied
				// to every span.
				int _count = _typemulti ? GeometryParams.spanCount : 1;
				if (_SL.GetSecondaryGroups().Count > 0)
				{
					for (int i = 0; i < _count; i++)
					{
						// Only the first entry of a group decides the path: a non-empty Identifier
						// sends the whole group to AddBarGroup, else the bar comes from
						// ReinfObject.TopLayerBars at the same index.
						if (_SL.GetSecondaryGroups()[i][0].Identifier != "")
							AddBarGroup(_SL.GetSecondaryGroups()[i].ToArray(), out _item);
						else
							AddBarElement(ReinfObject.TopLayerBars[i], out _item);
						SetBarPosition(_item,
							RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_TOP, _typemulti ? new int[] { i + 1 } : indexUDL);
					}
				}
				// The bottom layer follows the same rules as the top layer, with
				// ReinfObject.BottomLayerBars as the fallback.
				if (_SL.GetGroups().Count > 0)
				{
					for (int i = 0; i < _count; i++)
					{
						if (_SL.GetGroups()[i][0].Identifier != "")
							AddBarGroup(_SL.GetGroups()[i].ToArray(), out _item);
						else
							AddBarElement(ReinfObject.BottomLayerBars[i], out _item);
						SetBarPosition(_item,
							RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_BOTTOM, _typemulti ? new int[] { i + 1 } : indexUDL);
					}
				}
				if (_SL.GetColumns().Count > 0)
				{

					for (int i = 0; i < _SL.GetColumns().Count; i++)
					{
						// Empty column lists are skipped, because reading their first entry would
						// throw.
						if (_SL.GetColumns()[i].Count > 0)
						{
							if (_SL.GetColumns()[i][0].Identifier != "") AddBarGroup(_SL.GetColumns()[i].ToArray(), out _item);
							else AddBarElement(ReinfObject.AdditionalBottomBars[i], out _item);
							// Column index to span, e.g. with spanCount 3: i = 0, 1, 2 give spans
							// 1, 2, 3; i = 3 gives 1 through the equality test; i = 4 gives 4 − 3
							// = 1 and i = 5 gives 2.
							if (i < GeometryParams.spanCount)
								SetBarPosition(_item,
									RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_TOP, new int[] { i + 1 });
							else
								SetBarPosition(_item, RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_TOP,
									new int[] { i == GeometryParams.spanCount ? 1 : i - GeometryParams.spanCount });
						}

					}
				}
				if (_SL.GetRows().Count > 0)
				{

					for (int i = 0; i < _SL.GetRows().Count; i++)
					{
						if (_SL.GetRows()[i].Count > 0)
						{
							if (_SL.GetRows()[i][0].Identifier != "")
								AddBarGroup(_SL.GetRows()[i].ToArray(), out _item);
							else AddBarElement(ReinfObject.AdditionalTopBars[i], out _item);
							// Entry 0 goes to the left position on span 1; every later entry i
							// goes to the right position on span i, so entry 1 is also tied to
							// span 1.
							SetBarPosition(_item,
								i == 0 ? RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_LEFT : RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_RIGHT,
								new int[] { i > 0 ? i : i + 1 });
						}

					}
				}
				if (_SL.GetSingles().Count > 0)
				{
					// All single entries form one item, tied to every span in indexUDL;
					// ReinfObject.EndSectionBars is the fallback.
					if (_SL.GetSingles()[0].Identifier != "") AddBarGroup(_SL.GetSingles().ToArray(), out _item);
					else
					{
						AddBarElement(ReinfObject.EndSectionBars, out _item);
					}
					SetBarPosition(_item, RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_TOP, indexUDL);
				}

				// Stirrup records and grids are paired by index; a record with a non-empty
				// Identifier but no grid at its index leads to no AddStirrupItems call.
				_stitem = null;
				for (int i = 0; i < _SL.GetRecords().Count; i++)
				{
					if (_SL.GetRecords()[i].Identifier != "")
					{
						if (_SL.GetGrids() != null && _SL.GetGrids().Count > i)
						{
							if (_SL.GetGrids()[i] != null)
								AddStirrupItems(_SL.GetRecords()[i], _SL.GetGrids()[i].ToArray(), StirrupType, out _stitem);
						}
					}
					else
					{
						if (ReinfObject.StirrupPlacements != null && ReinfObject.StirrupZones != null)
						{
							// The fallback wraps the placement at the record's index in a
							// one-element array and distributes it over all of
							// ReinfObject.StirrupZones.
							PlacementModels.RebarPlacement[] stl = new PlacementModels.RebarPlacement[] { ReinfObject.StirrupPlacements[i] };
							AddStirrupsWithDistribution(stl, ReinfObject.StirrupZones, StirrupType, out _stitem);
						}
					}
					// Stirrup items carry no layer position and are tied to span 1 only.
					if (_stitem != null)
					{
						for (int j = 0; j < _stitem.Length; j++)
						{
							SetBarPosition(_stitem[j], RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE, new int[] { 1 });
						}
					}
				}
				_stitem = null;
				// Extra records follow the same steps as the records above, but use the beam
				// stirrup type and the ReinfObject link placements and zones.
				for (int i = 0; i < _SL.GetExtraRecords().Count; i++)
				{
					if (_SL.GetExtraRecords()[i].Identifier != "")
					{
						if (_SL.GetExtraGrids() != null && _SL.GetExtraGrids().Count > i)
						{
							if (_SL.GetExtraGrids()[i] != null)
								AddStirrupItems(_SL.GetExtraRecords()[i], _SL.GetExtraGrids()[i].ToArray(), RO3dDataLib.EROStirrupType.RO3D_STIRRUP_BEAM, out _stitem);
						}
					}
					else
					{
						if (ReinfObject.LinkPlacements != null && ReinfObject.LinkZones != null)
						{
							PlacementModels.RebarPlacement[] stl = new PlacementModels.RebarPlacement[] { ReinfObject.LinkPlacements[i] };
							AddStirrupsWithDistribution(stl, ReinfObject.LinkZones, RO3dDataLib.EROStirrupType.RO3D_STIRRUP_BEAM, out _stitem);
						}
					}
					if (_stitem != null)
					{
						for (int j = 0; j < _stitem.Length; j++)
						{
							SetBarPosition(_stitem[j], RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE, new int[] { 1 });
						}
					}
				}
			}
			// indextemp receives the span numbers that each anchorage helper computes for its
			// item.
			int[] indextemp = null;
			if (beamData.Anchorage.IsEnabled())
			{

				// Each anchorage node is paired with the element grid at its index: a grid with a
				// non-zero count yields a distributed stirrup, otherwise a single one. In both
				// cases the shape-based call runs only for a non-empty Identifier, and the
				// placement-based call runs when it is skipped or returns false.
				for (int i = 0; i < beamData.Anchorage.GetNodes().Count; i++)
				{
					DetailModels.DetailInfo st = beamData.Anchorage.GetNodes()[i];
					if (beamData.Anchorage.GetElements().Count > i && beamData.Anchorage.GetElements()[i].GetCount() > 0)
					{
						if (st.Identifier != "" && AddDistributedStirrup(st, beamData.Anchorage.GetElements()[i], out _item, out indextemp))
							SetBarPosition(_item,
							RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE, indextemp);
						else
							if (AddSingleBar(st.GetPlacement(), beamData.Anchorage.GetElements()[i].GetGroups(), out _item, out indextemp))
							SetBarPosition(_item,
							RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE, indextemp);
					}
					else
					{
						if (st.Identifier != "" && AddSingleDistributedStirrup(st, out _item, out indextemp))
							SetBarPosition(_item,
							RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE, indextemp);
						else
							if (AddSingleStirrup(st.GetPlacement(), out _item, out indextemp))
							SetBarPosition(_item,
							RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE, indextemp);
					}
				}
				// When GroupLongitudinalBars finds bars without a support grid, it returns the
				// bars sorted into lists, which are handled by list position below; when it
				// returns false, each bar is placed on its own in the else branch.
				if (beamData.Anchorage.GetLoads().Count > 0)
				{
					List<List<CurvedShapes.CurvedRebarShape>> _lstlb = new List<List<CurvedShapes.CurvedRebarShape>>();
					List<int> _lstlbindex = new List<int>();

					if (GroupLongitudinalBars(out _lstlb, out _lstlbindex))
					{
						if (_lstlb.Count > 0)
						{
							// k is the list position: 0 holds bars with a support grid, 1 holds
							// bars without one that matched no other bar, and each list from 2
							// onward is one group of same-shaped bars with at least two members.
							int k = 0;
							foreach (List<CurvedShapes.CurvedRebarShape> _lb in _lstlb)
							{
								if (k == 0)
								{
									// m walks the first list in step with _lstlbindex, which holds
									// each bar's index in GetLoads, so the support grid is looked
									// up by the bar's original index and not by its place in this
									// list.
									int m = 0;
									foreach (CurvedShapes.CurvedRebarShape _templ in _lb)
									{
										RO3dDataLib.EROReBarPositionType _erobp;
										if (_templ.Identifier != "" && AddDistributedBar(_templ, beamData.Anchorage.GetSupports()[_lstlbindex[m]], out _item, out indextemp, out _erobp))
											SetBarPosition(_item, _erobp, indextemp);
										else
											if (AddBarAtPosition(_templ.GetBarData(), beamData.Anchorage.GetSupports()[_lstlbindex[m]].GetGroups(), out _item, out indextemp, out _erobp))
											SetBarPosition(_item, _erobp, indextemp);
										m++;
									}
								}
								else if (k == 1)
								{
									foreach (CurvedShapes.CurvedRebarShape _templ in _lb)
									{
										RO3dDataLib.EROReBarPositionType _erobp;
										if (_templ.Identifier != "" && AddShapeBar(_templ, out _item, out indextemp, out _erobp))
											SetBarPosition(_item, _erobp, indextemp);
										else
											if (AddBarWithPosition(_templ.GetBarData(), out _item, out indextemp, out _erobp))
											SetBarPosition(_item, _erobp, indextemp);
									}
								}
								else
								{
									// A group becomes one item: from shapes through AddShapeGroup
									// when its first bar has an Identifier, otherwise from all
									// bars' plain data through AddBarsWithDistribution.
									if (_lb[0].Identifier != "")
									{
										RO3dDataLib.EROReBarPositionType _erobp;
										if (AddShapeGroup(_lb.ToArray(), out _item, out indextemp, out _erobp))
											SetBarPosition(_item, _erobp, indextemp);
									}
									else
									{
										HookModels.BarHookData[] _lbs = new HookModels.BarHookData[_lb.Count];
										for (int j = 0; j < _lb.Count; j++)
										{
											_lbs[j] = _lb[j].GetBarData();
										}
										RO3dDataLib.EROReBarPositionType _erobp;
										{if (AddBarsWithDistribution(_lbs, out _item, out indextemp, out _erobp))
											SetBarPosition(_item, _erobp, indextemp); }
									}
								}
								k++;

							}
						}
					}
					else
					{
						for (int i = 0; i < beamData.Anchorage.GetLoads().Count; i++)
						{
							CurvedShapes.CurvedRebarShape _templ = beamData.Anchorage.GetLoads()[i];

							// Same per-bar rule as lists 0 and 1 above, deciding by the support
							// grid at the bar's own index.
							if (beamData.Anchorage.GetSupports().Count > i && beamData.Anchorage.GetSupports()[i].GetCount() > 0)
							{
								RO3dDataLib.EROReBarPositionType _erobp;
								if (_templ.Identifier != "" && AddDistributedBar(_templ, beamData.Anchorage.GetSupports()[i], out _item, out indextemp, out _erobp))
									SetBarPosition(_item, _erobp, indextemp);
								else
									if (AddBarAtPosition(_templ.GetBarData(), beamData.Anchorage.GetSupports()[i].GetGroups(), out _item, out indextemp, out _erobp))
									SetBarPosition(_item, _erobp, indextemp);
							}
							else
							{
								RO3dDataLib.EROReBarPositionType _erobp;
								if (_templ.Identifier != "" && AddShapeBar(_templ, out _item, out indextemp, out _erobp))
									SetBarPosition(_item, _erobp, indextemp);
								else
									if (AddBarWithPosition(_templ.GetBarData(), out _item, out indextemp, out _erobp))
									SetBarPosition(_item, _erobp, indextemp);
							}
						}
					}

				}
			}
		}
		/// <summary>
		/// Gives every station the same stirrup shape, taken from _station[_statidx], while each
		/// item gets its own zone distribution and coordinate system. stitem stays null and nothing
		/// is added when _station is null, when any station's Identifier differs from that of
		/// _statidx, or when the two arrays differ in length. _statidx must be a valid index into
		/// _station.
		/// </summary>
		void AddSymmetricStirrups(DetailModels.DetailInfo[] _station, List<ExportItems.ContourSegments>[] _REBprestation, int _statidx, RO3dDataLib.EROStirrupType _stype, out RO3dDataLib.IRO3dReItem[] stitem)
		{
			stitem = null;
			if (_station == null)
				return;

			for (int i = 0; i < _station.Length; i++)
			{
				if (_station[_statidx].Identifier != _station[i].Identifier)
				{
					return;
				}
			}
			if (_station.Length != _REBprestation.Length)
				return;
			int _shapeIndex = CreateStirrupShape(_station[_statidx], _stype);

			stitem = new RO3dDataLib.IRO3dReItem[_station.Length];

			for (int i = 0; i < _REBprestation.Length; i++)
			{
				stitem[i] = Element.Reinforcement.Items.Append();
				stitem[i].ShapeIdx = _shapeIndex;

				// _REBprestation[i] holds the contour segments for station i; a 0 from
				// CreateZoneDistribution is stored as -1 below.
				int _distrIndex = CreateZoneDistribution(_REBprestation[i].ToArray());
				DetailModels.DetailInfo _sti = new DetailModels.DetailInfo(_station[i]);
				// The origin and axes come from a transformed new instance built from the station,
				// matching the LocalTransform that CreateStirrupShape applies to the shape.
				_sti.transformBar(LocalTransform);
				RCADPoint _pos = RcadSystem.Pref.Convert(ShapePlacement.GetOrigin(_sti), Unit, MassUnit);

				Rcad.Common.RCADVector[] _vec = ShapePlacement.GetAxes(_sti);

				Reinforcement.GetElementWriter().SetShapeCoordSystem(stitem[i], _pos, _vec);
				stitem[i].DistributionIdx = _distrIndex == 0 ? -1 : _distrIndex;
			}
		}
		/// <summary>
		/// Labels each anchorage bar: 0 means it has a grid count other than zero; -1 means a
		/// zero-count bar, or one beyond the grid list, not yet matched; 1 and up is a group number. It
		/// returns false when there are no such bars, and callers then place each bar on its
		/// own.
		/// </summary>
		bool GroupLongitudinalBars(out List<List<CurvedShapes.CurvedRebarShape>> _newol, out List<int> _lstbm)
		{
			_newol = new List<List<CurvedShapes.CurvedRebarShape>>();
			_lstbm = new List<int>();
			if (beamData.Anchorage.GetLoads().Count > 0)
			{
				// _lcount starts at 0 for every bar; only bars with no support grid at their
				// index, or a grid whose count is 0, get -1 and take part in the matching.
				int[] _lcount = new int[beamData.Anchorage.GetLoads().Count];
				int _num = 0;
				for (int i = 0; i < beamData.Anchorage.GetLoads().Count; i++)
				{
					if (beamData.Anchorage.GetSupports().Count <= i || beamData.Anchorage.GetSupports()[i].GetCount() == 0)
					{
						_lcount[i] = -1;
						_num++;
					}
				}
				if (_num > 0)
				{
					// Example: bars A, B, C, D where only A has a grid and only B and D match in
					// shape. Labels start as [0, -1, -1, -1]; the first pass pairs B with D, sets
					// both to 1 and raises _lindex to 2; the next pass finds no pair, so the lists
					// are [A], [C], [B, D] and _lstbm is [0].
					int _lindex = 1;
					bool _islb = true;

					// Each pass joins exactly one still-unmatched bar (-1) to another such bar, or
					// to a grouped one, that both checks accept, then rescans from the start. The
					// loop ends when a full scan finds no pair, so the work grows roughly with the
					// cube of the bar count.
					while (_islb)
					{
						_islb = false;
						int _p = -1;
						foreach (CurvedShapes.CurvedRebarShape _dl in beamData.Anchorage.GetLoads())
						{
							_p++;
							int _p1 = -1;
							foreach (CurvedShapes.CurvedRebarShape _dl1 in beamData.Anchorage.GetLoads())
							{
								_p1++;
								// The first bar of a pair may be unmatched or already grouped but
								// never one with a grid; the second must be unmatched, and
								// ReferenceEquals keeps a bar from pairing with itself.
								if (!Object.ReferenceEquals(_dl, _dl1) && _lcount[_p] != 0 && _lcount[_p1] == -1)
								{
									if (_dl.HasSameShape(_dl1) && _dl.HasSameShapeAndType(_dl1, "z"))
									{
										// An unmatched first bar opens a new group number for both
										// bars; an already grouped first bar passes its number to
										// the second, so a group grows by one bar per pass.
										if (_lcount[_p] == -1)
										{
											_lcount[_p] = _lindex;
											_lcount[_p1] = _lindex;
											_lindex++;
										}
										else _lcount[_p1] = _lcount[_p];
										_islb = true;
										break;
									}
								}
							}
							if (_islb) break;
						}
					}
					// The lists are built in the order AddBarsFromReinfObject relies on: bars with
					// a grid, then unmatched bars, then groups 1 to _lindex − 1. Either of the
					// first two lists may be empty, and _lstbm receives the original index of each
					// bar in the first list.
					List<CurvedShapes.CurvedRebarShape> _newb = new List<CurvedShapes.CurvedRebarShape>();
					for (int i = 0; i < beamData.Anchorage.GetLoads().Count; i++)
					{
						if (_lcount[i] == 0)
						{
							_newb.Add(beamData.Anchorage.GetLoads()[i]);
							_lstbm.Add(i);
						}
					}
					_newol.Add(_newb);
					List<CurvedShapes.CurvedRebarShape> _newl = new List<CurvedShapes.CurvedRebarShape>();
					for (int i = 0; i < beamData.Anchorage.GetLoads().Count; i++)
					{
						if (_lcount[i] == -1)
						{
							_newl.Add(beamData.Anchorage.GetLoads()[i]);
						}
					}
					_newol.Add(_newl);

					for (int k = 1; k < _lindex; k++)
					{
						List<CurvedShapes.CurvedRebarShape> _lk = new List<CurvedShapes.CurvedRebarShape>();
						for (int i = 0; i < beamData.Anchorage.GetLoads().Count; i++)
						{
							if (_lcount[i] == k)
							{
								_lk.Add(beamData.Anchorage.GetLoads()[i]);
							}
						}
						_newol.Add(_lk);
					}
					// true means at least one bar lacked a support grid, even when no two bars
					// matched.
					return true;
				}
				return false;
			}
			return false;
		}
		/// <summary>
		/// Builds a group item and keeps only the success flag; the item, span numbers and position
		/// type are discarded.
		/// </summary>
		bool TryAddBarGroup(CurvedShapes.CurvedRebarShape[] _l)
		{
			RO3dDataLib.IRO3dReItem _item;
			int[] indextemp;
			RO3dDataLib.EROReBarPositionType _erobptemp;
			return AddShapeGroup(_l, out _item, out indextemp, out _erobptemp);
		}
		/// <summary>
		/// Keeps the item for the caller's own SetBarPosition call but drops the span numbers and
		/// position type that AddShapeGroup computes.
		/// </summary>
		bool AddBarGroup(CurvedShapes.CurvedRebarShape[] _l, out RO3dDataLib.IRO3dReItem _item)
		{
			int[] indextemp;
			RO3dDataLib.EROReBarPositionType _erobptemp;
			return AddShapeGroup(_l, out _item, out indextemp, out _erobptemp);
		}
		/// <summary>
		/// Makes one item for a set of bars: the shape comes from the first bar, and a free
		/// distribution places every bar in _l relative to it. _l must hold at least one bar. The
		/// result is true for any non-null array; when the shape cannot be created no item is
		/// appended and _item stays null.
		/// </summary>
		bool AddShapeGroup(CurvedShapes.CurvedRebarShape[] _l, out RO3dDataLib.IRO3dReItem _item, out int[] indexs, out RO3dDataLib.EROReBarPositionType _erobp)
		{
			_item = null;
			indexs = null;
			_erobp = RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE;
			if (_l == null)
				return false;
			CurvedShapes.CurvedRebarShape _templ = _l[0];
			int shapeIndex = CreateBarShape(_templ);
			// The template is also _l[0], so the distribution's first offset is the zero vector
			// from the template to itself.
			int _distrIndex = CreateBarDistribution(_templ, _l);
			if (shapeIndex > 0)
			{
				_item = Element.Reinforcement.Items.Append();
				_item.ShapeIdx = shapeIndex;
				CurvedShapes.CurvedRebarShape _templtemp = new CurvedShapes.CurvedRebarShape(_templ);
				_templtemp.transformBar(LocalTransform);
				// ClassifyBarPosition works on the transformed bar points; when it fails, the span
				// list falls back to {1}.
				if (!ClassifyBarPosition(new RCADPointArray(_templtemp.GetBarData().BarPoints), out indexs, out _erobp))
					indexs = new int[] { 1 };
				RCADPoint _pos = RcadSystem.Pref.Convert(ShapePlacement.GetOrigin(_templtemp),
					Unit, MassUnit);
				RCADVector[] _vec = ShapePlacement.GetAxes(_templtemp);

				Reinforcement.GetElementWriter().SetShapeCoordSystem(_item, _pos, _vec);
				// A distribution index of 0 marks failure in the Create helpers and is stored as
				// -1.
				_item.DistributionIdx = _distrIndex == 0 ? -1 : _distrIndex;
			}
			return true;
		}
		/// <summary>
		/// Registers the bar's shape with the rebar writer and returns its shape index, or 0 when
		/// _this is null or any step throws; callers append an item only for an index above 0.
		/// </summary>
		int CreateBarShape(CurvedShapes.CurvedRebarShape _this)
		{
			try
			{
				if (_this == null)
					return 0;
				// transformBar is applied to a new instance built from _this, not to the input
				// object.
				CurvedShapes.CurvedRebarShape _templ = new CurvedShapes.CurvedRebarShape(_this);
				_templ.transformBar(LocalTransform);
				int _shapeIndex = 0;

				HookModels.BarHookData _g = _templ.GetBarData();

				SortedList<string, double> _asl;
				_templ.GetSegmentLengths(out _asl);
				// Assigning through an existing key replaces only the value, so the keys keep
				// their order and index i stays aligned with _asl.Keys.
				for (int i = 0; i < _asl.Values.Count; i++)
				{
					_asl[_asl.Keys[i]] = RcadSystem.Pref.Convert(_asl.Values[i], Unit, MassUnit);
				}
				// The shape is defined in an identity frame at the origin; its place in the beam
				// is set per item with SetShapeCoordSystem.
				Rcad.Common.RCADPoint from = new Rcad.Common.RCADPoint(0.0, 0.0, 0.0);
				Rcad.Common.RCADVector[] vec = new Rcad.Common.RCADVector[3];
				vec[0] = new Rcad.Common.RCADVector(1, 0, 0);
				vec[1] = new Rcad.Common.RCADVector(0, 1, 0);
				vec[2] = new Rcad.Common.RCADVector(0, 0, 1);

				Reinforcement.GetRebarWriter().AddParameterBar(Element, _templ.Identifier
				   , _g.SteelGrade, RcadSystem.Pref.Convert(_g.ShapeDiameter, Unit, MassUnit), _asl, from, vec,
			 _g.ShapeStartHookAngle, _g.ShapeEndHookAngle, RcadSystem.Pref.Convert(_g.ShapeStartHookLength, Unit,
					MassUnit), RcadSystem.Pref.Convert(_g.ShapeEndHookLength, Unit, MassUnit), true, out _shapeIndex);
				return _shapeIndex;
			}
			catch
			{
				return 0;
			}
		}
        /// <summary>
        /// Same steps as CreateBarShape but for stirrups: it calls AddParameterBarDetailed, which
        /// also returns the new rebar, and sets that rebar's StirrupType to _stype. Returns 0 when
        /// _this is null or any step throws.
        /// </summary>
        private int CreateStirrupShape(DetailModels.DetailInfo _this, RO3dDataLib.EROStirrupType _stype)
        {
            try
            {
                if (_this == null)
                    return 0;
                DetailModels.DetailInfo _sti = new DetailModels.DetailInfo(_this);
                _sti.transformBar(LocalTransform);
                int _shapeIndex = 0;

                PlacementModels.RebarPlacement _g = _sti.GetPlacement();

                SortedList<string, double> _asl;
                _sti.GetSegmentLengths(out _asl);
                for (int i = 0; i < _asl.Values.Count; i++)
                {
                    _asl[_asl.Keys[i]] = RcadSystem.Pref.Convert(_asl.Values[i], Unit, MassUnit);
                }
                Rcad.Common.RCADPoint from = new Rcad.Common.RCADPoint(0.0, 0.0, 0.0);
                Rcad.Common.RCADVector[] vec = new Rcad.Common.RCADVector[3];
                vec[0] = new Rcad.Common.RCADVector(1, 0, 0);
                vec[1] = new Rcad.Common.RCADVector(0, 1, 0);
                vec[2] = new Rcad.Common.RCADVector(0, 0, 1);
                RO3dDataLib.IRO3dReBar strebar;
                Reinforcement.GetRebarWriter().AddParameterBarDetailed(Element, _sti.Identifier, _g.SteelGrade,
                    RcadSystem.Pref.Convert(_g.ShapeDiameter, Unit, MassUnit), _asl, from, vec,
                    _g.ShapeStartHookAngle, _g.ShapeEndHookAngle, RcadSystem.Pref.Convert(_g.ShapeStartHookLength, Unit,
                    MassUnit), RcadSystem.Pref.Convert(_g.ShapeEndHookLength, Unit, MassUnit), false, out _shapeIndex, out strebar);
                strebar.StirrupType = _stype;
                return _shapeIndex;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Builds a free distribution with one offset vector from the converted origin of _this to
        /// the converted origin of each entry in vec, every rotation angle being 0; returns the
        /// distribution index, or 0 on any exception.
        /// </summary>
        private int CreateStirrupDistribution(DetailModels.DetailInfo _this, DetailModels.DetailInfo[] vec)
        {
            try
            {
                DetailModels.DetailInfo _thiscollect = new DetailModels.DetailInfo(_this);
                _thiscollect.transformBar(LocalTransform);

                RCADPoint pThis = new RCADPoint(RcadSystem.Pref.Convert(_thiscollect.LocalSystem.Origin, Unit, MassUnit));

                RCADVector[] vecs = new RCADVector[vec.Length];
                double[] _pangle = new double[vec.Length];
                for (int i = 0; i < vec.Length; i++)
                {
                    DetailModels.DetailInfo _tempcolleacc = new DetailModels.DetailInfo(vec[i]);
                    _tempcolleacc.transformBar(LocalTransform);
                    RCADPoint pColl = new RCADPoint(RcadSystem.Pref.Convert(_tempcolleacc.LocalSystem.Origin, Unit, MassUnit));
                    vecs[i] = new RCADVector(pThis, pColl);
                    _pangle[i] = 0;
                }
                int _indexangle = 0;
                Reinforcement.GetRebarWriter().AddFreeDistribution(Element, vecs, _pangle, pThis, new RCADVector(1, 0, 0), out _indexangle);
                return _indexangle;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Like CreateStirrupDistribution, but each rotation angle is the angle between the
        /// template's bar normal and that bar's normal. Example: a template at x = 0 listed first
        /// and a second bar at x = 200 give offsets (0,0,0) and (200,0,0) before unit conversion.
        /// </summary>
        private int CreateBarDistribution(CurvedShapes.CurvedRebarShape _this, CurvedShapes.CurvedRebarShape[] vec)
        {
            try
            {
                CurvedShapes.CurvedRebarShape _thiscollect = new CurvedShapes.CurvedRebarShape(_this);
                _thiscollect.transformBar(LocalTransform);

                RCADPoint pThis = new RCADPoint(RcadSystem.Pref.Convert(_thiscollect.LocalSystem.Origin, Unit, MassUnit));
                RCADVector vThis = new RCADVector(_thiscollect.GetBarData().Normal);
                RCADVector[] vecs = new RCADVector[vec.Length];
                double[] _pangle = new double[vec.Length];
                for (int i = 0; i < vec.Length; i++)
                {
                    CurvedShapes.CurvedRebarShape _tempcolleacc = new CurvedShapes.CurvedRebarShape(vec[i]);
                    _tempcolleacc.transformBar(LocalTransform);
                    RCADPoint pColl = new RCADPoint(RcadSystem.Pref.Convert(_tempcolleacc.LocalSystem.Origin, Unit, MassUnit));
                    vecs[i] = new RCADVector(pThis, pColl);
                    RCADVector vColl = new RCADVector(_tempcolleacc.GetBarData().Normal);
                    _pangle[i] = RCADVector.Angle(vThis, vColl);
                }
                int _indexangle = 0;
                Reinforcement.GetRebarWriter().AddFreeDistribution(Element, vecs, _pangle, pThis, new RCADVector(1, 0, 0), out _indexangle);
                return _indexangle;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Builds zones from each entry's bar groups, keeping null entries as null, and lays them
        /// along the beam axis from SectionOutline[0] to the point BeamLength further along x.
        /// Returns the distribution index, or 0 on any exception.
        /// </summary>
        private int CreateZoneDistribution(ExportItems.ContourSegments[] _rebs)
        {
            try
            {
                BarGroups.BarGroup[][] _ce = new BarGroups.BarGroup[_rebs.GetLength(0)][];
                for (int i = 0; i < _rebs.GetLength(0); i++)
                {
                    if (_rebs[i] != null)
                        _ce[i] = _rebs[i].GetGroups();
                    else
                        _ce[i] = null;
                }
                RCADDistrZone[] _zne = RcadConversion.REXAbsBeamReinforcement.BuildDistrZonesFromGroups(_ce, RcadSystem, 0.0, Unit, MassUnit);
                int _DistrIndex = 0;
                Reinforcement.GetRebarWriter().AddZoneDistribution(Element, SectionOutline[0],
                    SectionOutline[0] + new Rcad.Common.RCADVector(BeamLength, 0, 0), 0.0, _zne, out _DistrIndex);
                return _DistrIndex;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Adds the stirrup items and discards the resulting array.
        /// </summary>
        void AddStirrup(DetailModels.DetailInfo _collst, ExportItems.ContourSegments[] _rebs, RO3dDataLib.EROStirrupType _stype)
        {
            RO3dDataLib.IRO3dReItem[] _stlst = null;
            AddStirrupItems(_collst, _rebs, _stype, out _stlst);
        }
        /// <summary>
        /// Makes one stirrup item with a zone distribution along the whole beam. A null _collst
        /// leaves _stlst null; otherwise _stlst has one element, which stays null when the shape
        /// could not be created.
        /// </summary>
        void AddStirrupItems(DetailModels.DetailInfo _collst, ExportItems.ContourSegments[] _rebs, RO3dDataLib.EROStirrupType _stype, out RO3dDataLib.IRO3dReItem[] _stlst)
        {
            _stlst = null;
            if (null == _collst)
            {
                return;
            }

            _stlst = new RO3dDataLib.IRO3dReItem[1];
            int _shapeIndex = CreateStirrupShape(_collst, _stype);
            int _distrIndex = CreateZoneDistribution(_rebs);
            if (_shapeIndex > 0)
            {
                _stlst[0] = Element.Reinforcement.Items.Append();
                _stlst[0].ShapeIdx = _shapeIndex;

                DetailModels.DetailInfo _sti = new DetailModels.DetailInfo(_collst);
                _sti.transformBar(LocalTransform);
                RCADPoint _pos = RcadSystem.Pref.Convert(ShapePlacement.GetOrigin(_sti), Unit, MassUnit);

                RCADVector[] _vec = ShapePlacement.GetAxes(_sti);

                Reinforcement.GetElementWriter().SetShapeCoordSystem(_stlst[0], _pos, _vec);
                _stlst[0].DistributionIdx = _distrIndex == 0 ? -1 : _distrIndex;
            }
        }
        /// <summary>
        /// Makes one wall-piece stirrup whose zone distribution starts at the first placement point
        /// and runs along the distribution direction, or along the normal when no direction is set.
        /// Returns true only when the shape was created and the item appended; any exception, for
        /// example from an empty group list, gives false.
        /// </summary>
        bool AddDistributedStirrup(DetailModels.DetailInfo _collst, ExportItems.ContourSegments _rebs, out RO3dDataLib.IRO3dReItem _stlst, out int[] indexs)
        {
            _stlst = null;
            indexs = null;
            try
            {
                if (null == _collst)
                {
                    return false;
                }
                int _shapeIndex = CreateStirrupShape(_collst, RO3dDataLib.EROStirrupType.RO3D_STIRRUP_WALLPIECE);
                BarGroups.BarGroup[] _ce = _rebs.GetGroups();
                RCADDistrZone[] _zne = RcadConversion.REXAbsBeamReinforcement.BuildDistrZones(_ce, RcadSystem, 0.0, Unit, MassUnit);
                // The first zone's begin offset is cleared, while the first group's offset still
                // counts in the distribution length below.
                _zne[0].dOffsetBeg = 0.0;
                int _DistrIndex = 0;
                DetailModels.DetailInfo _sti = new DetailModels.DetailInfo(_collst);
                _sti.transformBar(LocalTransform);
                PlacementModels.RebarPlacement _stiplanptc = _sti.GetPlacement();
                double[] revbssoffset = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_stiplanptc.Points, 0);
                double[] stervdirx = null;
                if (_stiplanptc.DistributionDirection != null)
                    stervdirx = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_stiplanptc.DistributionDirection);
                else
                    stervdirx = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_stiplanptc.Normal);
                // The length is the first group's offset plus the length of every group; e.g.
                // offset 50 with groups of 1000 and 500 gives 1550 along the unit direction.
                double _distrint = _ce[0].Offset;
                for (int i = 0; i < _ce.Length; i++)
                {
                    _distrint += _ce[i].Length;
                }
                double[] distrPt2 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(revbssoffset,
                    REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(stervdirx, _distrint));
                Reinforcement.GetRebarWriter().AddZoneDistribution(Element, new Rcad.Common.RCADPoint(revbssoffset), new RCADPoint(distrPt2), 0.0, _zne, out _DistrIndex);
                RCADVector _lenvec = new RCADVector(stervdirx).Unitary;
                // The span range runs from the start moved forward by the first offset to the end
                // moved back by the last zone's end offset, e.g. from 50 to 1550 − dOffsetEnd with
                // the numbers above. If FindSpanIndexes fails, the item is tied to span 1.
                RCADPoint _ps = new RCADPoint(revbssoffset) + _ce[0].Offset * _lenvec;
                RCADPoint _pe = new RCADPoint(distrPt2) - _zne[_zne.Length - 1].dOffsetEnd * _lenvec;
                int[] _indexs;
                if (!FindSpanIndexes(_ps, _pe, out _indexs))
                    _indexs = new int[] { 1 };
                indexs = _indexs;
                if (_shapeIndex > 0)
                {
                    _stlst = Element.Reinforcement.Items.Append();
                    _stlst.ShapeIdx = _shapeIndex;
                    RCADPoint _pos = RcadSystem.Pref.Convert(ShapePlacement.GetOrigin(_sti), Unit, MassUnit);

                    RCADVector[] _vec = ShapePlacement.GetAxes(_sti);

                    Reinforcement.GetElementWriter().SetShapeCoordSystem(_stlst, _pos, _vec);
                    _stlst.DistributionIdx = _DistrIndex == 0 ? -1 : _DistrIndex;
                    return true;
                }
                return false;
            }
            catch (System.Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Makes one longitudinal bar with a zone distribution along the bar's own direction, taken
        /// from the transformed bar data. It outputs the span numbers and position type from
        /// ClassifyBarPosition, with span 1 as the fallback, and returns true only when an item was
        /// appended.
        /// </summary>
        bool AddDistributedBar(CurvedShapes.CurvedRebarShape _templ, ExportItems.ContourSegments _rebs, out RO3dDataLib.IRO3dReItem _item, out int[] indexs, out RO3dDataLib.EROReBarPositionType _erobp)
        {
            _item = null;
            indexs = null;
            _erobp = RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE;
            try
            {
                if (null == _templ)
                {
                    return false;
                }
                int shapeIndex = CreateBarShape(_templ);
                BarGroups.BarGroup[] _ce = _rebs.GetGroups();
                if (_ce.Length > 0)
                {
                    // The first group's offset is zeroed before the zones are built, so the
                    // distribution starts at the first bar point.
                    _ce[0].Offset = 0;
                }
                RCADDistrZone[] _zne = RcadConversion.REXAbsBeamReinforcement.BuildDistrZones(_ce, RcadSystem, 0.0, Unit, MassUnit);
                int _DistrIndex = 0;
                CurvedShapes.CurvedRebarShape _templtemp = new CurvedShapes.CurvedRebarShape(_templ);
                _templtemp.transformBar(LocalTransform);
                HookModels.BarHookData _g = _templtemp.GetBarData();
                double[] revbssoffset = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(_g.BarPoints, 0);
                double[] stervdirx = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(_g.Directions);
                // The distribution length is 0.001 plus the sum of the group lengths; e.g. groups
                // of 600 and 400 give 1000.001.
                double _distrint = 0.001;
                for (int i = 0; i < _ce.Length; i++)
                {
                    _distrint += _ce[i].Length;
                }
                double[] distrPt2 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(revbssoffset,
                    REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(stervdirx, _distrint));
                Reinforcement.GetRebarWriter().AddZoneDistribution(Element, new Rcad.Common.RCADPoint(revbssoffset), new RCADPoint(distrPt2), 0.0, _zne, out _DistrIndex);
                int[] _indexs;
                if (!ClassifyBarPosition(new RCADPointArray(_g.BarPoints), out _indexs, out _erobp))
                    _indexs = new int[] { 1 };
                indexs = _indexs;
                if (shapeIndex > 0)
                {
                    _item = Element.Reinforcement.Items.Append();
                    _item.ShapeIdx = shapeIndex;
                    RCADPoint _pos = RcadSystem.Pref.Convert(ShapePlacement.GetOrigin(_templtemp),
                     Unit, MassUnit);
                    RCADVector[] _vec = ShapePlacement.GetAxes(_templtemp);

                    Reinforcement.GetElementWriter().SetShapeCoordSystem(_item, _pos, _vec);
                    _item.DistributionIdx = _DistrIndex == 0 ? -1 : _DistrIndex;
                    return true;
                }
                return false;
            }
            catch (System.Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Makes one shaped bar with a free distribution that holds only the bar itself, so its
        /// single offset is the zero vector. Position and span numbers come from
        /// ClassifyBarPosition on the transformed points, with span 1 as the fallback; false means
        /// the shape index was 0.
        /// </summary>
        bool AddShapeBar(CurvedShapes.CurvedRebarShape _templ, out RO3dDataLib.IRO3dReItem _item, out int[] _indexe, out RO3dDataLib.EROReBarPositionType _erobp)
        {
            _indexe = null;
            _item = null;
            _erobp = RO3dDataLib.EROReBarPositionType.RO3D_POSITION_TYPE_NONE;
            if (null == _templ)
            {
                return false;
            }
            int shapeIndex = CreateBarShape(_templ);
            if (shapeIndex > 0)
            {
                _item = Element.Reinforcement.Items.Append();
                _item.ShapeIdx = shapeIndex;
                CurvedShapes.CurvedRebarShape _templtemp = new CurvedShapes.CurvedRebarShape(_templ);
                _templtemp.transformBar(LocalTransform);
                RCADPoint _pos = RcadSystem.Pref.Convert(ShapePlacement.GetOrigin(_templtemp),
                 Unit, MassUnit);
                RCADVector[] _vec = ShapePlacement.GetAxes(_templtemp);
                Reinforcement.GetElementWriter().SetShapeCoordSystem(_item, _pos, _vec);
                int[] _indexs;
                if (!ClassifyBarPosition(new RCADPointArray(_templtemp.GetBarData().BarPoints), out _indexs, out _erobp))
                    _indexs = new int[] { 1 };
                _indexe = _indexs;
                // The distribution is built from the untransformed _templ, because
                // CreateBarDistribution applies LocalTransform itself.
                int _DistrIndex = CreateBarDistribution(_templ, new CurvedShapes.CurvedRebarShape[] { _templ });
                _item.DistributionIdx = _DistrIndex == 0 ? -1 : _DistrIndex;
                return true;
            }
            return false;
        }
        /// <summary>
        /// Places a single stirrup through the distributed path by wrapping it in one group of one
        /// bar, with length and spacing of 1 mm converted into Unit and an offset of 0, so the
        /// distribution runs 1 mm from the first placement point.
        /// </summary>
        bool AddSingleDistributedStirrup(DetailModels.DetailInfo _collst, out RO3dDataLib.IRO3dReItem _stlst, out int[] indexs)
        {
            _stlst = null;
            indexs = null;
            if (null == _collst)
            {
                return false;
            }
            BarGroups.BarGroup[] _ce = new BarGroups.BarGroup[] { new BarGroups.BarGroup() };
            _ce[0].Length = RcadSystem.Pref.Convert(1, Rcad.Common.EUnit.MM, Unit);
            _ce[0].Spacing = RcadSystem.Pref.Convert(1, Rcad.Common.EUnit.MM, Unit);
            _ce[0].Offset = 0.0;
            _ce[0].BarCount = 1;
            ExportItems.ContourSegments _rebs = new ExportItems.ContourSegments(_ce);
            return AddDistributedStirrup(_collst, _rebs, out _stlst, out indexs);
        }

	}
}
