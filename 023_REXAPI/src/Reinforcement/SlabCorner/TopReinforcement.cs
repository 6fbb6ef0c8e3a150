/*
 * Wraps the list of corner entries for the top layer. The constructor always creates an empty
 * list, so Corners is non-null until a caller assigns something else.
 */
using System.Collections.Generic;

namespace REX.API.Reinforcement.SlabCorner
{
    public class TopReinforcement
    {
        #region Variables

        private List<CornerReinf> _corners;

        #endregion

        #region Constructors

        public TopReinforcement()
        {
            CreateCorners();
        }

        #endregion

        #region Properties

        /// <summary>
        /// The setter replaces the whole list and also accepts null.
        /// </summary>
        public List<CornerReinf> Corners
        {
            get { return _corners; }
            set { _corners = value; }
        }

        #endregion

        #region Methods

        private void CreateCorners()
        {
            _corners = new List<CornerReinf>();
        }

        #endregion
    }
}
