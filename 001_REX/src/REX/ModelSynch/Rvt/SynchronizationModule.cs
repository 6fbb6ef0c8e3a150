/*
 * Adapts the synchronization module interface to Revit. It hooks assembly resolution, hands the
 * application and command data to a FamilySyncCommand, and routes model loading to that command's
 * ContentUpdater and model updating to its ElementsActualizer. SetApplicationObject has to run
 * before LoadRefModel or UpdateRefModel, since both return false while the stored application is
 * null. Exceptions in either are added to a per-call ErrorAccumulator and returned as false, and
 * the link, document and object queries give fixed answers.
 */
using System;
using System.Reflection;
using REX.ModelSynch;
using REX.ModelSynch.Model;
using ErrorReporting;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.ApplicationServices;
using App.FamilySync;
using Autodesk.REX.Common;

///////////////////////////////////////////////////////////////////////////////
// Модуль синхронизации с Revit2011
// Описывает синхронизацию конструкторского дерева с моделью Revit2011

namespace REX.ModelSynch.Rvt
{
    public class SynchronizationModule : ISynchronizationModule
    {
        private object m_genericApp;
        private object m_commandData;
        private FamilySyncCommand ModelSynchronization;
        private EnumSynchronizationMode synchMode;

        // Конструктор модуля. Подключает разрешение сборок и создаёт объект синхронизации.
        public SynchronizationModule()
        {
            m_genericApp = null;
            m_commandData = null;
            // The handler joins the process-wide AssemblyResolve event, and this class never
            // detaches it.
            AppDomain.CurrentDomain.AssemblyResolve += OnAssemblyResolve;
            ModelSynchronization = new FamilySyncCommand();
        }

        private Assembly OnAssemblyResolve(object sender, ResolveEventArgs args)
        {
            // Resolution is delegated to REXAssemblies with this build's version name and the
            // executing assembly; a null result tells the runtime this handler found nothing.
            Assembly assembly = REXAssemblies.Resolve(sender, args, Versioning.VersionInfo.GetVersionName(), Assembly.GetExecutingAssembly());
            if (assembly != null) return assembly;
            return null;
        }

        /// <summary>
        /// Устанавливается ссылка на приложение Revit и данные о комманде. Методу передается объект типа Application
        /// </summary> 
        public void SetApplicationObject(object app, object cd, object rc)
        {
            m_genericApp = app;
            m_commandData = cd;
            // When app is not a Revit Application, as yields null, and that null is still passed
            // to RunSync.
            Autodesk.Revit.ApplicationServices.Application _app = m_genericApp as Autodesk.Revit.ApplicationServices.Application;
            ModelSynchronization.RunSync(ref _app, ref m_commandData, ref rc);
        }

        public void SetSynchronizationMode(EnumSynchronizationMode SynMode)
        {
            // Only LoadRefModel reads this; UpdateRefModel does not use the mode.
            synchMode = SynMode;
        }

        //--Реализация интерфейса ISynchronizationModule ............................................
        public int LinkCount
        {
            get
            {
                return 0;
            }
            set
            {
                // Assigning to value discards it, so the setter has no effect and LinkCount stays
                // 0.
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

        // Загрузка данных по элементам из Revit2011 и заполнение ими классов конструкторского дерева.
        public bool LoadRefModel(ref ReferenceModel model, ISynchronizationProgress SynchProgress, EnumSynchAppType otherAppType)
        {
            ErrorAccumulator soap_fault_err = new ErrorAccumulator();
            // The accumulator goes to the content updater by ref, so the updater can record errors
            // in the same object that receives the caught exception below.
            ModelSynchronization.ContentUpdater.SetReporter(ref soap_fault_err);
            try
            {
                // A null application fails fast with false; an object of another type makes the
                // cast throw, and the catch turns that into false as well.
                Autodesk.Revit.ApplicationServices.Application _app = (Autodesk.Revit.ApplicationServices.Application)m_genericApp;
                if (_app == null) return false;
                ModelSynchronization.ContentUpdater.SynchronizeModel(ref model, SynchProgress, otherAppType, synchMode);
            }
            catch (Exception e)
            {
                soap_fault_err.AddError(e);
                return false;
            }
            finally
            {
            }
            return true;
        }

        public bool UpdateRefModel(ref ReferenceModel model, ISynchronizationProgress SynchProgress)
        {
            ErrorAccumulator soap_fault_err = new ErrorAccumulator();
            try
            {
                Autodesk.Revit.ApplicationServices.Application _app = (Autodesk.Revit.ApplicationServices.Application)m_genericApp;
                if (_app == null) return false;
                // Unlike LoadRefModel, no reporter is handed on here, so this accumulator holds
                // only the caught exception.
                ModelSynchronization.ElementsActualizer.Update(ref model, SynchProgress);
            }
            catch (Exception e)
            {
                soap_fault_err.AddError(e);
                return false;
            }
            finally
            {
            }
            return true;
        }

        public bool ActivateUserDocument(string FilePath)
        {
            return false;
        }

        public bool ObjectsAllowed()
        {
            return false;
        }


    }
}
