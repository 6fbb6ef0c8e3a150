/*
 * Routes initialization, layout, dialog, data and query calls to hooks chosen by the host context
 * that the connection extension reports. Each public method reads the context once and calls the
 * matching hook; any context other than the three named ones goes straight to the Common hook.
 * Subclasses override whichever layer they need: the Common hooks throw NotSupportedException
 * unless overridden, except Query_Common, which returns null. For example, in Revit SetData runs
 * SetData_Revit, then SetData_CodeIndependent, then SetData_Common, so with no override it throws.
 */
using System;
using System.Windows.Forms;
using REX.Common.Revit.Steel;
using REX.Common.Steel.Connections;
using REX.API.Steel;

namespace REX.Common.Steel.Connections
{
    /// <summary>
    /// Every public entry point dispatches on the current host context; Revit and SOLRADEX route through
    /// the code-independent step, Robot goes straight to the common step.
    /// </summary>
    public class ControlSteelConnection<T_Extension, T_Data> : REXExtensionControl
    {
        public ControlSteelConnection(REXExtension Ext) : base(Ext) { }

        protected T_Extension ThisMainExtension
        {
            // Casting through object lets the unconstrained generic type be used; a mismatched
            // extension throws InvalidCastException when this is read, not at construction.
            get { return (T_Extension)(object)base.ThisExtension; }
        }
        protected REXDFM DFM { get { return ThisExtension.DFM; } }

        protected ConnectionExtension<T_Data, T_Extension> ThisConnectionExtension
        {
            // Same cast, to the connection extension that backs CurrentFactory, ThisData and the
            // context checks.
            get { return (ConnectionExtension<T_Data, T_Extension>)(object)base.ThisExtension; }
        }
        /// <summary>
        /// Factory and data are read through the extension on each access, so they follow its
        /// current state.
        /// </summary>
        protected REXConnectionBaseFactory<T_Data, T_Extension> CurrentFactory
        {
            get { return ThisConnectionExtension.CurrentFactory; }
        }
        protected T_Data ThisData
        {
            get { return ThisConnectionExtension.ThisData; }
        }
        /// <summary>
        /// Each check asks the extension again rather than caching the context.
        /// </summary>
        protected Boolean IsSOLRADEXContext
        {
            get { return (ThisConnectionExtension.GetCurrentContext() == ESteelConnectionContext.SOLRADEX); }
        }
        protected Boolean IsRevitContext
        {
            get { return (ThisConnectionExtension.GetCurrentContext() == ESteelConnectionContext.Revit); }
        }
        protected Boolean IsRobotContext
        {
            get { return (ThisConnectionExtension.GetCurrentContext() == ESteelConnectionContext.Robot); }
        }

        public void InitializeControl()
        {
            // The context is read once here, so a single call follows one route.
            switch (ThisConnectionExtension.GetCurrentContext())
            {
                case ESteelConnectionContext.Robot:
                    InitializeControl_Robot();
                    break;
                case ESteelConnectionContext.Revit:
                    InitializeControl_Revit();
                    break;
                case ESteelConnectionContext.SOLRADEX:
                    InitializeControl_SOLRADEX();
                    break;
                default:
                    InitializeControl_Common();
                    break;
            }
        }
        /// <summary>
        /// Throws unless overridden, so a subclass must override this or every narrower hook that
        /// reaches it in the contexts it supports.
        /// </summary>
        protected virtual void InitializeControl_Common()
        {
            throw new NotSupportedException();
        }
        /// <summary>
        /// Shared step for Revit and SOLRADEX; overriding it changes both while Robot still goes to
        /// Common.
        /// </summary>
        protected virtual void InitializeControl_CodeIndependent()
        {
            InitializeControl_Common();
        }
        protected virtual void InitializeControl_Robot()
        {
            InitializeControl_Common();
        }
        protected virtual void InitializeControl_Revit()
        {
            InitializeControl_CodeIndependent();
        }
        protected virtual void InitializeControl_SOLRADEX()
        {
            InitializeControl_CodeIndependent();
        }

        public void SetLayout()
        {
            switch (ThisConnectionExtension.GetCurrentContext())
            {
                case ESteelConnectionContext.Robot:
                    SetLayout_Robot();
                    break;
                case ESteelConnectionContext.Revit:
                    SetLayout_Revit();
                    break;
                case ESteelConnectionContext.SOLRADEX:
                    SetLayout_SOLRADEX();
                    break;
                default:
                    SetLayout_Common();
                    break;
            }
        }
        /// <summary>
        /// Every layout route ends here unless a narrower hook is overridden, and this default
        /// throws.
        /// </summary>
        protected virtual void SetLayout_Common()
        {
            throw new NotSupportedException();
        }
        protected virtual void SetLayout_CodeIndependent()
        {
            SetLayout_Common();
        }
        protected virtual void SetLayout_Robot()
        {
            SetLayout_Common();
        }
        protected virtual void SetLayout_Revit()
        {
            SetLayout_CodeIndependent();
        }
        protected virtual void SetLayout_SOLRADEX()
        {
            SetLayout_CodeIndependent();
        }

        public void SetDialog()
        {
            switch (ThisConnectionExtension.GetCurrentContext())
            {
                case ESteelConnectionContext.Robot:
                    SetDialog_Robot();
                    break;
                case ESteelConnectionContext.Revit:
                    SetDialog_Revit();
                    break;
                case ESteelConnectionContext.SOLRADEX:
                    SetDialog_SOLRADEX();
                    break;
                default:
                    SetDialog_Common();
                    break;
            }
        }
        /// <summary>
        /// As with layout, Robot and unknown contexts land here directly, Revit and SOLRADEX
        /// through the code-independent step.
        /// </summary>
        protected virtual void SetDialog_Common()
        {
            throw new NotSupportedException();
        }
        protected virtual void SetDialog_CodeIndependent()
        {
            SetDialog_Common();
        }
        protected virtual void SetDialog_Robot()
        {
            SetDialog_Common();
        }
        protected virtual void SetDialog_Revit()
        {
            SetDialog_CodeIndependent();
        }
        protected virtual void SetDialog_SOLRADEX()
        {
            SetDialog_CodeIndependent();
        }

        public void SetData()
        {
            switch (ThisConnectionExtension.GetCurrentContext())
            {
                case ESteelConnectionContext.Robot:
                    SetData_Robot();
                    break;
                case ESteelConnectionContext.Revit:
                    SetData_Revit();
                    break;
                case ESteelConnectionContext.SOLRADEX:
                    SetData_SOLRADEX();
                    break;
                default:
                    SetData_Common();
                    break;
            }
        }
        /// <summary>
        /// Default for data transfer throws, so a context with no override fails loudly instead of
        /// silently skipping.
        /// </summary>
        protected virtual void SetData_Common()
        {
            throw new NotSupportedException();
        }
        protected virtual void SetData_CodeIndependent()
        {
            SetData_Common();
        }
        protected virtual void SetData_Robot()
        {
            SetData_Common();
        }
        protected virtual void SetData_Revit()
        {
            SetData_CodeIndependent();
        }
        protected virtual void SetData_SOLRADEX()
        {
            SetData_CodeIndependent();
        }

        /// <summary>
        /// Returns whatever the chosen hook returns; the args array is passed down the chain as the
        /// same array, not wrapped again.
        /// </summary>
        public object Query(string query, params object[] args)
        {
            switch (ThisConnectionExtension.GetCurrentContext())
            {
                case ESteelConnectionContext.Robot:
                    return Query_Robot(query, args);
                case ESteelConnectionContext.Revit:
                    return Query_Revit(query, args);
                case ESteelConnectionContext.SOLRADEX:
                    return Query_SOLRADEX(query, args);
                default:
                    return Query_Common(query, args);
            }
        }

        /// <summary>
        /// Unlike the other Common hooks this one returns null, so an unhandled query in any
        /// context yields null rather than an exception.
        /// </summary>
        protected virtual object Query_Common(string query, params object[] args)
        {
            return null;
        }
        protected virtual object Query_CodeIndependent(string query, params object[] args)
        {
            return Query_Common(query, args);
        }
        protected virtual object Query_Robot(string query, params object[] args)
        {
            return Query_Common(query, args);
        }
        protected virtual object Query_Revit(string query, params object[] args)
        {
            return Query_CodeIndependent(query, args);
        }
        protected virtual object Query_SOLRADEX(string query, params object[] args)
        {
            return Query_CodeIndependent(query, args);
        }
    }
}
