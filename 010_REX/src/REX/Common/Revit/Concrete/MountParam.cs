using System;
using System.IO;

namespace REX.Common.Revit.Concrete
{
	/// <summary>
	/// Содержит информацию о семействе-закладной детали
	/// </summary>
	public class MountingPart
	{
		/// <summary>
		/// Имя семейства
		/// </summary>
		public string FamilyName;

		/// <summary>
		/// Имя типоразмера семейства
		/// </summary>
		public string TypeName;

		/// <summary>
		/// Грань, к которой прилегает семейство
		/// </summary>
		public Common.Revit.Geometry.REXFaceType FaceType;

		/// <summary>
		/// Координата по оси x
		/// </summary>
		public double X;

		/// <summary>
		/// Координата по оси y
		/// </summary>
		public double Y;

		/// <summary>
		/// Угол поворота
		/// </summary>
		public double Angle;

		/// <summary>
		/// Параметры семейства
		/// </summary>
		public System.Collections.Generic.List<MountParam> InstanceParams;

		/// <summary>
		/// Конструктор по умолчанию
		/// </summary>
		public MountingPart()
		{
			// Defaults are written out here so that Save never meets a null name, which
			// BinaryWriter.Write(string) rejects.
			FamilyName = string.Empty;
			TypeName = string.Empty;
			FaceType = Common.Revit.Geometry.REXFaceType.TOP;
			X = 0;
			Y = 0;
			Angle = 0;
			InstanceParams = new System.Collections.Generic.List<MountParam>();
		}

		/// <summary>
		/// Сохранение параметров в поток
		/// </summary>
		/// <param name="Data">Поток для сохранения</param>
		public void Save(ref BinaryWriter Data)
		{
			Data.Write(FamilyName);
			Data.Write(TypeName);
			Data.Write((int)FaceType);
			Data.Write(X);
			Data.Write(Y);
			Data.Write(Angle);
			Data.Write(InstanceParams.Count);
			foreach (MountParam mp in InstanceParams)
				mp.Save(ref Data);
		}

		/// <summary>
		/// Инициализация из потока
		/// </summary>
		/// <param name="Data">Поток для загрузки</param>
		public void Load(ref BinaryReader Data)
		{
			this.FamilyName = Data.ReadString();
			this.TypeName = Data.ReadString();
			this.FaceType = (Common.Revit.Geometry.REXFaceType)Data.ReadInt32();
			X = Data.ReadDouble();
			Y = Data.ReadDouble();
			Angle = Data.ReadDouble();
			// Load makes a new parameter list, so earlier contents are replaced rather than added
			// to.
			int cnt = Data.ReadInt32();
			InstanceParams = new System.Collections.Generic.List<MountParam>();
			for (int i = 0; i < cnt; ++i)
			{
				MountParam mp = new MountParam();
				mp.Load(ref Data);
				InstanceParams.Add(mp);
			}
		}
	}


	/// <summary>
	/// Параметры экземпляра семейства
	/// </summary>
	public class MountParam
	{
		/// <summary>
		/// Конструктор по умолчанию
        /// </summary>
        public MountParam()
        {
            this.Clear();
        }

		/// <summary>
		/// Конструктор с указанием параметров
		/// </summary>
		/// <param name="name">Имя параметра</param>
		/// <param name="valueType">Тип значения</param>
        /// <param name="paramGroup">Группа параметров</param>
        /// <param name="value">Значение</param>
        public MountParam(string name, eStorageType valueType, eParameterGroup paramGroup, object value)
		{
			this.Name = name;
			this.ValueType = valueType;
			this.ParamGroup = paramGroup;
			this.Value = value;
		}

		/// <summary>
		/// Конструктор копирования
		/// </summary>
		/// <param name="param">Параметр экземпляр семейства</param>
		public MountParam(MountParam param)
		{
			this.Name = param.Name;
			this.ValueType = param.ValueType;
			// Value is copied by reference, so a mutable value object ends up shared between the
			// two parameters.
			this.Value = param.Value;
			this.ParamGroup = param.ParamGroup;
		}

		/// <summary>
		/// Имя элемента
		/// </summary>
		public string Name { get; set; }

		/// <summary>
		/// Тип элемента
		/// </summary>
		public eStorageType ValueType { get; set; }

		/// <summary>
		/// Значение
		/// </summary>
		public object Value { get; set; }

		/// <summary>
		/// Группа параметров
		/// </summary>
		public eParameterGroup ParamGroup { get; set; }

		/// <summary>
		/// Очистка класса
		/// </summary>
		public void Clear()
		{
			this.Name = string.Empty;
            this.ValueType = eStorageType.None;
            this.ParamGroup = eParameterGroup.Invalid;
			this.Value = null;
		}

		/// <summary>
		/// Сохранение параметров в поток
		/// </summary>
		/// <param name="data">Поток для сохранения</param>
		public void Save(ref BinaryWriter data)
		{
			data.Write(this.Name);
			data.Write((int)this.ValueType);
            data.Write((int)this.ParamGroup);
			switch (this.ValueType)
			{
                case eStorageType.None:
                case eStorageType.String:
					// Convert.ToString turns a null Value into an empty string, so a cleared
					// parameter still writes a valid value.
					data.Write(System.Convert.ToString(this.Value));
					break;
                case eStorageType.Integer:
                case eStorageType.ElementId:
					// Convert.ToInt32 throws if Value cannot be converted, and the name and type
					// are already written by then.
					data.Write(System.Convert.ToInt32(this.Value));
					break;
                case eStorageType.Double:
					data.Write(System.Convert.ToDouble(this.Value));
					break;
			}
		}

		/// <summary>
		/// Инициализация из потока
		/// </summary>
		/// <param name="data">Поток для загрузки</param>
		public void Load(ref BinaryReader data)
		{
			this.Name = data.ReadString();
            this.ValueType = (eStorageType)data.ReadInt32();
            this.ParamGroup = (eParameterGroup)data.ReadInt32();
			switch (this.ValueType)
			{
                case eStorageType.None:
                case eStorageType.String:
					// After loading, a None parameter holds a string, even when it was null before
					// saving.
					this.Value = data.ReadString();
					break;
                case eStorageType.Integer:
                case eStorageType.ElementId:
					this.Value = data.ReadInt32();
					break;
                case eStorageType.Double:
					this.Value = data.ReadDouble();
					break;
			}
		}
	}
}
