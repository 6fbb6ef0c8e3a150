using System.ComponentModel;
using ExtensionAccessor;


namespace ExtensionControls
{
    /// <summary>
    /// Base of the settings panels of the end-plate joint: binds the generic connection panel to
    /// this module's extension and data, as 003's ConnectionEditorControl does for the column base.
    /// </summary>
    class ExtensionControlBase : REX.Common.Steel.Connections.ControlSteelConnection< SteelConnectionExtension, REX.DSteelConnB2CEP.Data >
    {
        #region Fields

        private IContainer components;

        #endregion

        public ExtensionControlBase( REX.Common.REXExtension Ext )
            : base( Ext )
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Parameterless constructor, as used by the forms designer, passes a null extension.
        /// </summary>
        public ExtensionControlBase()
            : this( null )
        {
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing && ( this.components != null ) )
            {
                this.components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }

        #endregion
    }
}
