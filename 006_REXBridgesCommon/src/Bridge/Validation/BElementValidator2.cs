/*
 * Holds an ordered list of validation delegates for a single element or a single bridge. Validate
 * runs them in order and returns the sum of the error counts they report. Static Compare helpers
 * check two values against a comparison type, using a tolerance that depends on the unit. On
 * failure they add a formatted message to a BElementMessages collection and return 1; otherwise
 * they return 0.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using System.Collections.Generic;
using System.ComponentModel;

using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge.Validation
{
   public class BElementValidator2
   {
      /// <summary>
      /// Each constructor sets only one of _element and _bridge, leaving the other null.
      /// </summary>
      private List<BElementValidationFunctionDelegate> _validationFunctions;
      private BElement _element;
      private BBridge _bridge;

      #region Implementation

      public BElementValidator2(BElement element)
      {
         _validationFunctions = new List<BElementValidationFunctionDelegate>();
         _element = element;
      }

      public BElementValidator2(BBridge bridge)
      {
         _validationFunctions = new List<BElementValidationFunctionDelegate>();
         _bridge = bridge;
      }

      /// <summary>
      /// Each delegate is passed _element, so in bridge mode every delegate receives a null element
      /// and must reach the bridge some other way.
      /// </summary>
      public int Validate(BElementMessages errorMessages)
      {
         string elementName = _element == null ? _bridge.Name : _element.Name;
         int validationErrors = 0;
         foreach (var function in _validationFunctions)
         {
            validationErrors += function(_element, errorMessages);
         }
         return validationErrors;
      }

      public void AddValidationFunction(BElementValidationFunctionDelegate function)
      {
         _validationFunctions.Add(function);
         // The new delegate sits at the end of the list, so its index is Count - 1.
         OnValidationRulesChanged(ListChangedType.ItemAdded, _validationFunctions.Count - 1);
      }

      public void RemoveValidationRule(BElementValidationFunctionDelegate function)
      {
         // The index is taken before removal. A delegate not in the list gives -1 and Remove
         // leaves the list unchanged, and with duplicates only the first match is removed.
         int index = _validationFunctions.IndexOf(function);
         _validationFunctions.Remove(function);
         OnValidationRulesChanged(ListChangedType.ItemDeleted, index);
      }


      public void ClearValidationRules()
      {
         _validationFunctions.Clear();
         OnValidationRulesChanged(ListChangedType.Reset, -1);
      }

      private void OnValidationRulesChanged(ListChangedType type, int index)
      {
      }

      public BElement Element
      {
         get { return _element; }
      }

      public BBridge Bridge
      {
         get { return _bridge; }
      }
      #endregion

      #region helpers

      /// <summary>
      /// A null label falls back to that parameter's Text. Both values are compared and formatted
      /// in param1's unit type, and the message is filed under the element argument.
      /// </summary>
      public static int Compare(BElement element, IBParameter param1, IBParameter param2,
         BParameterComparisonType comparisonType, string param1Text, string param2Text,
         string commentText, BElementMessages errorMessages)
      {
         int validationErrors = 0;

         if (param1Text == null)
            param1Text = param1.Text;

         if (param2Text == null)
            param2Text = param2.Text;

         string error;
         bool result = CompareInternal(element.Extension, param1.Value, param2.Value, comparisonType, param1Text, param2Text, out error, param1.UnitType);
         if (!result)
         {
            validationErrors++;
            error += commentText;
            errorMessages.Add(element, error);
         }

         return validationErrors;
      }

      /// <summary>
      /// Only param1's label can fall back to its Text, since a raw param2 has none. The extension
      /// and the element the message is filed under both come from param1.
      /// </summary>
      public static int Compare(BElement element, IBParameter param1, double param2,
      BParameterComparisonType comparisonType, string param1Text, string param2Text,
      string commentText, BElementMessages errorMessages)
      {
         int validationErrors = 0;

         if (param1Text == null)
            param1Text = param1.Text;

         string error;
         bool result = CompareInternal(param1.Extension, param1.Value, param2, comparisonType, param1Text, param2Text, out error, param1.UnitType);
         if (!result)
         {
            validationErrors++;
            error += commentText;
            errorMessages.Add(param1.Element, error);
         }

         return validationErrors;
      }

      /// <summary>
      /// Compares two raw values in an explicitly given unit type, with the caller supplying both
      /// labels.
      /// </summary>
      public static int Compare(BElement element, double value1, double value2,
            BParameterComparisonType comparisonType, string displayTextForParam1, string displayTextForParam2,
            BType<IBUnit> unitType, string commentText, BElementMessages errorMessages)
      {
         int validationErrors = 0;
         string error;
         bool result = CompareInternal(element.Extension, value1, value2, comparisonType, displayTextForParam1, displayTextForParam2, out error, unitType);
         if (!result)
         {
            validationErrors++;
            error += commentText;
            errorMessages.Add(element, error);
         }

         return validationErrors;
      }

      /// <summary>
      /// The tolerance comes from UnitsBridge.GetPrecision for the unit type, and every test goes
      /// through BComparer with it. A BComparer.Compare result of 0 fails GreaterThan and LessThan
      /// but passes GreaterThanOrEqual and LessThanOrEqual.
      /// </summary>
      protected static bool CompareInternal(BExtension ext, double value1, double value2,
                                         BParameterComparisonType comparisonType,
                                         string value1Text, string value2Text,
                                         out string comparisonText,
                                         BType<IBUnit> unitType)
      {
         bool result = true;
         comparisonText = "";
         double precision = ext.UnitsBridge.GetPrecision(unitType);
         switch (comparisonType)
         {
            case BParameterComparisonType.Equal:
               if (!BComparer.Equals(value1, value2, precision))
               {
                  result = false;
                  comparisonText = Strings.Validation.SHOULD_BE_EQUAL_TO;
               }
               break;

            case BParameterComparisonType.NotEqual:
               if (BComparer.Equals(value1, value2, precision))
               {
                  result = false;
                  comparisonText = Strings.Validation.SHOULD_BE_DIFFERENT_FROM;
               }
               break;

            case BParameterComparisonType.GreaterThan:
               if (BComparer.Compare(value1, value2, precision) <= 0)
               {
                  result = false;
                  comparisonText = Strings.Validation.SHOULD_BE_GREATER_THAN;
               }
               break;

            case BParameterComparisonType.GreaterThanOrEqual:
               if (BComparer.Compare(value1, value2, precision) < 0)
               {
                  result = false;
                  comparisonText = Strings.Validation.SHOULD_BE_GREATER_THAN_OR_EQAL;
               }
               break;

            case BParameterComparisonType.LessThan:
               if (BComparer.Compare(value1, value2, precision) >= 0)
               {
                  result = false;
                  comparisonText = Strings.Validation.SHOULD_BE_LESS_THAN;
               }
               break;

            case BParameterComparisonType.LessThanOrEqual:
               if (BComparer.Compare(value1, value2, precision) > 0)
               {
                  result = false;
                  comparisonText = Strings.Validation.SHOULD_BE_LESS_THAN_OR_EQUAL;
               }
               break;

            // An unrecognised comparison type is treated as passing.
            default:
               break;
         }
         if (!result)
         {
            // The resource string is filled with four arguments: the first label, the first
            // formatted value, the second label and the second formatted value. A period is
            // appended, and the Compare overloads then append commentText after it.
            string formatedText = string.Format(comparisonText,
                  value1Text, ext.UnitsBridge.Format(value1, unitType),
                  value2Text, ext.UnitsBridge.Format(value2, unitType));
            comparisonText = formatedText + ".";
         }
         return result;
      }
      #endregion
   }
}
