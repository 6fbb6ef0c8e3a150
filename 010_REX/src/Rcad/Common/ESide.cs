namespace Rcad.Common
{
    /// <summary>
    /// strany tělesa
    /// </summary>
    /// <example>
    /// <para><img src="Rcad.Common.ESide.gif"></para>
    /// <para>
    /// Možno použít bit operátory OR pro vyjádření více stran najednou. Např. ESide.TOP | ESide.TOP_RIGHT - horní a horní pravá strana
    /// </para>
    /// </example>
    public enum ESide
    {
        /// <summary>
        /// hodnota nenastavena
        /// </summary>
        NULL = 0,

        /// <summary>
        /// horní strana
        /// </summary>
        TOP = 1,

        /// <summary>
        /// pravá horní strana
        /// </summary>
        TOP_RIGHT =2,

        /// <summary>
        /// pravá strana
        /// </summary>
        RIGHT = 3,

        /// <summary>
        /// pravá dolní strana
        /// </summary>
        BOTTOM_RIGHT = 4,

        /// <summary>
        /// dolní strana
        /// </summary>
        BOTTOM = 5,

        /// <summary>
        /// dolní levá strana
        /// </summary>
        BOTTOM_LEFT = 6,

        /// <summary>
        /// levá strana
        /// </summary>
        LEFT = 7,

        /// <summary>
        /// levá horní strana
        /// </summary>
        TOP_LEFT = 8,
    }
}
