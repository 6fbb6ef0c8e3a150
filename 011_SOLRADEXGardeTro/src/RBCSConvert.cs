/*
 * Converts between strings, doubles and booleans; failed parses give 0 or false.
 */
namespace SOLRADEX.GardeTro
{
    public class RbcsConvert
    {
        public double ToDouble(string value)
        {
            double result;
            // TryParse sets result to 0 on failure, so unparsable or null text yields 0 instead of
            // an exception.
            double.TryParse(value, out result);
            return result;
        }
        public double ToDouble(bool value)
        {
            if (value == true)
                return -1.0;
            else  
                return 0.0;
        }
        public bool ToBoolean(string value)
        {
            bool result;
            bool.TryParse(value, out result);
            return result;
        }
        public bool ToBoolean(double value)
        {
            if (value == 0)
                return false;
            else
                return true;                
        }
        public string ToString(double value)
        {
            return value.ToString();
        }
        public string ToString(bool value)
        {
            return value.ToString();
        }
    }
}
