/*
 * Holds DataOperationType, which the save and load hooks receive to tell whether data, results or
 * all are processed.
 */
namespace REX.Shared.Common
{
    public class REXSystem
    {
        public enum DataOperationType
        {
            Data = 0,
            Results = 1,
            All = 2
        }
    }
}
