/*
 * Holds slab-corner bottom reinforcement as a list of corner reinforcements; the constructor calls
 * the private Clear, so Corners starts as an empty list rather than null.
 */
using System.Collections.Generic;

namespace REX.API.Reinforcement.SlabCorner
{
    /// <summary>
    /// Bottom reinforcement parameters.
    /// </summary>
    public class BottomReinforcement
    {
        //============
        //  FIELDS
        //============
        /// <summary>
        /// List of corner reinforcements.
        /// </summary>
        private List<CornerReinf> m_corners;

        //==============
        //   METHODS
        //==============
        public BottomReinforcement()
        {
            Clear();
        }

        public List<CornerReinf> Corners
        {
            get { return m_corners; }
            // Replaces the list reference itself, so assigning null makes Corners return null.
            set { m_corners = value; }
        }

        private void Clear()
        {
            // Allocates a new list instead of emptying the existing one.
            m_corners = new List<CornerReinf>();
        }
        
    }
}
