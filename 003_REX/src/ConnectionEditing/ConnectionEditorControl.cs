/*
 * Windows Forms editor control for the column base connection, built on the shared steel
 * connection control with the column base extension and its data type. The parameterless
 * constructor passes a null extension, and Dispose frees the designer's component container.
 */
using System.ComponentModel;
using ColumnBaseJoint;


namespace ConnectionEditing
{
    class ConnectionEditorControl : REX.Common.Steel.Connections.ControlSteelConnection< ColumnBaseExtension, REX.DSteelConnColumnB.Data >
    {
        #region Fields

        private IContainer components;

        #endregion

        public ConnectionEditorControl( REX.Common.REXExtension Ext )
            : base( Ext )
        {
            this.InitializeComponent();
        }

        public ConnectionEditorControl()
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
