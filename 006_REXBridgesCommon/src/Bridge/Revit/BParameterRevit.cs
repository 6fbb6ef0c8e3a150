/*
 * Takes a snapshot of one Revit parameter: its name, read-only flag, instance flag, a unit type
 * derived from its storage and parameter type, and a numeric value converted from interface units
 * through UnitsBridge.FromInterface. One constructor reads the value from a placed-element
 * Parameter. The other takes a FamilyParameter plus a value supplied by the caller. Instances sort
 * by name through IComparable.
 */
using System;

using Autodesk.Revit.DB;

using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Bridge.Revit
{
   public class BParameterRevit : IComparable
   {
      private string _groupName;
      /// <summary>
      /// Both constructors set this to true and it is readonly, so IsEmpty is always false for
      /// instances built here.
      /// </summary>
      private readonly bool _hasValue;
      private readonly bool _isReadOnly;
      private readonly bool _isInstance;
      private readonly string _name;
      private readonly BUnitType _unitType;
      private readonly double _value;

      public BParameterRevit(Parameter parameter, BExtension extension, bool isInstance)
      {
         GroupName = null;
         _hasValue = true;
         _isInstance = isInstance;
         _isReadOnly = parameter.IsReadOnly;
         _name = parameter.Definition.Name;
         // Integer storage maps to Number and is read as an integer. Double storage is mapped by
         // ParameterType, and any type not listed becomes Text. Every other storage kind becomes
         // Text with a value of 0.
         if (parameter.StorageType == StorageType.Integer)
         {
            _unitType = BUnitType.Number;
            _value = parameter.AsInteger();
         }
         else if (parameter.StorageType == StorageType.Double)
         {
            switch (parameter.Definition.ParameterType)
            {
               case ParameterType.Angle:
                  _unitType = BUnitType.Angle;
                  break;

               case ParameterType.Integer:
                  _unitType = BUnitType.Number;
                  break;

               case ParameterType.Length:
                  _unitType = BUnitType.Length;
                  break;

               case ParameterType.Number:
                  _unitType = BUnitType.Number;
                  break;

               default:
                  _unitType = BUnitType.Text;
                  break;
            }
            _value = parameter.AsDouble();
         }
         else
         {
            _unitType = BUnitType.Text;
            _value = 0.0;
         }
         // The conversion runs for every branch, including Text with its value of 0.
         _value = extension.UnitsBridge.FromInterface(_value, _unitType);
      }

      /// <summary>
      /// The value comes from the caller rather than from the parameter, and it is still passed
      /// through FromInterface below, so it must be given in interface units.
      /// </summary>
      public BParameterRevit(FamilyParameter parameter, double value, BExtension extension)
      {
         GroupName = null;
         _hasValue = true;
         _isInstance = parameter.IsInstance;
         _isReadOnly = parameter.IsReadOnly;
         _name = parameter.Definition.Name;
         _value = value;
         if (parameter.StorageType == StorageType.Integer)
            _unitType = BUnitType.Number;
         else if (parameter.StorageType == StorageType.Double)
         {
            switch (parameter.Definition.ParameterType)
            {
               case ParameterType.Angle:
                  _unitType = BUnitType.Angle;
                  break;

               case ParameterType.Integer:
                  _unitType = BUnitType.Number;
                  break;

               case ParameterType.Length:
                  _unitType = BUnitType.Length;
                  break;

               case ParameterType.Number:
                  _unitType = BUnitType.Number;
                  break;

               default:
                  _unitType = BUnitType.Text;
                  break;
            }
         }
         else
            _unitType = BUnitType.Text;
         _value = extension.UnitsBridge.FromInterface(_value, _unitType);
      }

      public string GroupName
      {
         get
         {
            return _groupName;
         }
         set
         {
            _groupName = value;
         }
      }

      public bool IsEmpty
      {
         get
         {
            return !_hasValue;
         }
      }

      public bool IsInstance
      {
         get
         {
            return _isInstance;
         }
      }

      public bool IsReadOnly
      {
         get
         {
            return _isReadOnly;
         }
      }

      public string Name
      {
         get
         {
            return _name;
         }
      }

      public BUnitType UnitType
      {
         get
         {
            return _unitType;
         }
      }

      public double Value
      {
         get
         {
            return _value;
         }
      }

      public override string ToString()
      {
         // With group "Deck", name "Width" and value 3.5 this gives "Deck: Width - 3.5". With a
         // null or empty group it gives "Width - 3.5".
         string s = !string.IsNullOrEmpty(GroupName) ? GroupName + ": " : string.Empty;
         s = s + Name + " - " + Value;
         return s;
      }

      #region IComparable Members

      /// <summary>
      /// Orders by Name alone, using culture-sensitive string comparison. A null or
      /// non-BParameterRevit argument returns 0, which ranks it equal.
      /// </summary>
      public virtual int CompareTo(object obj)
      {
         int ret = 0;
         BParameterRevit parAsDB = obj as BParameterRevit;
         if (parAsDB != null)
            ret = Name.CompareTo(parAsDB.Name);
         return ret;
      }
      #endregion
   }
}
