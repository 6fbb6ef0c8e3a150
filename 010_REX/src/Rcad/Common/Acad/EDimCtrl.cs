namespace Rcad.Common.Acad
{
	/// <summary>
	/// Definuje chování kótovacího bodu k předchozímu řádku nápisu
	/// nebo k předchozí kótě
	/// </summary>
	public enum EDimCtrl
	{
		/// <summary>
		/// Nový kótovací bod je zadán na novém řádku pod všemi body.
		/// Nemá žádný vliv na bod zadaný v SOLRADEX  (je to post proces).
		/// </summary>
		NEWLINE = 1,


		/// <summary>
		/// Nový kótovací bod se zadá na konec řádka vpravo.
		/// Používá se pro zkrácení zápisu např.: "2,23 | 3,23 | 2,55".
		/// Když je za znakem oddělovače "jeden space" je použit Space, jinak newline.
		/// </summary>
		SPACE = 2

	}
}
