/*
 * Holds event-name strings as constants in nested abstract classes; the element control's change
 * event is "ElementChanged".
 */
namespace REX.Bridges.Common
{
    public abstract class BEventName
    {
        public abstract class Forms
        {

            public abstract class Bridge
            {

                public abstract class BElementControl
                {
                    public const string ElementChanged = "ElementChanged";
                }

               
            }
        }
    }
}
