/*
 * Upper length limits in feet and in meters, assigned once by the static constructor; the fields
 * stay public and writable.
 */
namespace REX.Bridges.Common.Geometry
{
    public static class BConsts
    {
        public static double LENGTH_MAX_VALUE_FEET;

        public static double LENGTH_MAX_VALUE_METERS;

        static BConsts()
        {
            LENGTH_MAX_VALUE_FEET = 30000.00;
            LENGTH_MAX_VALUE_METERS = 91440.00;
        }
    }
}
