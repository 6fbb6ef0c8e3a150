/*
 * Pairs a bridge parameter, held as the extension parent, with a value computed for validation.
 * The parameter's names and text are read live from it, while the value is fixed at construction.
 */
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Revit
{
   public class BValidationParameterRevit : BExtensionChildObject<IBParameter>
   {
      private double _value;

      public BValidationParameterRevit(IBParameter parameter, double value)
         : base(parameter)
      {
         _value = value;
      }

      public virtual string BridgeName
      {
         get { return Parameter.BridgeName; }
      }

      public virtual string Name
      {
         get { return Parameter.Name; }
      }

      public virtual IBParameter Parameter
      {
         get { return Parent; }
      }

      public virtual string Text
      {
         get { return Parameter.Text; }
      }

      public virtual double Value
      {
         get { return _value; }
      }
   }
}
