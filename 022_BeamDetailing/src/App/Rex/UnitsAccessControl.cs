namespace App.RexUnits // not App.Rex: the Visual Basic part (016) reads App.Rex as its REX namespace
{
    internal class UnitsAccessControl : REX.Common.IREXExtensionAccessUnitsControl
	{
		#region Вложенные типы, поля, конструкторы

		private AccessUnitsExtensions.AccessUnitsExtension unitsControl;

		private Autodesk.REX.Common.REXUnitsDisplayTypes displayType;

		// Параметр - ссылка на Основной компонент Единицы Измерения
		public UnitsAccessControl(AccessUnitsExtensions.AccessUnitsExtension UnitsControl)
		{
			unitsControl = UnitsControl;
		}

		static UnitsAccessControl()
		{
		}
		#endregion

		#region Инициализация компонентов

		/// <summary>
		/// Always reports success, since no unit controls are registered yet.
		/// </summary>
		public bool Setup()
		{
			bool result = true;
			return result;
		}
		#endregion

		#region Методы

		/// <summary>
		/// Refresh does no work of its own; it reruns Setup, so any unit control registration added
		/// there is repeated on every update.
		/// </summary>
		public void Update()
		{
			Setup();
		}
		#endregion
	}
}
