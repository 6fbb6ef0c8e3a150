namespace REX.Bridges.Common.Resources.Dialogs
{
	using System.ComponentModel;
	using System.Windows.Forms;
	using REX.Common;
	using REX.Bridges.Common;

	using REX.Bridges.Common.Extension;

	/// <summary>
	/// <b>BExtensionForm</b> derives from the <see cref="REX.Common.REXExtensionForm">REXExtensionForm</see> component.	
	/// It is the base for <b>extension forms</b> within the <b>Bridges.NET</b> framework.
	/// BExtensionForm serves for providing a reference to an <b>owner extension</b> for any customized control,
	/// together with an error provider and a tool tip shared by the form controls.
	///	BExtensionForm derives from REXExtensionForm and implements the <see cref="REX.Bridges.Common.Extension.IBExtensionObject">IBExtensionObject</see> interface.
	/// </summary>
	public class BExtensionForm : REXExtensionForm, IBExtensionObject
	{
		/// <summary>
		/// Default constructor.
		/// </summary>
		public BExtensionForm()
		{
			InitializeComponent();
		}

		private System.ComponentModel.Container components;

		private System.Windows.Forms.ErrorProvider errorProvider;
		private System.Windows.Forms.ToolTip toolTip;

		/// <summary>
		/// Construction with an <see cref="REX.Bridges.Common.Extension.BExtension">BExtension</see> extension object.
		/// </summary>
		/// <param name="extension">Owner extension.</param>
		public BExtensionForm( BExtension extension )
			: base( extension )
		{
			// The base constructor has already run with the null extension by the time it is
			// rejected here.
			if ( extension == null )
				BException.ThrowArgumentNullException( BException.ArgumentName.Extension );
			// Both constructors must call this, or ErrorProvider, ToolTip and the container stay
			// null.
			InitializeComponent();
		}

		/// <summary>
		/// Overriden from parent.
		/// </summary>
		/// <param name="disposing">Disposing.</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Disposing the container also disposes the error provider and tool tip created in
				// it.
				ContainerCore.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// The error provider and tool tip belong to the components container, so form disposal
		/// releases them. The error icon never blinks.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.errorProvider = new System.Windows.Forms.ErrorProvider( this.components );
			this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
			this.toolTip = new System.Windows.Forms.ToolTip( this.components );
		}
		#endregion

		/// <summary>
		/// Gets the <see cref="REX.Bridges.Common.Extension.BExtension">BExtension</see> extension of the form. 
		/// </summary>
		public virtual BExtension Extension
		{
			get
			{
				// Null when the form's extension is not a BExtension. Controls that rely on
				// FindExtension then get null.
				return ThisExtension as BExtension;
			}
		}

		/// <summary>
		/// Gets the container of the form components.
		/// </summary>
		protected virtual System.ComponentModel.Container ContainerCore
		{
			get
			{
				return components;
			}
		}

		/// <summary>
		/// Gets the ErrorProvider component that tracks all the form controls for errors.
		/// </summary>
		public virtual ErrorProvider ErrorProvider
		{
			get
			{
				return errorProvider;
			}
		}

		/// <summary>
		/// Gets the ToolTip component for all form controls.
		/// </summary>
		public virtual ToolTip ToolTip
		{
			get
			{
				return toolTip;
			}
		}
	}
}
