// The program's own missing code: the contract between a unit-aware control and the display format
// manager (REX.Common.REXDFM), with the user validation delegates (Autodesk.REX.Controls.Common).
// The control holds its value in display units; the manager converts to and from base units.
using System;
using System.Collections.Generic;

namespace Autodesk.REX.Controls.Common
{
	/// <summary>Checks a value in display units; false refuses it.</summary>
	public delegate bool UserValidation(double value, IUnitObject unitObject);

	/// <summary>Checks the values of a complex entry in display units; false refuses them.</summary>
	public delegate bool UserValidationComplex(List<double> values, IUnitObject unitObject);

	/// <summary>Checks the text of a text entry; false refuses it.</summary>
	public delegate bool UserTextValidation(string text, IUnitObject unitObject);

	/// <summary>A control that shows a value in display units.</summary>
	public interface IUnitObject
	{
		object Tag { get; set; }
		string Text { get; set; }
		bool Enabled { get; set; }
		EControlType DataType { get; set; }
		string Separator { get; set; }
		bool EngineeringFormat { get; set; }
		double RoundingIncrement { get; set; }
		string UnitSymbol { get; set; }
		bool Complex { get; set; }
		double RangeMin { get; set; }
		double RangeMax { get; set; }
		bool RangeMinCheck { get; set; }
		bool RangeMaxCheck { get; set; }

		string GetUniqueName();
		EControlState GetState();
		void Reset();

		double GetValue();
		void SetValue(double value);
		void SetValue(string value);
		List<double> GetComplexDoubleValue();
		void SetComplexValue(List<double> values);

		void SetUserValidation(UserValidation function);
		void SetUserValidationComplex(UserValidationComplex function);

		void AddTextChangedHandler(EventHandler handler);
		void AddLostFocusHandler(EventHandler handler);
		void AddEnabledChangedHandler(EventHandler handler);
	}

	/// <summary>A unit object that can check a value without taking it.</summary>
	public interface IUnitObject2 : IUnitObject
	{
		bool ValidateValue(double value);
	}

	/// <summary>A unit object that can check its current text.</summary>
	public interface IUnitObject3 : IUnitObject2
	{
		bool ValidateControl(string text);
	}
}
