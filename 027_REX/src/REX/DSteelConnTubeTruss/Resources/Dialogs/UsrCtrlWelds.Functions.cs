/*
 * Gives the welds control the same SetLayout, SetDialog and SetData entry points as the plate
 * control; each has an empty body, so calls leave the weld boxes and data unchanged.
 */
namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using REX.Common.Engine.Controls;
    using Autodesk.REX.Controls;
    using Autodesk.REX.Controls.Common;
    using static REX.Common.REXUnits;  
    using REX.DSteelConnTubeTruss.Resources.Strings;
    using REX.DSteelConnTubeTruss.Resources.Other;

    public partial class UsrCtrlWelds : REX.Common.REXExtensionControl
    {
        public void SetLayout()
        {
        }

        public void SetDialog()
        {
        }

        public void SetData()
        {            
        }        
    }
}
