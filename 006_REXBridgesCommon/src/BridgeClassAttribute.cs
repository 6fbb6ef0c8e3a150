/*
 * Assembly-level attribute naming the bridge class. Its constructor rejects a null type, or one
 * not assignable to BBridge, through BException helpers before storing it.
 */
using System;

using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common
{
   [AttributeUsage(AttributeTargets.Assembly, Inherited = false)]
   [System.Runtime.InteropServices.ComVisible(true)]
   public sealed class BridgeClassAttribute : Attribute
   {
      public BridgeClassAttribute(Type bridgeClassType)
      {
         if (bridgeClassType == null)
            BException.ThrowArgumentNullException(BException.ArgumentName.BridgeClassType);
         if (!typeof (BBridge).IsAssignableFrom(bridgeClassType))
            BException.ThrowInvalidCastException(BException.ArgumentName.BridgeClassType, bridgeClassType,
               typeof (BBridge));
         _bridgeClassType = bridgeClassType;
      }

      public Type BridgeClassType
      {
         get { return _bridgeClassType; }
      }

      private Type _bridgeClassType;
   }
}
