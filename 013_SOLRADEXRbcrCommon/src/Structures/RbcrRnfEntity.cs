using System;
using System.Collections.Generic;
using System.Reflection;
using Autodesk.SOLRADEX.Reinforcement;
using Autodesk.SOLRADEX.Common;
using CAD = SOLRADEX.RbcrCommon;
using CTY = SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// <para>Абстрактный базовый класс для объектов повторения данных REINFORCEMENT, то есть ЖБК-объектов, представляющих армирование бетонных конструкций.
	/// В основном содержит функции-конструкторы для DOT-данных в редакторе RbcrDotDbEditor.
	/// </para>
	/// </summary>
	public abstract class RbcrRnfEntity : RbcrEntity 
	{
	#region Constructors
		/// <summary>
		/// Дефолтный конструктор для класса RbcrRnfEntity.
		/// </summary>
		public RbcrRnfEntity() : base() { }
	#endregion

		/// <summary>
		/// Тип объекта армирования (eRBCR_OBJ);
		/// </summary>
		protected eRBCR_OBJ ObjRnfType;
	#region Properties
		/// <summary>
		/// <para>Тип объекта армирования</para>
		/// </summary>
		public eRBCR_OBJ RnfType
		{
			// The value is set only through the protected field ObjRnfType. The one-argument
			// CreateNewInRbcrEd and RefreshObject use it as the object type.
			get { return ObjRnfType; }
		}
	#endregion

	#region Service functions
		/// <summary>
		/// <para>Создает объект в RbcrDotDb для записи данных с использованием редактора RbcrDotDbEditor.
		/// Использует свойство RnfType (eRBCR_OBJ) текущего объекта
		/// </para>
		/// </summary>
		/// <param name="editor">Ссылка на созданный редактор, переменная для записи</param>
		/// <param name="idnum">Идентификатор созданного объекта в RbcrDotDb, переменная для записи</param>
		/// <returns><para>true - объект создан и открыт для записи</para>
		/// <para>false - невозможность создания объекта, невозможность открытия объекта для записи</para></returns>
		protected bool CreateNewInRbcrEd(out IRbcrDotDbEditor editor, out int idnum)
		{
			return CreateNewInRbcrEd(out editor, out idnum, RnfType);
		}
		
		/// <summary>
		/// <para>Создает объект в RbcrDotDb для записи данных с использованием редактора RbcrDotDbEditor
		/// </para>
		/// </summary>
		/// <param name="editor">Ссылка на созданный редактор, переменная для записи</param>
		/// <param name="idnum">Идентификатор созданного объекта в RbcrDotDb, переменная для записи</param>
		/// <param name="type">eRBCR_OBJ тип создаваемого объекта</param>
		/// <returns><para>true - объект создан и открыт для записи</para>
		/// <para>false - невозможность создания объекта, невозможность открытия объекта для записи</para></returns>
		protected bool CreateNewInRbcrEd(out IRbcrDotDbEditor editor, out int idnum, eRBCR_OBJ type)
		{
			editor = null;
			idnum = 0;

			try
			{
				// If the editor for this type cannot be set up, the method returns false before
				// anything is created, and both out values stay at their defaults.
				if ( !CAD.Main.RbcrSys.Editor.SetReinforcementEditor(type, eRBCR_EDITOR._Default, out editor) ) 
					return false;

				idnum = editor.Create();
				// An id of 0 means nothing was created. The error code is set, and the editor is
				// returned through the out value without being opened.
				if ( 0 == idnum )
				{
					CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.CanNotCreateObject;
					return false;
				}
				// The new object is opened for writing. On success the caller owns the open editor
				// and must close it.
				return editor.Open(true);
			}
			catch
			{
				// On an exception the editor is closed if it was set, and false is returned. The
				// error code is not changed here.
				if ( null != editor ) editor.Close();
				return false;
			}
		}

		/// <summary>
		/// <para>Открывает объект в RbcrDotDb для чтения или записи данных с использованием редактора RbcrDotDbEditor
		/// </para>
		/// </summary>
		/// <param name="editor">Ссылка на созданный редактор, переменная для записи</param>
		/// <param name="type">eRBCR_OBJ тип объекта</param>
		/// <param name="idnum">Идентификатор объекта в RbcrDotDb для открытия</param>
		/// <param name="write">true - объект откроется для записи, false - только для чтения</param>
		/// <returns><para>true - объект открыт</para>
		/// <para>false - невозможность открытия объекта</para></returns>
		protected bool OpenInRbcrEd(out IRbcrDotDbEditor editor, eRBCR_OBJ type, int idnum, bool write)
		{
			editor = null;
			try
			{
				if ( !CAD.Main.RbcrSys.Editor.SetReinforcementEditor(type, eRBCR_EDITOR._Default, out editor) ) 
					return false;
				// The id must be set before Open, because Open acts on the object the editor
				// currently points to.
				editor.SetId(idnum);
				return editor.Open(write);
			}
			catch
			{
				if ( null != editor ) editor.Close();
				// Any exception while setting up or opening is reported as CanNotOpenObject, and
				// the editor is closed.
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.CanNotOpenObject;
				return false;
			}
		}

		/// <summary>
		/// <para>Корректирует параметры объекта после создания и отрисовывает: передача площади Area,
		/// вызов функции Update(), установка флага "отрисован" ObjIsDrawn, вызов функции SetBoundary()
		/// </para>
		/// </summary>
		/// <returns><para>true - корректировка прошла успешно</para>
		/// <para>false - невозможность корректировки (SetBoundary)</para></returns>
		protected bool Finalize()
		{
			try
			{
				// The area is passed on before Update, so the update sees the current area. The
				// object is marked as drawn before the boundary is set, so a failed SetBoundary
				// still leaves ObjIsDrawn true.
				CAD.Main.RbcrBin.addId(this.Id, this.ObjRnfType, this.Area);
				Update();
				ObjIsDrawn = true;
				return SetBoundary();
			}
			catch
			{
				return false;
			}
		}


		/// <summary>
		/// <para>Возвращает тип объекта (свойство eRBCR_OBJ) по идентификатору объекта.
		/// Идентификатор объекта в RbcrDotDb.
		/// </para>
		/// </summary>
		/// <param name="id">Идентификатор объекта, по которому устанавливается тип объекта</param>
		/// <param name="type">Переменная для записи типа объекта</param>
		/// <returns><para>true - чтение успешно, объект существует</para>
		/// <para>false - невозможность чтения объекта (объект не существует)</para></returns>
		protected bool GetTypeFromObjId(int id, out eRBCR_OBJ type)
		{
			type = eRBCR_OBJ._default;
			try
			{
				// The type is taken from the service by id. An exception means the id cannot be
				// read, and type stays _default.
				type = CAD.Main.RbcrSys.RbcrService.ObjectType(id);
				return true;
			}
			catch
			{
				return false;
			}
		}


		/// <summary>
		/// <para>Перезагрузка объекта по его Id 
		/// </para>
		/// </summary>
		/// <returns><para>true - объект обновлен</para>
		/// <para>false - невозможность открытия объекта для записи</para></returns>
		protected bool RefreshObject()
		{
			IRbcrDotDbEditor editor = null;
			try
			{
				if ( OpenInRbcrEd(out editor, RnfType, Id, true) )
				{
					// Важен порядок функций!
					editor.RefreshObject();
					editor.RefreshEntity();
				
					editor.Close();

					return SetBoundary();
				}
				return false;
			}
			catch( System.Exception ex) 
			{
				// The editor is closed on failure, and the exception is wrapped with the current
				// error code.
				if (editor != null) editor.Close();
				
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.RbcrError.Code);
			}
		}
		#endregion

		#region ED
	#region Set
	/// <summary>
		/// <para>DOT реализация функций установки множителя видимости объекта по позиции конструирования</para>
		/// <para>DOT attributes: 521, parameter: 605 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb,</param>
		/// <param name="multiplier">arg(-1):Множитель видимости</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetPositionMultiplier(IRbcrDotData data, int multiplier)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// Argument -1 is passed as the attribute index. The same pattern is used by every
				// single-value setter below.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._521, -1);
				return pObjAtt.SetLongValue(eRBCR_PAR._605, multiplier, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функций установки идентификатора связанного стержня</para>
		/// <para>DOT attributes: attrib, parameter: 600 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb</param>
		/// <param name="attrib">arg(-1):Тип связи (BpNnn-N, BcNnn-C, BsNnn-S)</param>
		/// <param name="barid">arg(-1):Идентификатор стержня</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetHardPointer(IRbcrDotData data, eRBCR_ATT attrib, int barid)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(attrib, -1);
				// The bar id is stored as an object id, not as a plain long. ED_GetHardPointer
				// reads it back the same way.
				return pObjAtt.SetObjectIdValue(eRBCR_PAR._600, barid, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функций установки идентификатора объекта для мягкой связи</para>
		/// <para>DOT attributes: 531, parameter: 620 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb</param>
		/// <param name="barid">arg(-1):Идентификатор связанного объекта</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetSoftPointer(IRbcrDotData data, int barid)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._531, -1);
				// Unlike the hard link, the soft link id is stored as a plain long value in
				// parameter 620.
				return pObjAtt.SetLongValue(eRBCR_PAR._620, barid, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функций установки типа объекта армирования</para>
		/// <para>DOT attributes: 314, parameter: 605 arguments: 0</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb, Дотбд запись объекта</param>
		/// <param name="typenum">arg(-1):Тип объекта</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetType(IRbcrDotData data, int typenum)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// Here the type is written to the attribute at index 0, not -1.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._314, 0);
				return pObjAtt.SetLongValue(eRBCR_PAR._605, typenum, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функций установки узловых точек контура</para>
		/// <para>DOT attributes: attrib, parameter: 602 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb, </param>
		/// <param name="attrib">arg(-1):Список точек</param>
		/// <param name="pts">Массив точек контура</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetPoints(IRbcrDotData data, eRBCR_ATT attrib, CTY.RbcrPointArray pts)
		{
			// A null array returns false here without setting an error code, unlike the
			// four-argument overload.
			if( null == pts ) return false;
			return ED_SetPoints(data, attrib, pts, pts.Count);
		}
		/// <summary>
		/// <para>DOT реализация функций установки узловых точек контура</para>
		/// <para>DOT attributes: attrib, parameter: 602 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb, </param>
		/// <param name="attrib">arg(-1):Список точек</param>
		/// <param name="pts">Массив точек контура</param>
		/// <param name="num">Число точек</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetPoints(IRbcrDotData data, eRBCR_ATT attrib, CTY.RbcrPointArray pts, int num)
		{
			if (null == data || null == pts)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The attribute count is set to num, but points are written only while i is below
				// pts.Count. With num larger than the array, the extra attributes stay unfilled.
				// With num smaller, the extra points are dropped.
				bool resOK = data.SetAttributeNumber(attrib, num);
				for (int i_pt = 0; i_pt < num; ++i_pt)
				{
					if (i_pt >= pts.Count) break;
					IRbcrDotAttribute pObjAtt = data.GetAttribute(attrib, i_pt);

					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._602, pts[i_pt].asDotPoint3d(), -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функций установки параметров местной системы координат стержня</para>
		/// <para>DOT attributes: 2005, parameter: 882 arguments: -1</para>
		/// <para>DOT attributes: 2005, parameter: 883 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="origin">arg(-1):Начало координат местной СК стержня</param>
		/// <param name="vector">arg(-1):Вектор направления оси LY местной СК стержня armatur</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetBarLcs(IRbcrDotData data, CTY.RbcrPoint origin, CTY.RbcrVector vector)
		{
			if (null == data || null == origin || null  == vector)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;
				
				// The origin goes into parameter 882 and the LY direction into parameter 883, both
				// on the same 2005 attribute.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._2005, -1);
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._882, origin.asDotPoint3d(), -1);
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._883, vector.asDotPoint3d(), -1);
				return resOK;
			}
			catch(System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функций установки параметров армирования из базы стержней</para>
		/// <para>DOT attributes: 201, parameter: 808  arguments: -1</para>
		/// <para>DOT attributes: 201, parameter: 807  arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 805  arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 918 arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 806 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи DotDb</param>
		/// <param name="type">arg(-1):Описание типа арматурного стержня для базы  0-обычный, 1-хомут</param>
		/// <param name="steel">arg(-1):Название марки стали</param>
		/// <param name="diameter">arg(-1):Название диаметра или проката</param>
		/// <param name="cover">arg(-1):Фиксированное защитного слоя стержня</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetBarAttributes(IRbcrDotData data, ERbcrBar type, string steel, string diameter, double cover)
		{
			if (null == data || null == steel || null == diameter)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			// Empty steel or diameter names are rejected with ParameterZero, separately from null,
			// before the bar table is searched.
			if ("" == steel || "" == diameter)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterZero;
				return false;
			}
			try
			{
				IRbcrDotBarNormRecordData record;
				// Steel and diameter are resolved through the bar table. An unknown pair returns
				// false before anything is written to the record.
				if ( !CAD.Main.RbcrData.Bars.GetRecord(steel, diameter, out record) )
					return false;

				bool resOK = true;

				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._201, -1);
				
				// The bar kind (0 for a plain bar, 1 for a stirrup, as in the summary) and the
				// fixed cover go into attribute 201. The table values go into attribute 200 below.
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._808, (int)type, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._807, cover, -1);
				
				pObjAtt = data.GetAttribute(eRBCR_ATT._200, -1);
				
				// Parameter 805 is given both the diameter name as a string and the nominal
				// diameter as a double. Parameter 918 takes the real diameter from the same
				// record.
				resOK &= pObjAtt.SetStringValue(eRBCR_PAR._805, record.DiameterName, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._805, record.Diameter, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._918, record.DiameterReal, -1);
				resOK &= pObjAtt.SetStringValue(eRBCR_PAR._806, record.SteelName, -1);
				return resOK;
			}
			catch(System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки координат точек сегментов, защитного слоя</para>
		/// <para>DOT attributes: 515, parameter: 608 arguments: -1</para>
		/// <para>DOT attributes: 515, parameter: 609 arguments: -1</para>
		/// <para>DOT attributes: 515, parameter: 615 arguments: -1</para>
		/// <para>DOT attributes: 515, parameter: 612 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="pts">arg(-1):Коллекция точек сегментов</param>
		/// <param name="ptscrv">arg(-1):Точки кривизны в узлах, <int> - индекс, <RbcrPoint> - центр</param>
		/// <param name="cover">arg(-1):Защитный слой сегментов</param>
		/// <param name="havecover">arg(-1):Переключатели защитного слоя для каждого сегмента</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetBarSegmentsAndCovers(IRbcrDotData data, CTY.RbcrPointArray pts, SortedList<int, CTY.RbcrPoint> ptscrv, double[] cover, bool[] havecover)
		{
			if (null == data || null == pts || null == cover || null == ptscrv || null == havecover)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			// The points, covers and cover switches must all have the same length. Otherwise
			// nothing is written and the error code is set to IndexOutOfRange.
			if (pts.Count != cover.Length || cover.Length != havecover.Length)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.IndexOutOfRange;
				return false;
			}
			try
			{
				// The 515 count is reset to the point count, so an earlier, longer segment list is
				// cut down to the new one.
				bool resOK = data.SetAttributeNumber(eRBCR_ATT._515, pts.Count);
				for (int i = 0; i < pts.Count; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._515, i);
					
					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._608, pts[i].asDotPoint3d(), -1);
					// A bend center is written only for node indexes that are present in ptscrv.
					// Keys outside 0 to Count-1 are never read. The result of this write is not
					// added to resOK.
					if (ptscrv.ContainsKey(i))
					{
						pObjAtt.SetPoint3dValue(eRBCR_PAR._609, ptscrv[i].asDotPoint3d(), -1);
					}
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._615, cover[i], -1);
					// As with stirrups, parameter 612 is written with 0 only for segments whose
					// cover is switched off.
					if(!havecover[i]) resOK &= pObjAtt.SetLongValue(eRBCR_PAR._612, 0, -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки параметров защитного слоя для сегмента</para>
		/// <para>DOT attributes: 515, parameter: 614 arguments: -1</para>
		/// <para>DOT attributes: 515, parameter: 613 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="index">arg(-1):Индекс сегмента</param>
		/// <param name="cover">Защитный слой сегмента</param>
		/// <param name="have">Использовать ли защитный слой для сегмента</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetBarNodeCover(IRbcrDotData data, int index, double cover, bool have)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			if (index < 0)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.IndexOutOfRange;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._515, index);
				bool resOK = pObjAtt.SetDoubleValue(eRBCR_PAR._614, cover, -1);
				// Parameter 613 is written with 0 only when have is false. Index must already
				// exist in the 515 list, and only negative values are rejected here.
				if (!have) resOK &= pObjAtt.SetLongValue(eRBCR_PAR._613, 0, -1);
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки параметров загиба арматуры</para>
		/// <para>DOT attributes: 202, parameter: 818 arguments: -1</para>
		/// <para>DOT attributes: 202, parameter: 819 arguments: -1</para>
		/// <para>DOT attributes: 202, parameter: 820 arguments: -1</para>
		/// <para>DOT attributes: 202, parameter: 821 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="angleBeg">arg(-1):Угол загиба в начале</param>
		/// <param name="angleEnd">arg(-1):Угол загиба в конце</param>
		/// <param name="lengthBeg">arg(-1):Длина загиба в начале</param>
		/// <param name="lengthEnd">arg(-1):Длина загиба в конце</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetBarHooks(IRbcrDotData data, double angleBeg, double angleEnd, double lengthBeg, double lengthEnd)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;
				// Both angles and both lengths go into one 202 attribute, and any failed write
				// makes the result false.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._202, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._818, angleBeg, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._819, angleEnd, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._820, lengthBeg, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._821, lengthEnd, -1);
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}




	/// <summary>
		/// <para>Устанавливает точки поворота хомута REINFORCEMENT в записи dotdb с использованием массива точек контура RbcrPointArray.
		/// Функция отличается только входными параметрами.
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="pts">[IN] Массив из 3х точек контура объекта</param>
		/// <param name="cover">[IN] Защитный слой: значимо, если havecover true</param>
		/// <param name="havecover">[IN] Признак установки защитного слоя: true - устанавливать
		/// в remark передаваемых данных dotdb, false - не устанавливать в remark данных dotdb</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetStirrupRoundPoints(IRbcrDotData data, CTY.RbcrPointArray pts, double cover, bool havecover)
		{
			if (null == data || null == pts) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			// At least three points are needed, because pts[0], pts[1] and pts[2] are all read
			// below.
			if (pts.Count < 3)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.IndexOutOfRange;
				return false;				
			}
			
			try
			{
				// A round stirrup is stored as exactly one 515 attribute holding three points, so
				// the attribute count is forced to 1 before index 0 is filled. Any points past the
				// third are ignored.
				bool resOK = data.SetAttributeNumber(eRBCR_ATT._515, 1);
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._515, 0);
				
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._608, pts[0].asDotPoint3d(), -1);
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._609, pts[1].asDotPoint3d(), -1);
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._610, pts[2].asDotPoint3d(), -1);
				
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._615, cover, -1);
				// Parameter 612 is written with 0 only when the cover is switched off. When
				// havecover is true, 612 is left as it is and only the cover value 615 is written.
				if (!havecover)
					resOK &= pObjAtt.SetLongValue(eRBCR_PAR._612, 0, -1);
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки координат точек округлого хомута REINFORCEMENT, как точек, находящихся на плоскости XY, 
		/// каждая с координатой Z=0; точки располагаются на окружности с центром center и радиусом radius.
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="center">[IN] Центр окружности хомута</param>
		/// <param name="radius">[IN] Радиус окружности хомута</param>
		/// <param name="cover">[IN] Защитный слой: значимо, если havecover true</param>
		/// <param name="havecover">[IN] Признак установки защитного слоя: true - устанавливать
		/// в remark передаваемых данных dotdb, false - не устанавливать в remark данных dotdb</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetStirrupRoundPoints(IRbcrDotData data, CTY.RbcrPoint center, double radius, double cover, bool havecover)
		{
			if (null == data || null == center )
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			
			try
			{
				CTY.RbcrPointArray pts = new CTY.RbcrPointArray();
            
				// The three points lie on a circle of the given radius around center in the XY
				// plane with Z unchanged, at 90, 330 and 210 degrees. This gives three points 120
				// degrees apart. For example, with radius 1 they are (0,1), (0.866,-0.5) and
				// (-0.866,-0.5) relative to center.
				double angle = Math.PI / 2;
				pts.Add(center + new CTY.RbcrVector(radius * Math.Cos(angle), radius * Math.Sin(angle), 0.0));
            
				angle = Math.PI / 6 * 11;
				pts.Add(center + new CTY.RbcrVector(radius * Math.Cos(angle), radius * Math.Sin(angle), 0.0));
            
				angle = Math.PI + Math.PI / 6;
				pts.Add(center + new CTY.RbcrVector(radius * Math.Cos(angle), radius * Math.Sin(angle), 0.0));

				// The three-point overload writes the points, in this order, as parameters 608,
				// 609 and 610 of a single 515 attribute.
				return ED_SetStirrupRoundPoints(data, pts, cover, havecover);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки длины соединения для округлого хомута REINFORCEMENT</para>
		/// <para>DOT attributes: 202, parameter: 899 arguments: -1</para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="lap">[IN] Длина соединения хомута</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetStirrupRoundLap(IRbcrDotData data, double lap)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._202, -1);
				// The lap length shares attribute 202 with the hook values, in parameter 899.
				return pObjAtt.SetDoubleValue(eRBCR_PAR._899, lap, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	
	/// <summary>
		/// <para>DOT реализация функции установки типа округлого хомута REINFORCEMENT
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="type">[IN] Тип округлого хомута ERbcrStirrup: Round - округлый, Spring - спиралевидный/накатанный
		/// </param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetStirrupType(IRbcrDotData data, ERbcrStirrup type)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The stirrup kind is written as a number. Spring maps to 4, and every other
				// ERbcrStirrup value maps to 1.
				int stype = 1; 
				if (type == ERbcrStirrup.Spring) stype = 4;

				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._201, -1);
				return pObjAtt.SetLongValue(eRBCR_PAR._900, stype, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor число стержней - используется для вариантов, когда необходимо принудительно установить число стержней.
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="num">[IN] Число стержней, необходимое установить принудительно</param>
		///	<returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetBarCountForced(IRbcrDotData data, int num)
		{
			return ED_SetBarCountForced(data, num, 0);
		}
		/// <summary>
		/// <para>Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor число стержней для участка armatur, на который указывает данные lap - используется для вариантов, когда необходимо принудительно установить число стержней.
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="lap">[IN] Данные armatur, на соответствующий участок которого записывается значение
		/// </param>
		/// <param name="num">[IN] Число стержней, необходимое установить принудительно</param>
		///	<returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetBarCountForced(IRbcrDotData data, int num, int lap)
		{
			if (null == data) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// Math.Max clamps a negative lap index to 0, so a negative value writes to the
				// first 204 attribute instead of failing. The two-argument overload always passes
				// 0.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._204, Math.Max(0, lap));
				return pObjAtt.SetLongValue(eRBCR_PAR._809, num, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// <para>Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor длину armatur - используется для вариантов, когда необходимо принудительно установить длину.
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="length">[IN] Длина стержня
		/// </param>
		///	<returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetBarLengthForced(IRbcrDotData data, double length)
		{
			if (null == data) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._204, 0);
				// The length is cast to int before it is stored as a long value, so any fraction
				// is cut toward zero. For example, 1234.9 is stored as 1234.
				return pObjAtt.SetLongValue(eRBCR_PAR._812, (int)length, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// <para>Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor расстояние между стержнями - используется для вариантов, когда необходимо принудительно установить расстояние.
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="spacing">[IN] Расстояние между стержнями
		/// </param>
		///	<returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetBarSpacingForced(IRbcrDotData data, double spacing)
		{
			if (null == data) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._204, 0);
				// Spacing is not written on the 204 attribute itself. It goes into the nested
				// record that parameter 815 points to, which is reset to a single 222 attribute
				// before the value is written into parameter 604.
				IRbcrDotData dd = pObjAtt.GetDataPointerValue(eRBCR_PAR._815, -1);
				bool resOK = true;
				resOK &= dd.SetAttributeNumber(eRBCR_ATT._222, 1);
				pObjAtt = dd.GetAttribute(eRBCR_ATT._222, 0);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._604, spacing, -1);
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки параметров видовых зон планки свариваемых стержней</para>
		/// <para>DOT attributes: 1601, parameter: 2401  arguments: -1</para>
		/// <para>DOT attributes: 1601, parameter: 2400 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="vector">arg(-1):Вектор планки свариваемых стержней</param>
		/// <param name="zone">arg(-1):Список зон распределения</param>
		/// <param name="ptbeg">arg(-1):Начальная точка</param>
		/// <param name="pts">Получаемые точки для стержней</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetSpringViewZones(IRbcrDotData data, CTY.RbcrVector vector, RbcrDistributionZone[] zone, CTY.RbcrPoint ptbeg, out CTY.RbcrPointArray pts)
		{
			pts = null;
			
			if (null == data || null == vector || null == zone || null == ptbeg)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;
				
				resOK &= data.SetAttributeNumber(eRBCR_ATT._1601, zone.Length);

				// Unit() gives the direction only, so zone End and Space values are lengths in
				// drawing units, not multiples of the vector's own length.
				CTY.RbcrVector unit = vector.Unit();
				pts = new CTY.RbcrPointArray();
				CTY.RbcrPoint begpt = new CTY.RbcrPoint(ptbeg);

				for (int i = 0; i < zone.Length; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._1601, i);

					// As in the distribution zones, the end point is ptbeg plus the cumulative
					// zone End, so zone ends must be given in rising order from the same start
					// point.
					CTY.RbcrPoint end = ptbeg + unit * zone[i].End;
					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._2401, end.asDotPoint3d(), -1);
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._2400, zone[i].Space, -1);
					
					for (int j = 0; j < zone[i].Number; ++j)
					{
						// Unlike ED_SetDistributionZones, no begin offset is added here. The first
						// bar of each zone sits exactly on the previous zone end, and bars follow
						// every Space along the unit vector.
						pts.Add(begpt + j * zone[i].Space * unit);
					}
					// The next zone starts where this one ended. The point list grows across zones
					// in zone order.
					begpt = new CTY.RbcrPoint(end);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}



	/// <summary>
		/// <para>DOT реализация функции установки базового вектора армирования (только для plate'ов)</para>
		/// <para>DOT attributes: 509, parameter: 602 arguments: 0</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb</param>
		/// <param name="vector">arg(-1):Базовый вектор армирования</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionVector(IRbcrDotData data, CTY.RbcrVector vector)
		{
			if (null == data || null == vector)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The base vector is written to the 509 attribute at index 0.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._509, 0);
				return pObjAtt.SetPoint3dValue(eRBCR_PAR._602, vector.asDotPoint3d(), -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки защитного слоя для plate'a</para>
		/// <para>DOT attributes: 503, parameter: 604 arguments: 0, 1, 2</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="cover">arg(-1):Защитный слой</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionCover(IRbcrDotData data, double cover)
		{
			if (null == data) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;
				// The same cover is written to the three 503 attributes, 0 to 2. This method does
				// not vary the cover per attribute.
				for (int i = 0; i < 3; ++i) 
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._503, i);
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._604, cover, -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки точек линейного распределения арматуры (только для plate'ов)</para>
		/// <para>DOT attributes: 516, parameter: 602 arguments: 0, 1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="pts">arg(-1):Список точек</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionLine(IRbcrDotData data, CTY.RbcrPointArray pts)
		{
			if (null == data || null == pts) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			if (pts.Count < 2)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.IndexOutOfRange;
				return false;				
			}
			
			try
			{
				bool resOK = true;
				// Only the first two points are written, as the start and end of the distribution
				// line. Extra points are ignored, and fewer than two points are rejected above.
				for (int i = 0; i < 2; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._516, i);
					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._602, pts[i].asDotPoint3d(), -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки параметров зон распределения</para>
		/// <para>DOT attributes: 502, parameter: 602 arguments: -1</para>
		/// <para>DOT attributes: 207, parameter: 829 arguments: -1</para>
		/// <para>DOT attributes: 207, parameter: 832 arguments: -1</para>
		/// <para>DOT attributes: 207, parameter: 830 arguments: -1</para>
		/// <para>DOT attributes: 207, parameter: 834 arguments: -1</para>
		/// <para>DOT attributes: 207, parameter: 835 arguments: -1</para>
		/// <para>DOT attributes: 207, parameter: 836 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="vector">arg(-1):Вектор распределения</param>
		/// <param name="zone">arg(-1):Список зон распределения</param>
		/// <param name="ptbeg">arg(-1):Начальная точка</param>
		/// <param name="diameter">Диаметр для расчета площади распределения</param>
		/// <param name="pts">Получаемые точки для стержней</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionZones(IRbcrDotData data, CTY.RbcrVector vector, RbcrDistributionZone[] zone, CTY.RbcrPoint ptbeg, double diameter, out CTY.RbcrPointArray pts)
		{
			pts = null;
			if (null == data || null == vector || null == zone || null == ptbeg)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;

				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._502, 0);
				// The start point is stored in attribute 502 before the zones are written, so it
				// is always the reference for the cumulative zone ends.
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._602, ptbeg.asDotPoint3d(), -1);

				// The 207 count is reset to the number of zones. An empty zone array leaves no
				// zones and an empty point list.
				resOK &= data.SetAttributeNumber(eRBCR_ATT._207, zone.Length);

				CTY.RbcrVector unit = vector.Unit();

				// Площадь стержня считается как площадь круга
                double barArea = Math.PI * Math.Pow(0.5 * diameter, 2);

				pts = new CTY.RbcrPointArray();
				CTY.RbcrPoint begpt = new CTY.RbcrPoint(ptbeg);

				for (int i = 0; i < zone.Length; ++i)
				{
					pObjAtt = data.GetAttribute(eRBCR_ATT._207, i);

					// Each zone end is measured from the original start point ptbeg, not from the
					// end of the previous zone, so zone[i].End is a cumulative distance along the
					// unit vector. For example, with ptbeg at the origin, a unit vector along X
					// and zone ends of 100 and 250, the second zone ends at (250,0,0), not at
					// (350,0,0).
					CTY.RbcrPoint end = ptbeg + unit * zone[i].End;
					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._829, end.asDotPoint3d(), -1);
					resOK &= pObjAtt.SetLongValue(eRBCR_PAR._832, zone[i].Number, -1);
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._830, zone[i].Space, -1);
					// Area per unit length is barArea divided by spacing. This guard skips
					// parameter 834 when the spacing is zero or below the point tolerance, so the
					// division never runs on a zero spacing. For example, a diameter of 12 gives
					// an area of about 113.1, and a spacing of 200 gives about 0.565.
					if (zone[i].Space > CAD.Main.RbcrGeom.EpsylonPoint)
					{
						resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._834, barArea / zone[i].Space, -1);
					}
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._835, zone[i].OffsetBeg, -1);
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._836, zone[i].OffsetEnd, -1);

					for (int j = 0; j < zone[i].Number; ++j)
					{
						// Bar points of a zone start at the end of the previous zone (begpt),
						// shifted by OffsetBeg, then step by Space. For example, with begpt at
						// 100, OffsetBeg 10, Space 50 and Number 3, points fall at 110, 160 and
						// 210 along the unit vector. OffsetEnd is written to the record but is
						// never used to place points.
						pts.Add(begpt + (zone[i].OffsetBeg + j * zone[i].Space) * unit);
					}
					// Copying end into a new point makes the next zone start where this one ended.
					// Each zone is written to its own 207 attribute, while all zones add to the
					// one shared pts list.
					begpt = new CTY.RbcrPoint(end);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		
	/// <summary>
		/// <para>DOT реализация функции установки параметров видового вектора распределения (только для plate'ов)</para>
		/// <para>DOT attributes: 218, parameter: 602 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="viewvector">arg(-1):Видовой вектор распределения</param>
		/// <returns>Результат записи</returns>
		protected bool ED_SetDistributionViewVector(IRbcrDotData data, CTY.RbcrVector viewvector)
		{
			if (null == data || null == viewvector)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			// A zero view vector is rejected before anything is written, because it gives no
			// direction.
			if (viewvector == CTY.RbcrVector.Zero)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterZero;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._218, -1);
				return pObjAtt.SetPoint3dValue(eRBCR_PAR._602, viewvector.asDotPoint3d(), -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки видимости всех стержней (только для plate'ов)</para>
		/// <para>DOT attributes: 310, parameter: 605 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="num">Число стержней</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionBarsVisibleAll(IRbcrDotData data, int num)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The 310 count is set to num, and every entry is then set to Yes. A num of 0
				// leaves no entries.
				bool resOK = data.SetAttributeNumber(eRBCR_ATT._310, num);
				for (int i = 0; i < num; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._310, i);
					resOK &= pObjAtt.SetLongValue(eRBCR_PAR._605, (int)eRBCR_BOOL.Yes, -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки видимости заданных индексов стержней (только для plate'ов)</para>
		/// <para>DOT attributes: 310, parameter: 605 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="index">arg(-1):Индексы для видимости</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionBarsVisible(IRbcrDotData data, int[] index)
		{
			if (null == data || null == index)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				int num = data.GetAttributeNumber(eRBCR_ATT._310);
				bool resOK = true;
				for (int i = 0; i < num; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._310, i);
					resOK &= pObjAtt.SetLongValue(eRBCR_PAR._605, (int)eRBCR_BOOL.No, -1);
				}

				for (int i = 0; i < index.Length; ++i)
				{
					// Only indexes below the existing 310 count are made visible. This method
					// never changes the count, so the caller must have set it earlier, for example
					// through ED_SetDistributionBarsVisibleAll.
					if (index[i] < num)
					{
						IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._310, index[i]);
						resOK &= pObjAtt.SetLongValue(eRBCR_PAR._605, (int)eRBCR_BOOL.Yes, -1);
					}
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	
	/// <summary>
		/// <para>DOT реализация функции установки границы распределения (только для plate'ов)</para>
		/// <para>DOT attributes: 515, parameter: 608 arguments: -1</para>
		/// <para>DOT attributes: 515, parameter: 615 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="pts">arg(-1):Вершины границы</param>
		/// <param name="cover">arg(-1):Защитный слой для стержней</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionBorder(IRbcrDotData data, CTY.RbcrPointArray pts, double[] cover)
		{
			if (null == data || null == pts || null == cover)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			// One cover value is needed per border vertex. The count check comes before the 515
			// attribute count is changed, so a mismatch leaves the record untouched.
			if (pts.Count != cover.Length)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.IndexOutOfRange;
				return false;
			}
			try
			{
				bool resOK = data.SetAttributeNumber(eRBCR_ATT._515, pts.Count);
				for (int i = 0; i < pts.Count; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._515, i);
				
					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._608, pts[i].asDotPoint3d(), -1);
					resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._615, cover[i], -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализаци функции установки idActiveSegment - индекса активного сегмента (для сегментов с переменным шагом) (только для plate'ов)</para>
		/// <para>DOT attributes: 216, parameter: 620 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="idx">arg(-1):Массив индексов узлов для активного сегмента</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionVarSegmentIdx(IRbcrDotData data, int[] idx)
		{
			if (null == data || null == idx)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The 216 count is reset to the index count, and each index is stored as a long
				// value.
				bool resOK = data.SetAttributeNumber(eRBCR_ATT._216, idx.Length);
				for (int i = 0; i < idx.Length; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._216, i);
					resOK &= pObjAtt.SetLongValue(eRBCR_PAR._620, idx[i], -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// <para>DOT реализация функции установки точек армирования (только для plate'ов).</para>
		/// <para>DOT attributes: 516, parameter: 602 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb</param>
		/// <param name="pts">Массив точек армирования</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionPoints(IRbcrDotData data, CTY.RbcrPointArray pts)
		{
			if (null == data || null == pts) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The 516 count is reset to the point count, so the stored list matches the given
				// points exactly.
				bool resOK = data.SetAttributeNumber(eRBCR_ATT._516, pts.Count);
				for (int i = 0; i < pts.Count; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._516, i);
					resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._602, pts[i].asDotPoint3d(), -1);
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки активных для видимости индексов стержней (только для plate'ов)</para>
		/// <para>DOT attributes: 310, parameter: 605 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb</param>
		/// <param name="number">Число установленных значений стержней</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionPointsActive(IRbcrDotData data, int number)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// Passing null for the index array makes every one of the first number entries
				// visible.
				return ED_SetDistributionPointsActive(data, number, null);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки активных для видимости индексов стержней (только для plate'ов)</para>
		/// <para>DOT attributes: 310, parameter: 605 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb</param>
		/// <param name="number">Число установливаемых стержней</param>
		/// <param name="idx">Индексы установливаемых стержней (если null - активны все)</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDistributionPointsActive(IRbcrDotData data, int number, int[] idx)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				int num = data.GetAttributeNumber(eRBCR_ATT._310);
				bool resOK = true;
				IRbcrDotAttribute pObjAtt = null;
				for (int i = 0; i < num; ++i)
				{
					pObjAtt = data.GetAttribute(eRBCR_ATT._310, i);
					resOK &= pObjAtt.SetLongValue(eRBCR_PAR._605, (int)eRBCR_BOOL.No, -1);
				}

				// The old 310 entries are first set to No. The count is then reset to number, so
				// entries beyond the new count are dropped and any new entries start from whatever
				// default the record gives them, before the chosen ones are set to Yes.
				resOK &= data.SetAttributeNumber(eRBCR_ATT._310, number);
				if (null == idx)
				{
					for (int i = 0; i < number; ++i)
					{
						pObjAtt = data.GetAttribute(eRBCR_ATT._310, i);
						resOK &= pObjAtt.SetLongValue(eRBCR_PAR._605, (int)eRBCR_BOOL.Yes, -1);
					}
				}
				else
				{
					for (int i = 0; i < idx.Length; ++i)
					{
						// Indexes at or above number are skipped silently. Negative indexes are
						// not filtered and go straight to GetAttribute.
						if (idx[i] < number)
						{
							pObjAtt = data.GetAttribute(eRBCR_ATT._310, idx[i]);
							resOK &= pObjAtt.SetLongValue(eRBCR_PAR._605, (int)eRBCR_BOOL.Yes, -1);
						}
					}
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>Устанавливает атрибуты и параметры armatur виртуального образца в записи dotdb с использованием редактора дотдб без текущего объекта.
		/// Данные образца берутся из базы стержней по usesteel и diameter</para>
		/// <para>DOT attributes: 200, parameter: 806 arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 805 arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 918 arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 804  arguments: -1</para>
		/// <para>DOT attributes: 200, parameter: 803  arguments: -1</para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="steel">[IN] Марка стали виртуального образца</param>
		/// <param name="diameter">[IN] Диаметр или значение периметра для проката виртуального образца: исходное значение</param>
		/// <param name="length">Расчетная длина</param>
		/// <param name="isprincipal">Стержень является основным для метода авторазмещения armatur</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDistributionVirtualBar(IRbcrDotData data, string steel, string diameter, double length, bool isprincipal)
		{
			if (null == data || null == steel || null == diameter)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotBarNormRecordData record;
				if ( !CAD.Main.RbcrData.Bars.GetRecord(steel, diameter, out record) )
					return false;

				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._200, -1);
				
				// Same bar table lookup as ED_SetBarAttributes, and it also writes the design
				// length and the principal flag as Yes or No. Unlike that method, empty names are
				// not rejected here before the lookup.
				bool resOK = pObjAtt.SetStringValue(eRBCR_PAR._806, record.SteelName, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._805, record.Diameter, -1);
				resOK &= pObjAtt.SetStringValue(eRBCR_PAR._805, record.DiameterName, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._918, record.DiameterReal, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._804, length, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._803, isprincipal ? (int)eRBCR_BOOL.Yes : (int)eRBCR_BOOL.No, -1);
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	/// <summary>
		/// <para>DOT реализации функции установки параметров объекта</para>
		/// <para>DOT attributes: 501, parameter: 601  arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetEntityDisplay(IRbcrDotData data)
		{
			return ED_SetEntityDisplay(data, "");
		}
		/// <summary>
		/// <para>DOT реализации функции установки отображаемого параметра объекта</para>
		/// <para>DOT attributes: 501, parameter: 601 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="name">arg(-1):Название объекта для отображения<list type = "definitions"><item><term>Empty string</term><description>
		/// Если пустое, то будет установлено значение из данных (инициализированной) поля InstanceName</description></item></list><para></para></param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetEntityDisplay(IRbcrDotData data, string name)
		{
			if (null == data || null == name)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// An empty name is replaced by the string read from attribute 518, parameter 601.
				// So the one-argument overload copies that stored value into the display name in
				// attribute 501.
				if ("" == name)
				{
					IRbcrDotAttribute obj = data.GetAttribute(eRBCR_ATT._518, -1);
					name = obj.GetStringValue(eRBCR_PAR._601, -1);
				}
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._501, -1);
				return pObjAtt.SetStringValue(eRBCR_PAR._601, name, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


		/// <summary>
		/// <para>DOT реализация функции установки точки вставки таблицы</para>
		/// <para>DOT attributes: 122, parameter: 602 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные RbcrDotDb записи объекта</param>
		/// <param name="pt">arg(-1):Точка вставки</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetTableInsertPoint(IRbcrDotData data, CTY.RbcrPoint pt)
		{
			if (null == data || null == pt)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._122, -1);
				return pObjAtt.SetPoint3dValue(eRBCR_PAR._602, pt.asDotPoint3d(), -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки диапазона номеров объектов на таблице - все объекты</para>
		/// <para>DOT attributes: 124, parameter: 175 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные RbcrDotDb записи объекта</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetTableRangeAll(IRbcrDotData data)
		{
			return SetTableRange(data, "");
		}
		/// <summary>
		/// <para>DOT реализация функции установки диапазона номеров объектов на таблице - первый и последний</para>
		/// <para>DOT attributes: 124, parameter: 175 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные RbcrDotDb записи объекта</param>
		/// <param name="first">Номер первого объекта</param>
		/// <param name="last">Номер последнего объекта</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetTableRange(IRbcrDotData data, int first, int last)
		{
			// The range is written as the text first-last. For example, 3 and 12 give 3-12. The
			// order of first and last is not checked.
			return SetTableRange(data, first.ToString() + "-" + last.ToString());
		}

		/// <summary>
		/// DOT реализация функции установки диапазона (индексов или "-").
		/// </summary>
		/// <param name="data">Данные armatur записи объекта</param>
		/// <param name="s">Установленный диапазон</param>
		/// <returns>Результат</returns>
		private bool SetTableRange(IRbcrDotData data, string s)
		{
			if (null == data || null == s)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// An empty range string writes nothing and still returns true. ED_SetTableRangeAll
				// relies on this and leaves the record's range as it is.
				if (s.Length > 0)
				{
					IRbcrDotAttribute obj = data.GetAttribute(eRBCR_ATT._124, -1);
					// The result of this write is not checked. The method returns true whenever no
					// exception is thrown.
					obj.SetStringValue(eRBCR_PAR._175, s, -1);
				}
				return true;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>DOT реализация функции установки идентификаторов объектов для таблицы</para>
		/// <para>DOT attributes: 125, parameter: 620 arguments: -1</para>
		/// </summary>
		/// <param name="data">Данные RbcrDotDb записи объекта</param>
		/// <param name="ids">arg(-1):Идентификаторы объектов</param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetTableIdCollection(IRbcrDotData data, int[] ids)
		{
			if (null == data || null == ids)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;
				// The 125 count is changed only when ids is not empty. An empty array leaves the
				// existing entries and their count as they are.
				if (ids.Length > 0)
				{
					resOK &= data.SetAttributeNumber(eRBCR_ATT._125, ids.Length);
				}
				for (int i = 0; i < ids.Length; ++i)
				{
					// Zero ids are skipped, so the entry at that position keeps whatever value it
					// had before.
					if (ids[i] != 0)
					{
						IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._125, i);
						resOK &= pObjAtt.SetLongValue(eRBCR_PAR._620, ids[i], -1);
					}
				}
				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// <para>Устанавливает или сбрасывает признак использования описания объекта
		/// </para>
		/// </summary>
		/// <param name="data">Данные для записи RbcrDotDb</param>
		/// <param name="havedescription">Признак использования предоставляемого описания объекта: true - описание будет создаваться, false - описание не будет автоматически создаваться
		/// </param>
		/// <returns>Результат операции</returns>
		protected bool ED_SetDescription(IRbcrDotData data, bool havedescription)
		{
			if ( null == data ) 
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._315, -1);
				return pObjAtt.SetLongValue(eRBCR_PAR._605, havedescription 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>Устанавливает в dotdb параметры описания segment armatur в соответствии с с desc. 
		/// Сущность desc создается перед вызовом и НЕ удаляется после вызова этой функции.  
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb</param>
		/// <param name="desc">[IN] Параметры описания</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionData(IRbcrDotData data, RbcrRnfDescriptionData desc)
		{
			if (null == data || null == desc)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;

				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._300, 0);

				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1223, desc.HavePosition 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1213, desc.Position, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1214, desc.PositionCount 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1215, desc.HaveNumber 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				// The number and spacing text are written only when they are positive. Otherwise
				// the stored text is left unchanged, while the Have flags are always written.
				if (desc.Number > 0)
					resOK &= pObjAtt.SetStringValue(eRBCR_PAR._1216, desc.Number.ToString(), -1);

				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1219, desc.HaveSpacing 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				if (desc.Spacing > 0.0)
				{
					// Spacing is rounded to the spacing precision set in the preferences before it
					// is turned into text. For example, with a precision of 1, 152.36 is written
					// as 152.4.
					double sp = Math.Round(desc.Spacing, CAD.Main.RbcrPref.UnitsPrec.Spacing);
					// ToString uses the current culture, so the decimal separator in the stored
					// text follows the machine settings.
					resOK &= pObjAtt.SetStringValue(eRBCR_PAR._1220, sp.ToString(), -1);
				}
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1230, desc.HaveComment 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				// A null comment leaves the stored comment unchanged. An empty string overwrites
				// it.
				if (null != desc.Comment)
					resOK &= pObjAtt.SetStringValue(eRBCR_PAR._1231, desc.Comment, -1);
				
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1217, desc.HaveDiameter 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1218, desc.HaveLength 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1222, desc.HaveSteel 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1221, desc.HaveShape 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);

				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	/// <summary>
		/// <para>Устанавливает в RbcrDotDb параметры типового относительного размещения описания segment armatur
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="placement">[IN] Тип относительного положения описания: определения смотри в ERbcrDescPlacement: 
		/// TopCenter - горизонтально по ЦЕНТРУ ОБЪЕКТА, НАД ОБЪЕКТОМ
		/// CenterRight - горизонтально СПРАВА ОТ ОБЪЕКТА, ВЕРТИКАЛЬНО - ПО ЦЕНТРУ
		/// BottomCenter - горизонтально по ЦЕНТРУ ОБЪЕКТА, ПОД ОБЪЕКТОМ
		/// CenterLeft - горизонтально СЛЕВА ОТ ОБЪЕКТА, ВЕРТИКАЛЬНО - ПО ЦЕНТРУ
		/// Corner - горизонтально справа, вертикально на уровне верхней части описания
		/// Free - свободное размещение относительно объекта
		/// </param>
		/// <param name="angle">[IN] Угол размещения описания, определяет расстояние до объекта: от 3 до 180 градусов: может быть приведен к допустимому диапазону (3 37 53 63 74 90 111 127 143 180)
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionTabletPosition(IRbcrDotData data, int placement, double angle)
		{
			return ED_SetDescriptionTablet(data, placement, angle, -1);
		}
		/// <summary>
		/// <para>Устанавливает в RbcrDotDb параметры типового относительного размещения описания объекта, для которого установлены множественные описания - например, для определенного диапазона armatur
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="placement">[IN] Тип относительного положения описания: определения смотри в ERbcrDescPlacement
		/// TopCenter - горизонтально по ЦЕНТРУ ОБЪЕКТА, НАД ОБЪЕКТОМ
		/// CenterRight - горизонтально СПРАВА ОТ ОБЪЕКТА, ВЕРТИКАЛЬНО - ПО ЦЕНТРУ
		/// BottomCenter - горизонтально по ЦЕНТРУ ОБЪЕКТА, ПОД ОБЪЕКТОМ
		/// CenterLeft - горизонтально СЛЕВА ОТ ОБЪЕКТА, ВЕРТИКАЛЬНО - ПО ЦЕНТРУ
		/// Corner - горизонтально справа, вертикально на уровне верхней части описания
		/// Free - свободное размещение относительно объекта
		///</param>
		/// <param name="angle">[IN] Угол размещения описания, определяет расстояние до объекта: от 3 до 180 градусов: может быть приведен к допустимому диапазону (3 37 53 63 74 90 111 127 143 180)
		///</param>
		/// <param name="idx">[IN] Индекс armatur, для которого устанавливается описание. Если -1 - устанавливается общий признак для всех описаний аналогично вызову без этого параметра.
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionTablet(IRbcrDotData data, int placement, double angle, int idx)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK = true;
				
				// An idx of -1 is passed straight through to GetAttribute. The summary describes
				// this as the shared setting for all descriptions.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._309, idx);
				
				resOK &= pObjAtt.SetLongValue(eRBCR_PAR._1234, placement, -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._1235, angle, -1);

				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

   
	/// <summary>
		/// <para>Устанавливает свободное относительное размещение описания segment полей armatur в RbcrDotDb. 
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="pt">[IN] Точки начала координат описания: смещение относительно стандартного размещения для armatur: х - вправо y - вверх z - в сторону смотрящего ([0,0,0] - нет смещения). end = ptCenter + pt
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionTablet(IRbcrDotData data, CTY.RbcrPoint pt)
		{
			if (null == data || null == pt)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The free offset is written to the 308 attribute at index 0. Its summary gives
				// [0,0,0] as no offset.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._308, 0);
				return pObjAtt.SetPoint3dValue(eRBCR_PAR._602, pt.asDotPoint3d(), -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}


	/// <summary>
		/// <para>Устанавливает относительное охватывающее размещение описания segment полей armatur в RbcrDotDb. 
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="pt">[IN] Точки охвата описаний - определяет диапазон: точка начала координат описания ptBeg, точка ptEnd = ptCenter + ptoffset, где ptCenter - svойства объекта
		///</param>
		/// <param name="angle">[IN] Угол размещения описания, определяет расстояние до объекта: от 3 до 180 градусов: может быть приведен к допустимому диапазону (3 37 53 63 74 90 111 127 143 180)
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionPoint(IRbcrDotData data, CTY.RbcrPoint pt, double angle)
		{
			if (null == data || null == pt)
			{
                CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				bool resOK =  true;
				// The point and angle share one 301 attribute, and the angle goes into parameter
				// 1236.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._301, -1);
				
				resOK &= pObjAtt.SetPoint3dValue(eRBCR_PAR._602, pt.asDotPoint3d(), -1);
				resOK &= pObjAtt.SetDoubleValue(eRBCR_PAR._1236, angle, -1);

				return resOK;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	/// <summary>
		/// <para>DOT реализации функции установки описания в зависимости от сегментов armatur
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="byseg">[IN] Детализация описания объекта: true - описание для каждого сегмента armatur, false - одно описание для всех armatur
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionBySegment(IRbcrDotData data, bool byseg)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// Only true is written. A false byseg returns true and leaves any earlier Yes in
				// the record.
				if (byseg)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._318, -1);
					return pObjAtt.SetLongValue(eRBCR_PAR._1234, (int)eRBCR_BOOL.Yes, -1);
				}
				return true;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor признак трасировки armatur внутренней примыкающей арматурой: только для armatur.
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="trace">[IN] Признак включения: признак использования трассировки внутренней примыкающей арматуры true - Yes, false - No
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionBarTrace(IRbcrDotData data, bool trace)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				// The trace flag is written to the 330 attribute at index 0, as Yes or No.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._330, 0);
				return pObjAtt.SetLongValue(eRBCR_PAR._605, trace 
					? (int)eRBCR_BOOL.Yes 
					: (int)eRBCR_BOOL.No, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	/// <summary>
		/// <para>Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor относительное размещение таблички параметров armatur линейного распределения
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="orientation">[IN] Относительное размещение описания: по отношению к линии распределению: Left - левое, Right - правое, Down - нижнее, Up - верхнее и center - по середние линии
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionLineOrientation(IRbcrDotData data, ERbcrRnfDescriptionPosition orientation)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._517, 0);
				// The placement is stored as the numeric value of the enum.
				return pObjAtt.SetLongValue(eRBCR_PAR._1246, (int)orientation, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

	/// <summary>
		/// <para>Устанавливает в RbcrDotDb для записи данных data с использованием RbcrDotDbEditor признак включения armatur в условные соединения 
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="lap">[IN] Признак условного соединения armatur: количество участков armatur, объединяемых в одно сечение
		///0 - выключить; >1 - соединять в сечеии
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_SetDescriptionLapBar(IRbcrDotData data, int lap)
		{
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			// A negative lap count is rejected. Zero is allowed and, per the summary, switches lap
			// joining off.
			if (lap < 0)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterZero;
				return false;				
			}
			try
			{
				// The lap count is stored as it is, in parameter 605 of attribute 533.
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._533, -1);
				return pObjAtt.SetLongValue(eRBCR_PAR._605, lap, -1);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotSetValue);
			}
		}

		/// <summary>
		/// <para>DOT реализация функции получения данных о том, использован глобальный вывод номеров объектов, или нет
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="isglobal">[OUT] результирующее значение: true - yes, false - by object
		///</param>
		/// <returns>true - глобальный вывод, false - по объекту или ошибка
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_GetTableIsGlobal(IRbcrDotData data, out bool isglobal)
		{
			isglobal = false;
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._124, -1);
				int res = pObjAtt.GetLongValue(eRBCR_PAR._176, -1);
				isglobal = ((int)eRBCR_BOOL.Yes == res);
				// The return value repeats the flag, so false means either by object or a failed
				// read. The two cannot be told apart here.
				return isglobal;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotGetValue);
			}
		}

	/// <summary>
		/// <para>DOT реализация функции получения идентификатора связанного стержня
		/// </para>
		/// </summary>
		/// <param name="data">Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="attribute">Атрибут Bp, Bc, Bs, указывающий на тип связи</param>
		/// <param name="barid">[OUT] Идентификатор стержня
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_GetHardPointer(IRbcrDotData data, eRBCR_ATT attribute, out int barid)
		{
			barid = 0;
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute pObjAtt = data.GetAttribute(attribute, -1);
				barid = pObjAtt.GetObjectIdValue(eRBCR_PAR._600, -1);
				// A zero id counts as no linked bar and returns false. The out value is still set
				// to 0.
				return (0 != barid);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotGetValue);
			}
		}

		/// <summary>
		/// <para>DOT реализация функции получения числа точек контура
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="num">[OUT] Число точек
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_GetDistributionPointsCount(IRbcrDotData data, out int num)
		{
			num = 0;
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				IRbcrDotAttribute attmas = data.GetAttribute(eRBCR_ATT._612, -1);
				IRbcrDotData masdata = attmas.GetDataPointerValue(eRBCR_PAR._1233, -1);
				num = masdata.GetAttributeNumber(eRBCR_ATT._608);
				// The count is read from the nested record that parameter 1233 of attribute 612
				// points to. A count of zero returns false.
				return (0 != num);
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotGetValue);
			}
		}

	/// <summary>
		/// <para>DOT реализация функции получения точек контура
		/// </para>
		/// </summary>
		/// <param name="data">[IN] Данные записи RbcrDotDb с установленным полем Id</param>
		/// <param name="pta">[OUT] Список точек
		///</param>
		/// <returns>Результат операции: true - ok, false - error
		///</returns>
		/// <exception cref="T:RbcrException" />
		protected bool ED_GetDistributionPoints(IRbcrDotData data, out CTY.RbcrPointArray pta)
		{
			pta = null;
			if (null == data)
			{
				CAD.Main.RbcrError.Code = CAD.Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			try
			{
				int num = data.GetAttributeNumber(eRBCR_ATT._516);
				pta = new CTY.RbcrPointArray();
				// Points are read back from the 516 list in stored order. An empty list gives an
				// empty array and true, not null.
				for (int i = 0; i < num; ++i)
				{
					IRbcrDotAttribute pObjAtt = data.GetAttribute(eRBCR_ATT._516, i);
					pta.Add(new CTY.RbcrPoint(pObjAtt.GetPoint3dValue(eRBCR_PAR._602, -1)));
				}
				return true;
			}
			catch (System.Exception ex)
			{
				throw new CAD.Main.RbcrException(MethodBase.GetCurrentMethod(), ex, CAD.Main.ERbcrErrorCode.CanNotGetValue);
			}
		}




        #endregion
        #endregion
	}
}
