/*
 * Carries two public diameter lists, each created empty and open to direct modification.
 */
using System.Collections.Generic;

namespace REX.API.Reinforcement.Design
{
	public class DesignSettings
	{
		public List<double> RSTdiams = new List<double>();

		public List<double> ROBOTdiams = new List<double>();
	}
}
