namespace REX.Common.Steel.Connections
{
    /// <summary>
    /// Module names must match the names the extension loader expects, because they are passed
    /// straight to it.
    /// </summary>
    public class REXConnectionModules
    {
        /// <summary>
        /// CEP Knee
        /// </summary>
        public const string DSteelConnB2CEP = "DSteelConnB2CEP";

        /// <summary>
        /// CEP Base
        /// </summary>
        public const string DSteelConnColumnB = "DSteelConnColumnB";
    }
}
