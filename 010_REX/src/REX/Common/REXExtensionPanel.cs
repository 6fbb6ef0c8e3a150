/*
 * Hosts a WinForms panel that exposes the owning extension, its application, context, product type
 * and run context, and can show one child control in step with another control. SetControl either
 * adds the child at once or, in one-instance mode, stores the child and a main control and
 * subscribes to the main control's VisibleChanged and ParentChanged events. Each of those events
 * calls ShowControl, which adds the child while the main control is visible and clears the panel
 * once it is hidden.
 */
using System;
using Autodesk.REX.Controls.CREXToolbox;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;
using System.ComponentModel;
using Autodesk.REX.Common;

namespace REX.Common
{
    public class REXExtensionPanel : Panel, IREXThisExtension
    {
        /// <summary>
        /// Child shown only while m_control_main is visible; both fields are set only by SetControl
        /// in one-instance mode.
        /// </summary>
        private Control m_control;
        private Control m_control_main;
        private REXExtension m_Extension;

        /// <summary>
        /// Parameterless constructor leaves ThisExtension null, so every accessor below returns
        /// null, Unknown or None until the property is set.
        /// </summary>
        public REXExtensionPanel()
        {
        }

        public REXExtensionPanel(REXExtension Ext)
        {
            m_Extension = Ext;
        }
        [Browsable(false)]
        public REXExtension ThisExtension
        {
            get
            {
                return m_Extension;
            }
            set
            {
                m_Extension = value;
            }
        }
        [Browsable(false)]
        public REXApplication ThisApplication
        {
            get
            {
                if (m_Extension != null)
                    return m_Extension.ThisApplication;
                else
                    return null;
            }
        }
        [Browsable(false)]
        public REXContext ThisContext
        {
            get
            {
                // Goes through ThisApplication.Context2, so it relies on the extension having an
                // application.
                if (m_Extension != null)
                    return m_Extension.ThisApplication.Context2;
                else
                    return null;
            }
        }
        public REXInterfaceType ThisProduct
        {
            get
            {
                if (ThisContext != null)
                    return ThisContext.Product.Type;
                else
                    return REXInterfaceType.Unknown;
            }
        }
        public REXExtensionContext.REXStandardRunContext ThisRunContext
        {
            get
            {
                if (ThisExtension != null)
                    return ThisExtension.ExtensionContext.Control.StandardRunContext;
                else
                    return REXExtensionContext.REXStandardRunContext.None;
            }
        }


        /// <summary>
        /// When OneInstance is false the control is added straight away and no events are wired;
        /// when it is true nothing is added until the main control fires one of the two events.
        /// Each call with true adds another pair of handlers.
        /// </summary>
        public void SetControl(Control control, Control controlMain, bool OneInstance)
        {
            if (OneInstance == true)
            {
                m_control = control;
                m_control_main = controlMain;

                m_control_main.VisibleChanged += new EventHandler(m_control_main_VisibleChanged);
                m_control_main.ParentChanged += new EventHandler(m_control_main_ParentChanged);
            }
            else
                Controls.Add(control);
        }

        void m_control_main_ParentChanged(object sender, EventArgs e)
        {
            ShowControl();
        }

        void m_control_main_VisibleChanged(object sender, EventArgs e)
        {
           ShowControl();
        }
        /// <summary>
        /// Layout is suspended around the add or clear so the panel lays out once; nothing happens
        /// if either control has already been disposed.
        /// </summary>
        private void ShowControl()
        {
            SuspendLayout();
            if (m_control_main.IsDisposed == false && m_control.IsDisposed == false)
            {
                if (m_control_main.Visible)
                {
                    if (Controls.Contains(m_control) == false)
                        Controls.Add(m_control);
                }
                else
                {
                    // Clear removes every child of the panel, not only m_control.
                    if (Controls.Contains(m_control))
                        Controls.Clear();
                }
            }
            ResumeLayout();
        }
    }
}
