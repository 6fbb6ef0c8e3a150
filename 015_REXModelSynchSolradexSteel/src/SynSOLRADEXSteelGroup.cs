/*
 * Holds a group's name and the drawing object ids of its members; count is the length of that
 * list.
 */
using System.Collections.Generic;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelGroup
    {
        public string m_name;
        public List<long> membersArr = new List<long>();

        public int count
        {
            get
            {
                return this.membersArr.Count;
            }
        }
    } 
}
