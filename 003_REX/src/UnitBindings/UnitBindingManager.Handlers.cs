namespace UnitBindings {
	internal partial class UnitBindingManager {
		/// <summary>
		/// Raised with the edit box, its index in the binding list and its text.
		/// </summary>
		public delegate void ValueChangedHandler(object sender, int index, string text);

		/// <summary>
		/// Raised with the edit box and its index in the binding list when the box loses focus.
		/// </summary>
		public delegate void ValueCommittedHandler(object sender, int index);
	}
}
