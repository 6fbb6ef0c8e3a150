/*
 * Implements the REX synchronization module for Robot: the host hands in the Robot application
 * object, and LoadRefModel fills a ReferenceModel from it through ModelLoader.
 * SetApplicationObject must be called first, because LoadRefModel and UpdateRefModel return false
 * when no application is stored. Link storage, document activation and object support return fixed
 * values. The constructor hooks assembly resolution for the whole AppDomain so dependent
 * assemblies can be located through REXAssemblies.
 */
using System;
using System.Windows.Forms;
using System.Reflection;

namespace REX.ModelSynch.Rsa
{
    using Autodesk.REX.Common;
    
    using RobotOM;
    using System.Windows.Forms;

    using Main;

    public class SynchronizationModule : ISynchronizationModule
    {
        #region member variables

        private object m_application = null;
        private object m_commandData = null;

        #endregion member variables

        #region constructors
        public SynchronizationModule()
        {
            m_application = null;
            m_commandData = null;

			// Each constructed module adds its own subscription to the process-wide
			// AssemblyResolve event.
			AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(OnAssemblyResolve);
        }

        #endregion constructors

        #region member functions

		private Assembly OnAssemblyResolve(object sender, ResolveEventArgs args)
		{
            return REXAssemblies.Resolve(sender, args, App.Constants.AssemblySearchPaths.GetServiceIdentifier(), Assembly.GetExecutingAssembly());
		}

		public void SetApplicationObject(object app, object cd, object rc)
		{
			m_application = app;
			m_commandData = cd;
			RobotApplication robotApp = m_application as RobotApplication;

		}

		public void SetSynchronizationMode(
		  EnumSynchronizationMode SynMode
		)
		{
            // just ignore the synchronization mode
		}

		/// <summary>
		/// Always reports zero links; the setter assigns only its own parameter, so nothing is
		/// stored.
		/// </summary>
		public int LinkCount
		{
			get
			{
				return 0;
			}
			set
			{
				value = 0;
			}
		}

		public bool LoadLink(int idx, ref ISynchronizationLink link)
		{
			return false;
		}

		public bool SaveLink(int idx, ISynchronizationLink link)
		{
			return false;
		}

		public bool Close()
		{
			return true;
		}

		public bool LoadRefModel(
		  ref ReferenceModel RefModel,
		  ISynchronizationProgress SynchProgress,
		  EnumSynchAppType otherAppType
		)
		{
			// The cast throws InvalidCastException if the stored object is not a RobotApplication,
			// while a null application passes the cast and makes the method return false.
			RobotApplication a = (RobotApplication)m_application;
			if (a == null)
				return false;

            Main.RsaErrorStatus rsaErrorStatus = new Main.RsaErrorStatus();

			try
			{
                bool v = true;

                // The three steps run in this order, and &= does not short-circuit, so Synchronize
                // and CloseConverter still run after an earlier step fails; any failure makes v
                // false.
                App.Synchronization.ModelLoader actualizer = new App.Synchronization.ModelLoader(ref rsaErrorStatus, ref a, ref RefModel);
                v &= actualizer.LoadLevels();
                v &= actualizer.Synchronize(SynchProgress);
                v &= actualizer.CloseConverter();

                if (!v) 
                    rsaErrorStatus.AddError(Main.RsaErrorStatus.ErrorCodes.ActualizerError);

                return v;
			}
            catch (Exception e)
            {
                rsaErrorStatus.AddError(e);
            }
            finally 
            {
                // The finally block runs after a normal return and after a caught exception alike,
                // so any flag set by the loader or here is shown to the user in a message box.
                if (!(rsaErrorStatus.GetCurrentErrorStatus() == RsaErrorStatus.ErrorCodes.NoError))
                {
                    System.Windows.Forms.MessageBox.Show("RsaErrorStatus: " + rsaErrorStatus.GetCurrentErrorStatus());
                }
            }
			// Reached only when an exception was caught.
			return false;
		}

        public bool UpdateRefModel(
		  ref ReferenceModel model,
		  ISynchronizationProgress SynchProgress
		)
		{
			// Returns true whenever an application is set, without changing the model.
			RobotApplication a = (RobotApplication)m_application;
			if (a != null)
            {
                return true;
            }

			return false;
		}

		public bool ActivateUserDocument(string FilePath)
		{
			return false;
		}

		public bool ObjectsAllowed()
		{
			return false;
		}

		#endregion member functions
	}
}
