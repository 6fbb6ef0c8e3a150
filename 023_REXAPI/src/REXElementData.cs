/*
 * Serves as the base for element data; GetShortDescription returns an empty string unless a
 * derived type overrides it.
 */
namespace REX.API
{
    public class REXElementData
    {
        #region Constructors

        public REXElementData()
        {
        }

        #endregion

        #region Methods

        public virtual string GetShortDescription()
        {
            return "";
        }

        #endregion
    }
}
