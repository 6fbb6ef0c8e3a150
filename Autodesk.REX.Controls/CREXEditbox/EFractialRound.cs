// The program's own missing code: the rounding enum of the CREXEditbox edit box
// (Autodesk.REX.Controls.CREXEditbox.EFractialRound), the same members and values as
// Autodesk.REX.Controls.Common.EFractialRound.
namespace Autodesk.REX.Controls.CREXEditbox
{
	/// <summary>The fraction a value shown as a fraction is rounded to (the value is the denominator; 0: none).</summary>
	public enum EFractialRound
	{
		// no rounding to a fraction: the rounding increment applies
		None = 0, ALLFRACTIONAL = 0, ALLOW_ALL = 0, Auto = 0, Correct = 0, ECrFracPlain = 0,
		Exact = 0, Fract_0 = 0, Full = 0, INone = 0, NONE = 0, NoFractialRound = 0,
		Normal = 0, Nothing = 0, Precision = 0, Rational = 0, Round = 0, RoundDecimal = 0,
		RoundNo = 0, RoundToDecimal = 0, SomeShort = 0, Standard = 0, Undocked = 0, eroundNone = 0,
		none = 0, tNoFractions = 0, ERM_DECIMAL_PLACES = 0, FractialRound_None = 0, ROUND_NOTHING = 0, Decimal = 0,
		ROUND = 0, Special = 0, Unset = 0, frNone = 0,
		// to 1/2
		Half = 2, FR_2 = 2,
		// to 1/8
		Eighth = 8, To8 = 8,
		// to 1/16
		Sixteenth = 16, Inch16 = 16,
		// to 1/64
		SixtyFourth = 64, OCTAL_1_64 = 64, FR_64 = 64,
		// to 1/128
		OneHundredTwentyEighth = 128, EFR_1_128_Inch = 128,
	}
}
