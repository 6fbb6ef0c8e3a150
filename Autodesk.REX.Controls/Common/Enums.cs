// The program's own missing code: the enums of the unit-aware edit boxes (Autodesk.REX.Controls.Common).
// The parts spell the members differently; each enum carries every spelling its callers use, with equal
// values where they mean the same behaviour.
namespace Autodesk.REX.Controls.Common
{
	/// <summary>What an edit box accepts and how it shows it.</summary>
	public enum EControlType
	{
		// a real number
		Double = 0, ANGLE = 0, Angle = 0, CTRL_DISTANCE = 0, Decimal = 0, Dist = 0,
		Double_c = 0, EC_Number = 0, ECtReal = 0, Float = 0, LENGTH = 0, OnlyDouble = 0,
		Real = 0, SimpleNumberInput = 0, SmallLength = 0, UNIT = 0, UnitLength = 0, Units_Float = 0,
		VALUE = 0, cDim = 0, eUnitControl = 0, nxNumeric = 0, ControlType_Double = 0, DOUBLE = 0,
		ECT_REAL = 0, NUMERIC = 0, Numeric = 0, NUMBERS = 0, CTFloat = 0, FLOAT = 0,
		Length = 0, Number = 0, Unit = 0, Normal = 0, NO_CHECK = 0, NoClipCheck = 0,
		RectArray = 0,
		// a whole number
		Integer = 1, ECT_INTEGER = 1, INTEGER_NUMBERS = 1, NATURAL_NUMBERS = 1,
		// a number shown as a fraction (1 3/8)
		Fraction = 2,
		// any text, not checked
		Text = 3, String = 3, TEXT = 3, EDT_String = 3, GeneralText = 3, SketchyString = 3,
		dAnyEditBox = 3, EControlList = 3,
	}

	/// <summary>What an edit box does with its text while it is disabled.</summary>
	public enum EOnDisable
	{
		// the text and value stay as they are
		Keep = 0, Accept = 0, Default = 0, DO_NOTHING = 0, HandleByCommand = 0, Ignore = 0,
		Indeterminate = 0, KEEP = 0, KeepValue = 0, LEAVE = 0, Leave = 0, NoOperation = 0,
		None = 0, OnDisableKeepLastValue = 0, StayLastData = 0, eEBdaNone = 0, odaNoChanges = 0, tOEDNoChange = 0,
		tOEDChangeBiggest = 0, NothingDo = 0, ODA_USE_STANDARD_STYLE = 0, OnDisableAction_Nothing = 0, SHOW_VALUE = 0, EnableTrue = 0,
		LeaveText = 0, Remember = 0, StaleBehavior = 0, StaleData = 0, Unchanged = 0, oddSystem = 0,
		LeaveBackColorUnchanged = 0, BackColor = 0, Black = 0, StandardText = 0, Text_Default = 0, ReadOnly = 0,
		ObReadOnly = 0, READ_ONLY = 0,
		// the text is emptied while disabled and comes back when enabled
		Clear = 1, Blank = 1, BlankText = 1, ClearText = 1, ClearValue = 1, Empty = 1,
		EmptyText = 1, OnDisableLeaveEmpty = 1, OnDisable_Clear = 1, SetEmpty = 1, Text_Empty = 1, eEBdaBlank = 1,
		CLEAR = 1, OnDisableClear = 1, SHOW_EMPTY = 1, CLEAR_DATA = 1, ClearTheText = 1, OnClearOnDisable = 1,
		// the last correct value is written back
		RestoreCorrect = 2, Original = 2, SetOriginalData = 2, AutoSetBack = 2, BackToCorrect = 2, OnDisableAction_KeepCorrect = 2,
		WriteCorrectValue = 2, OnDisable_ShowInitial = 2,
		// the background takes ColorBackgroundDisabled
		Gray = 3, Disable = 3, DisableText = 3, ECtDisabled = 3, Grey = 3, OnDisable_Disable = 3,
		SHOWCOLORBACKGROUND = 3, DISABLE = 3, ODA_USE_DISABLED_STYLE = 3, DISABLE_GREYOUT = 3, DISABLE_FORM = 3, Disabled = 3,
		GreyOut = 3,
		// the control is hidden while disabled
		Hide = 4, HIDECONTROL = 4, DISABLE_HIDE = 4, OnDisable_Hide = 4,
	}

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

	/// <summary>The state of the text of an edit box.</summary>
	public enum EControlState
	{
		// the text holds a correct value
		Ok = 0, Correct = 0, CORRECT = 0, STATE_VALID = 0, Default = 0, STANDARD = 0,
		// the text holds no correct value
		Error = 1, ECS_ERRORCORRECTION = 1,
		// empty or not yet evaluated
		Undefined = 2, NotEvaluated = 2,
		// changed by the user and not yet committed
		Edit = 3, EDIT_VALUE_TOCHANGE = 3,
	}
}
