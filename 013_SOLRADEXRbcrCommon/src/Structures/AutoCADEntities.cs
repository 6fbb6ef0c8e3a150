using System;
using System.Collections.Generic;
using System.Collections;

using Autodesk.SOLRADEX.Root;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;
using SOLRADEX.RbcrCommon.Structures;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// Zakres pomiarow - przyciecia na wymiarze w AutoCAD
	/// </summary>
	public class RbcrAcadDimensionBlock : RbcrAcadEntity
	{
		/// <summary>
		/// Linia wymiarowania
		/// </summary>
		RbcrSegment _Dir;

		/// <summary>
		/// Kolejka punktow
		/// </summary>
		Queue _Pts;

		/// <summary>
		/// Lista klas RbcrAcadDimensionSet
		/// </summary>
		List<RbcrEntity> _Dims;

		/// <summary>
		/// Odleglosc od linii wymiarowania
		/// </summary>
		double _Dist, _Ext, _Tsz, _Tdst;

		/// <summary>
		/// Strona pomiaru
		/// </summary>
		private bool _side = true;

		private double _scaleFactor = 1;

		#region Constructors

		/// <summary>
		/// Konstruktor domyslny
		/// </summary>
		/// <param name="dir">Linia, po ktorej odbywa sie pomiar</param>
		public RbcrAcadDimensionBlock(RbcrSegment dir)
		{
			if (Set(dir))
				return;

			throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), RbcrTxt.ObjectCreationFailed(), RbcrError.Code);
		}

		bool Set(RbcrSegment dir)
		{

			if (dir == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				_Dir = new RbcrSegment(dir);
				SetParams();
				_Pts = new Queue();
				_Dims = new List<RbcrEntity>();
				return true;
			}
			catch
			{
				return false;
			}
		}

		#endregion

		/// <summary>
		/// Strona pomiaru (true - zgodnie z kierunkiem pomiaru)
		/// </summary>
		public bool Side
		{
			get { return _side; }
			// Side does not recalculate offsets. It is read only when Draw runs.
			set { _side = value; }
		}

		/// <summary>
		/// Wspolczynnik skalowania wymiaru
		/// </summary>
		public double ScaleFactor
		{
			get
			{
				return _scaleFactor;
			}
			// Changing the scale recalculates every offset, which discards any value set earlier
			// through Distance.
			set
			{
				_scaleFactor = value;
				SetParams();
			}
		}

		/// <summary>
		/// Odleglosc od linii wymiarujacej
		/// </summary>
		public double Distance
		{
			get { return _Dist; }
			// This value is overwritten whenever ScaleFactor is set, so it must be set after the
			// scale.
			set { _Dist = value; }
		}

		/// <summary>
		/// Ustawia parametry wymiaru
		/// </summary>
		/// <returns></returns>
		private bool SetParams()
		{
			try
			{
				// All offsets are style values multiplied by ScaleFactor. Dist is reset here to
				// TextSize + TextDistance.
				_Tsz = RbcrPref.Style.Dimensions.TextSize * _scaleFactor;
				_Tdst = RbcrPref.Style.Dimensions.TextDistance * _scaleFactor;
				_Ext = RbcrPref.Style.Dimensions.ExtensionLength * _scaleFactor;
				_Dist = _Tsz + _Tdst;
				return true;
			}
			catch { return false; }
		}

		#region Public Commands

		/// <summary>
		/// Ustawia now¹ liniê wymiarow¹
		/// </summary>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public bool SetNewLine()
		{
			try
			{
				if (_Pts == null)
					_Pts = new Queue();
				// Gap markers go into the same queue as points. Draw uses them to split points
				// into groups.
				_Pts.Enqueue(RbcrAcadDimensionGap.NewLine);
				return true;
			}
			catch { return false; }
		}

		/// <summary>
		/// Ustawia przerwê w rysowaniu wymiaru.
		/// </summary>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public bool SetSpace()
		{
			try
			{
				if (_Pts == null)
					_Pts = new Queue();
				_Pts.Enqueue(RbcrAcadDimensionGap.Space);
				return true;
			}
			catch { return false; }
		}

		/// <summary>
		/// Ustawia punkt dla kolejnego wymiaru
		/// </summary>
		/// <param name="pt">Punkt do wymiarowania</param>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public bool SetDim(RbcrPoint pt)
		{
			if (pt == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				if (_Pts == null)
					_Pts = new Queue();
				_Pts.Enqueue(pt);
				return true;
			}
			catch { return false; }
		}

		/// <summary>
		/// Ustawia punkty dla kolejnych wymiarów
		/// </summary>
		/// <param name="pts">Punkty do wymiarowania</param>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public bool SetDim(RbcrPointArray pts)
		{
			if (pts == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				if (_Pts == null)
					_Pts = new Queue();
				for (int i = 0; i < pts.Count; i++)
				{
					// Points are queued in array order, and that order sets the order of the
					// dimensions along the line.
					_Pts.Enqueue(pts[i]);
				}
				return true;
			}
			catch { return false; }
		}

		/// <summary>
		/// Przepisuje parametry obiektu do obiektu AutoCAD
		/// </summary>
		public override bool Draw()
		{
			if (_Pts == null || _Pts.Count <= 0)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				bool validPrevLine = false, ok = true;
				RbcrVector normVec = _Dir.NormalOnPlane(RbcrPlane.XY);
				double pDist = 0, pnDist = 0;
				int dim = 0; // liczenie zadeklarowanych klas RbcrAcadDimensionSet

				// Gaps before the first point are discarded, so the first group always starts with
				// a point.
				while (!(_Pts.Peek() is RbcrPoint)) // pomijanie przerw na poczatku
					_Pts.Dequeue();

				RbcrAcadDimensionGap lastGap = RbcrAcadDimensionGap.NewLine;

				RbcrLine dimLine = _Dir.asLine();

				while (_Pts.Count > 0)
				{
					// Leading gaps were removed above, so gap handling only applies between
					// groups. lastGap keeps its value until another gap is read.
					while (_Pts.Count > 0 && _Pts.Peek() is RbcrAcadDimensionGap)
					{
						lastGap = (RbcrAcadDimensionGap)_Pts.Dequeue();
					}

					RbcrPointArray tmpPts = new RbcrPointArray();
					// Consecutive points form one dimension set. Each point is projected onto the
					// measuring line before it is added.
					while (_Pts.Count > 0 && _Pts.Peek() is RbcrPoint)
					{
						tmpPts.Add(RbcrGeom.ProjectPointOnLine((RbcrPoint)_Pts.Dequeue(), dimLine));
					}

					if (tmpPts.Count < 2)
						continue;

					SetShifts(validPrevLine, lastGap, ref pDist, ref pnDist);

					// When pnDist is non-zero, the projected points are shifted along the normal,
					// with the sign set by Side. The set is then drawn at the remaining offset of
					// (pDist - pnDist) along the normal.
					if (pnDist != 0)
						tmpPts.AddVal((_side ? 1 : -1) * pnDist * normVec);

					RbcrVector vec = new RbcrVector(_Dir.Start, _Dir.Start + (pDist - pnDist) * normVec);

					_Dims.Add(new RbcrAcadDimensionSet(tmpPts, vec.Len));
					// dim is the index of the set just added. Each set takes this block's Area
					// before it is drawn.
					_Dims[dim].Area = Area;
					ok &= _Dims[dim].Draw();
					dim++;

					validPrevLine = true;
				}

				ObjIsDrawn = true;
				ok &= SetBoundary();
				return ok;
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex, RbcrError.Code);
			}
		}

		/// <summary>
		/// Ustawia obrys zewnêtrzny wymiaru
		/// </summary>
		protected override bool SetBoundary()
		{
			try
			{
				return base.SetBoundary(_Dims);
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculateBoundary;
				return false;
			}
		}

		#endregion

		#region Private Commands

		/// <summary>
		/// Ustawia przesuniêcia k/p
		/// </summary>
		/// <param name="validPrevLine"></param>
		/// <param name="lastGap"></param>
		/// <param name="pDist"></param>
		/// <param name="pnDist"></param>
		bool SetShifts(bool validPrevLine, RbcrAcadDimensionGap lastGap, ref double pDist, ref double pnDist)
		{
			try
			{
				if (!validPrevLine) // pierwszy pomiar na zakresie
				{
					if (_side) // ze strony zewnetrznej
					{
						// For the first outer line, the text and extension centre sits at tmpDist.
						// The line itself is pushed out to at least two text heights plus the text
						// gap. With TextSize 2.5, TextDistance 1 and ExtensionLength 2, Dist is
						// 3.5, tmpDist is 3.75, pDist is max(6, 3.75) = 6 and pnDist is 2.25.
						double tmpDist = _Ext + 0.5 * _Dist;
						pDist = Math.Max(2 * _Tsz + _Tdst, tmpDist);
						pnDist = pDist - tmpDist;
					}
					else // pomiar wewnêtrzny (od œrodka rozstawu do miar)
					{
						pDist = _Ext + 0.5 * _Dist;
					}
				}
				else if (lastGap == RbcrAcadDimensionGap.NewLine)
				{
					// Each new line moves out by Dist + TextSize + TextDistance and recomputes
					// pnDist from the new pDist. Continuing the example, pDist becomes 6 + 7 = 13
					// and pnDist becomes 13 - 2 - 1.75 = 9.25. A Space gap leaves both values
					// unchanged, so the next group stays on the same line.
					pDist += _Dist + _Tsz + _Tdst;
					pnDist = pDist - _Ext - 0.5 * _Dist;
				}

				return true;
			}
			catch { return false; }
		}

		#endregion
	}

	/// <summary>
	/// Zbiór wymiarów AutoCAD (Aligned)
	/// </summary>
	public class RbcrAcadDimensionSet : RbcrAcadEntity
	{
		/// <summary>
		/// Punkty dla wymiaru
		/// </summary>
		RbcrPointArray _Pts;

		/// <summary>
		/// Przesuniêcie (i wielkoœæ tekstu) wymiaru 
		/// </summary>
		double _Dist;

		/// <summary>
		/// Lista zadeklarowanych wymiarów RbcrAcadDimensionAligned
		/// </summary>
		List<RbcrEntity> _Dims;

		#region Constructors

		/// <summary>
		/// Konstruktor AcadDimensionSet
		/// </summary>
		/// <param name="pts">Punkty do wymiarowania</param>
		/// <param name="dist">Odleg³oœæ linii wymiarowania.</param>
		public RbcrAcadDimensionSet(RbcrPointArray pts, double dist)
		{
			if (Set(pts, dist))
				return;

			throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), RbcrTxt.ObjectCreationFailed(), RbcrError.Code);
		}
		/// <summary>
		/// Ustawia zmienne obiektu
		/// </summary>
		/// <param name="pts">Punkty do wymiarowania</param>
		/// <param name="dist">Odleg³oœæ wymiarowania</param>
		/// <returns>True, jeœli wykonanie powiod³o siê</returns>
		bool Set(RbcrPointArray pts, double dist)
		{
			if (pts == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// A set needs at least two points to produce one dimension.
			if (pts.Count < 2)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			try
			{
				_Pts = new RbcrPointArray(pts);
				_Dist = dist;
				return true;
			}
			catch
			{
				return false;
			}
		}

		#endregion

		/// <summary>
		/// Przepisanie parametrów obiektu do obiektu AutoCAD
		/// </summary>
		public override bool Draw()
		{
			try
			{
				// The list is rebuilt on every Draw, so the boundary covers only the dimensions
				// from the latest call.
				_Dims = new List<RbcrEntity>();

				bool ok = true;
				// n points give n - 1 aligned dimensions. Each one is placed at its own segment
				// midpoint, offset by _Dist along that segment's normal in the XY plane.
				for (int i = 0; i < _Pts.Count - 1; i++)
				{
					RbcrSegment dir = new RbcrSegment(_Pts[i], _Pts[i + 1]);
					RbcrPoint dimLoc = dir.Mid + _Dist * dir.NormalOnPlane(RbcrPlane.XY);

					_Dims.Add(new RbcrAcadDimensionAligned(dir.Start, dir.End, dimLoc));
					_Dims[i].Area = Area;
					ok &= _Dims[i].Draw();
				}

				ObjIsDrawn = true;
				SetBoundary();
				return ok;
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), ex, RbcrError.Code);
			}
		}

		/// <summary>
		/// Ustawia obrys, w którym dany obiekt wyst¹pi³
		/// </summary>
		protected override bool SetBoundary()
		{
			try
			{
				return base.SetBoundary(_Dims);
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculateBoundary;
				return false;
			}
		}
	}

	/// <summary>
	/// Obiekt AutoCAD
	/// </summary>
	public abstract class RbcrAcadEntity : RbcrEntity
	{
		/// <summary>
		/// Typ obiektu wewnêtrzny
		/// </summary>
		protected eRBCT_OBJ ObjType;
		/// <summary>
		/// Typ obiektu AutoCAD
		/// </summary>
		protected ERbcrAcadObject ObjAcad;

		/// <summary>
		/// Typ linii wykorzystywany w rysowaniu.
		/// </summary>
		private ERbcrAcadLine _line = ERbcrAcadLine.ByLayer;

		/// <summary>
		/// Tworzy now¹ instancjê klasy RbcrAcadEntity.
		/// </summary>
		public RbcrAcadEntity() { }

		/// <summary>
		/// Typ linii wykorzystywny w rysowaniu.
		/// </summary>
		public ERbcrAcadLine LineType
		{
			get { return _line; }
			set { _line = value; }
		}

		/// <summary>
		/// Uaktualnia parametry przekazanego obiektu
		/// </summary>
		/// <param name="ent">Obiekt do zaktualizowania</param>
		/// <returns>True, jeœli wykonanie przebieg³o poprawnie</returns>
		protected bool UpdateEntityWithParameters(IRbctDotAcadEntity ent)
		{
			try
			{
				// The layer name is resolved through the service. Linetype and linetype scale come
				// from this entity and the display preferences before the object is updated.
				ent.Layer = RbcrSys.RbctService.GetLayerName(this.Layer);
				ent.Color = this.Color;
				ent.Linetype = this.LineType.ToString();
				ent.LinetypeScale = RbcrPref.Display.LineScale;
				ent.Update();
				return true;
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// Otwiera w RBCT edytor umo¿liwiaj¹cy tworzenie obiektu.
		/// </summary>
		/// <param name="editor">Edytor dla danego obiektu</param>
		/// <param name="idnum">Numer Id obiektu w bazie</param>
		/// <returns>True, jeœli operacja powiod³a siê.</returns>
		protected bool CreateNewInRbctEd(out IRbctDotDbEditor editor, out int idnum)
		{
			return CreateNewInRbctEd(out editor, out idnum, ObjType);
		}

		/// <summary>
		/// Otwiera w RBCT edytor umo¿liwiaj¹cy tworzenie obiektu.
		/// </summary>
		/// <param name="editor">Edytor dla danego obiektu</param>
		/// <param name="idnum">Numer Id obiektu w bazie</param>
		/// <param name="type">Typ obiektu</param>
		/// <returns>True, jeœli operacja powiod³a siê.</returns>
		protected bool CreateNewInRbctEd(out IRbctDotDbEditor editor, out int idnum, eRBCT_OBJ type)
		{
			editor = null;
			idnum = 0;

			try
			{
				if (!RbcrSys.Editor.SetEditor(type, eRBCT_EDITOR.RBCTEDITOR_DEFAULT, out editor))
					return false;

				idnum = editor.Create();

				// An id of 0 from Create means the database object was not created.
				if (idnum == 0)
				{
					RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
					return false;
				}

				return editor.Open(true);
			}
			catch
			{
				// An editor that was opened before the failure is closed here, so it is not left
				// open.
				if (editor != null)
					editor.Close();

				return false;
			}
		}

		/// <summary>
		/// Otwiera w RBCT edytor umo¿liwiaj¹cy edycjê obiektu.
		/// </summary>
		/// <param name="editor">Edytor dla danego obiektu</param>
		/// <param name="type">Typ obiektu</param>
		/// <param name="idnum">Numer Id obiektu w bazie</param>
		/// <param name="write">True, jesli kursor zapisu ma zostaæ udostêpniony.</param>
		/// <returns>True, jeœli operacja powiod³a siê.</returns>
		protected bool OpenInRbctEd(out IRbctDotDbEditor editor, eRBCT_OBJ type, int idnum, bool write)
		{
			editor = null;
			try
			{
				if (!RbcrSys.Editor.SetEditor(type, eRBCT_EDITOR.RBCTEDITOR_DEFAULT, out editor))
					return false;

				editor.SetId(idnum);

				return editor.Open(write);
			}
			catch
			{
				if (editor != null)
					editor.Close();
				RbcrError.Code = ERbcrErrorCode.CanNotOpenObject;
				return false;
			}
		}

		/// <summary>
		/// Dokonuje dziennikowania obiektu aktualizuje obrys
		/// </summary>
		/// <returns>True, jeœli, operacja powiod³a siê.</returns>
		protected bool Finalize()
		{
			try
			{
				// The object is registered under its AutoCAD type when one is set. Otherwise its
				// internal type is used, unless that type is still the enum default, in which case
				// nothing is registered.
				if (ObjAcad != ERbcrAcadObject.Nothing)
					RbcrBin.addId(Id, ObjAcad, Area);
				else if (ObjType != default(eRBCT_OBJ))
					RbcrBin.addId(Id, ObjType, Area);

				Update();
				ObjIsDrawn = true;

				// Drawn is marked before the boundary is set, so a boundary failure does not clear
				// it.
				return SetBoundary();
			}
			catch { return false; }

		}


		/// <summary>
		/// Przypisuje wartoœci do atrybutu typu pOint3d
		/// </summary>
		/// <param name="data">Kolekcja danych obiektu</param>
		/// <param name="attrib">Atrybut, któremu przysowane bêd¹ wartoœci</param>
		/// <param name="pts">Punkty paramentry</param>
		/// <returns>True, jeœli operacja powiod³o siê.</returns>
		protected bool ED_SetPoints(IRbctDotData data, eRBCT_ATT attrib, RbcrPointArray pts)
		{
			if (data == null || pts == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			return ED_SetPoints(data, attrib, pts, pts.Count);
		}

		/// <summary>
		/// Przypisuje wartoœci do atrybutu typu pOint3d
		/// </summary>
		/// <param name="data">Kolekcja danych obiektu</param>
		/// <param name="attrib">Atrybut, któremu przysowane bêd¹ wartoœci</param>
		/// <param name="pts">Punkty paramentry</param>
		/// <param name="num">IloœŠpunktów do wpisania</param>
		/// <returns>True, jeœli operacja powiod³o siê.</returns>
		protected bool ED_SetPoints(IRbctDotData data, eRBCT_ATT attrib, RbcrPointArray pts, int num)
		{
			if (data == null || pts == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				// ustalenie ile bedzie zajawianych punktow
				bool ok = data.SetAttributeNumber(attrib, num);

				for (int i = 0; i < num; i++)
				{
					if (i >= pts.Count)
						break;

					// ustawienie numeru punktu w strufie danych objektu
					IRbctDotAttribute a = data.GetAttribute(attrib, i);
					// ustawienie pozycji punktu
					ok &= a.SetPoint3dValue(eRBCT_PAR.RBCT_PAR_POSITION, pts[i].asDotPoint3d(), -1);
				}

				return ok;
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// Przypisuje wartoœci do atrybutu typu pOint3d
		/// </summary>
		/// <param name="data">Kolekcja danych obiektu</param>
		/// <param name="attrib">Atrybut, któremu przysowane bêd¹ wartoœci</param>
		/// <param name="pts">Punkty paramentry</param>
		/// <returns>True, jeœli operacja powiod³o siê.</returns>
		protected bool ED_SetPoints(IRbctDotData data, string attrib, RbcrPointArray pts)
		{
			if (data == null || attrib == null || pts == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			return ED_SetPoints(data, attrib, pts, pts.Count);
		}

		/// <summary>
		/// Przypisuje wartoœci do atrybutu typu pOint3d
		/// </summary>
		/// <param name="data">Kolekcja danych obiektu</param>
		/// <param name="attrib">Atrybut, któremu przysowane bêd¹ wartoœci</param>
		/// <param name="pts">Punkty paramentry</param>
		/// <param name="num">IloœŠpunktów do wpisania</param>
		/// <returns>True, jeœli operacja powiod³o siê.</returns>
		protected bool ED_SetPoints(IRbctDotData data, string attrib, RbcrPointArray pts, int num)
		{
			if (data == null || attrib == null || pts == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				// ustalenie ile bedzie zajawianych punktow
				bool ok = data.SetAttributeNumber(attrib, num);

				// Loop over at most num points, stopping early when pts runs out.
				for (int i = 0; i < num; i++)
				{
					if (i >= pts.Count)
						break;

					// ustawienie numeru punktu w strufie danych objektu
					IRbctDotAttribute a = data.GetAttribute(attrib, i);
					// ustawienie pozycji punktu
					ok &= a.SetPoint3dValue(eRBCT_PAR.RBCT_PAR_POSITION, pts[i].asDotPoint3d(), -1);
				}

				return ok;
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// Ustawia pointer RBCT w obiekcie danych AutoCAD
		/// </summary>
		/// <param name="data">Obiekt danych AutoCAD</param>
		/// <param name="id">Id obiektu w rbct</param>
		/// <returns>True, jeœli wykonanie powiod³o siê</returns>
		protected bool ED_SetPointer(IRbctDotData data, int id)
		{
			if (data == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// An id of 0 marks no object and is rejected before the attribute is written.
			if (id == 0)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}

			try
			{
				IRbctDotAttribute a = data.GetAttribute("RBCT_ATT_POINTER", -1);
				return a.SetObjectIdValue(eRBCT_PAR.RBCT_PAR_POINTER, id, -1);
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotSetValue);
			}
		}
	}

	/// <summary>
	/// Pomost betonowania
	/// </summary>
	public class RbcrAcadFormwork : RbcrAcadEntity
	{
		/// <summary>
		/// Geometria
		/// </summary>
		protected SortedList<string, RbcrEntity> _entities;

		/// <summary>
		/// Automatic names run OBJECT_1, OBJECT_2 and so on. The counter advances even when the add
		/// fails, so numbers can be skipped.
		/// </summary>
		private int _nameCount = 1;
		private string _nameRoot = "OBJECT_";

		public RbcrAcadFormwork()
		{
			this._entities = new SortedList<string, RbcrEntity>();
		}

		/// <summary>
		/// Rysuje pomost.
		/// </summary>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public override bool Draw()
		{
			try
			{
				bool ok = true;
				for (int i = 0; i < _entities.Count; i++)
				{
					// Entities already drawn are skipped, so a repeated Draw draws only entities
					// added since the last call.
					if (!_entities.Values[i].IsDrawn) // geometria jeszcze nie zostala wykreslona
						ok &= _entities.Values[i].Draw();
				}

				ObjIsDrawn = true;

				// The boundary is set only if every entity drew successfully.
				return ok && SetBoundary();
			}
			catch { return false; }
		}

		/// <summary>
		/// Ustawia obrys zewnêtrzny
		/// </summary>
		protected override bool SetBoundary()
		{
			try
			{
				return base.SetBoundary(_entities.Values);
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculateBoundary;
				return false;
			}
		}

		/// <summary>
		/// Dodaje polyline do obiektu pomostu betonowania
		/// </summary>
		/// <param name="points">Punkty</param>
		public bool AddPolyline(RbcrPointArray points)
		{
			return AddPolyline(_nameRoot + (_nameCount++).ToString(), points);
		}

		/// <summary>
		/// Dodaje polyline do obiektu pomostu betonowania
		/// </summary>
		/// <param name="name">Nazwa obiektu wewnêtrzna</param>
		/// <param name="points">Punkty</param>
		public bool AddPolyline(string name, RbcrPointArray points)
		{
			try
			{
				return AddEntity(name, new RbcrAcadPolyline(points));
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		/// <summary>
		/// Dodaje prostok¹t do obiektu pomostu betonowania
		/// </summary>
		/// <param name="lowerleft">Lewy dolny róg prostok¹ta</param>
		/// <param name="upperright">Prawy górny róg prostok¹ta</param>
		public bool AddRectangle(RbcrPoint lowerleft, RbcrPoint upperright)
		{
			return AddRectangle(_nameRoot + (_nameCount++).ToString(), lowerleft, upperright);
		}

		/// <summary>
		/// Dodaje prostok¹t do obiektu pomostu betonowania
		/// </summary>
		/// <param name="name">Nazwa objektu wewnêtrzna</param>
		/// <param name="lowerleft">Lewy dolny róg prostok¹ta</param>
		/// <param name="upperright">Prawy górny róg prostok¹ta</param>
		public bool AddRectangle(string name, RbcrPoint lowerleft, RbcrPoint upperright)
		{
			try
			{
				return AddEntity(name, new RbcrAcadRectangle(lowerleft, upperright));
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		/// <summary>
		/// Dodaje okrêg do obiektu pomostu betonowania
		/// </summary>
		/// <param name="point">Œrodek okrêgu</param>
		/// <param name="radius">Promieñ okrêgu</param>
		public bool AddCircle(RbcrPoint point, double radius)
		{
			return AddCircle(_nameRoot + (_nameCount++).ToString(), point, radius);
		}

		/// <summary>
		/// Dodaje okrêg do obiektu pomostu betonowania
		/// </summary>
		/// <param name="name">Nazwa obiektu wewnêtrzna</param>
		/// <param name="point">Œrodek okrêgu</param>
		/// <param name="radius">Promieñ okrêgu</param>
		public bool AddCircle(string name, RbcrPoint point, double radius)
		{
			try
			{
				return AddEntity(name, new RbcrAcadCircle(point, radius));
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		/// <summary>
		/// Dodaje marker do obiektu pomostu betonowania
		/// </summary>
		/// <param name="points">Punkty linii œrodkowej</param>
		/// <param name="length">D³ugoœæ markera</param>
		public bool AddCutMark(RbcrPointArray points, double length)
		{
			return AddCutMark(_nameRoot + (_nameCount++).ToString(), points, length);
		}

		/// <summary>
		/// Dodaje marker do obiektu pomostu betonowania
		/// </summary>
		/// <param name="name">Nazwa obiektu wewnêtrzna</param>
		/// <param name="points">Punkty linii œrodkowej</param>
		/// <param name="length">D³ugoœæ markera</param>
		public bool AddCutMark(string name, RbcrPointArray points, double length)
		{
			try
			{
				return AddEntity(name, new RbcrAcadCutMark(points, length));
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		bool AddEntity(string name, RbcrEntity entity)
		{
			try
			{
				// An explicit name may clash with an automatic OBJECT_n name. The later add then
				// fails with KeyIsUsed.
				if (_entities.ContainsKey(name))
				{
					RbcrError.Code = ERbcrErrorCode.KeyIsUsed;
					return false;
				}

				// Area and Color are copied when the entity is added. Changing them on the
				// formwork afterwards does not reach entities already added.
				entity.Area = Area;
				entity.Color = Color;
				_entities.Add(name, entity);
				return true;
			}
			catch { return false; }
			
		}

		/// <summary>
		/// Zwraca geometriê z obiektu pomostu betonowania.
		/// </summary>
		/// <param name="name">Nazwa geometrii</param>
		/// <param name="ent">Geometria obiektu</param>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public bool GetEntity(string name, out RbcrEntity ent)
		{
			ent = null;

			if (name == null)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			if (_entities == null)
				return false;

			if (_entities.ContainsKey(name))
			{
				ent = _entities[name];
				return true;
			}
			return false;
		}

		/// <summary>
		/// Zwraca geometriê z obiektu pomostu betonowania.
		/// </summary>
		/// <param name="idx">Nazwa geometrii</param>
		/// <param name="ent">Geometria obiektu</param>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public bool GetEntity(int idx, out RbcrEntity ent)
		{
			ent = null;

			if (idx < 0)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			if (_entities == null)
				return false;

			// The index follows the sorted key order, not the order of insertion. OBJECT_10 sorts
			// before OBJECT_2.
			if (idx < _entities.Count)
			{
				ent = _entities.Values[idx];
				return true;
			}

			return false;
		}
	}

	/// <summary>
	/// Kreskowanie (hatch)
	/// </summary>
	public class RbcrAcadHatch : RbcrAcadPolyline
	{
		private double _patternScale;
		private const double _hatchScale = 10;

		/// <summary>
		/// Tworzy now¹ instancjê klasy RbcrAcadHatch.
		/// </summary>
		/// <param name="outline">Obrys kreskowania.</param>
		public RbcrAcadHatch(RbcrPointArray outline) 
			: base(outline)
		{
			// The scale is taken from the unit preferences when the hatch is constructed. A later
			// change of units does not update it, but PatternScale can override it.
			_patternScale = getPatternScale();

			ObjAcad = ERbcrAcadObject.Hatch;
		}

		/// <summary>
		/// Wspó³czynnik skali wzoru wype³nienia
		/// </summary>
		public double PatternScale
		{
			get { return _patternScale; }
			set { _patternScale = value; }
		}

		double getPatternScale()
		{
			// The pattern spacing is a fixed 10 mm, or 10 in for imperial units, converted into
			// the working unit. For example, 10 mm with centimetre working units gives a scale of
			// 1.
			return (RbcrPref.Units.isImperial) ?
				RbcrConvert.FromTo(_hatchScale, ERbcrUnit.IN, RbcrPref.Units.Work) :
				RbcrConvert.FromTo(_hatchScale, ERbcrUnit.MM, RbcrPref.Units.Work);
		}

		/// <summary>
		/// Rysuje hatch
		/// </summary>
		/// <returns>True, jeœli wykonanie powiod³o siê.</returns>
		public override bool Draw()
		{
			try
			{
				if (Points == null)
				{
					RbcrError.Code = ERbcrErrorCode.ParameterNull;
					return false;
				}

				// At least three points are required, since fewer cannot enclose an area.
				if (Points.Count < 3)
				{
					RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
					return false;
				}

				IRbctDotAcadHatch hatch = ((IRbctDotAcadBlock)RbcrBaseEntity.Model).AddHatch(0, "DASH", true);

				if (hatch == null)
					return false;

				// An id of 0 means the hatch was not created in the model, so nothing is
				// registered.
				if (hatch.ObjectID == 0)
					return false;

				// Hatch zawsze musi byæ dany w ramach poly³¹czonego 
				if (new RbcrVector(Points[0], Points[Points.Count - 1]).Len > RbcrGeom.EpsylonVector)
				{
					Points.Add(Points[0]);
				}

				// The boundary polyline is a separate drawing object with the same layer, colour
				// and linetype. Only the hatch's id is stored in ObjId.
				IRbctDotAcadPolyline poly = ((IRbctDotAcadBlock)RbcrBaseEntity.Model).AddPolyline(Points.asArray());
				UpdateEntityWithParameters(poly);

				hatch.AppendOuterLoop(new IRbctDotAcadPolyline[] { poly });
				hatch.PatternScale = PatternScale;
				// A pattern angle of π/4 tilts the dash lines 45° to give the diagonal hatch.
				hatch.PatternAngle = Math.PI / 4;
				hatch.Evaluate();
				UpdateEntityWithParameters(hatch);

				this.ObjId = hatch.ObjectID;

				Finalize();

				return true;
			}
			catch (Exception ex)
			{
				throw new RbcrException(System.Reflection.MethodInfo.GetCurrentMethod(), ex, ERbcrErrorCode.CanNotDraw);
			}
		}
	}
}
