/*
 * Entry point that the synchronization host drives through ISynchronizationModule.
 * SetApplicationObject hands the CAD proxy to an inner SynchronizationModuleInt, and loading,
 * updating and closing the reference model are forwarded to that object's members.
 * ActivateUserDocument activates an open drawing matched by full path, or opens the file. Link
 * storage is not supported: LinkCount is always 0, and LoadLink, SaveLink and ObjectsAllowed
 * return false. The constructor also hooks an assembly resolve handler onto the current AppDomain.
 */
using System;
using Autodesk.REX.Common;

using RBCTCOMSERVERLib;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynchronizationModule : REXAsyncCommandClient, ISynchronizationModule
    {
        private CadObjProxy m_Cad;
        private SynchronizationModuleInt synMod;
        private string filePath;
        private IRbctAcadDocument curDoc;
        private IRbctAcadDocuments curDocCollection;
        internal bool opened;
        private static REXAsyncCommand mRXAC;

        private static System.Runtime.Remoting.Channels.IChannel channel1;

        public SynchronizationModule()
        {
            m_Cad = null;

            AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(OnREXModelSynchronizationModule_RbctSteelAssemblyResolve);
            synMod = new SynchronizationModuleInt();
        }

        private System.Reflection.Assembly OnREXModelSynchronizationModule_RbctSteelAssemblyResolve(object sender, ResolveEventArgs args)
        {
            return REXAssemblies.Resolve(sender, args, Strings.resourceMng, System.Reflection.Assembly.GetExecutingAssembly());
        }
        #region ModelSynchronization

        /// <summary>
        /// Must be called first: LoadRefModel and UpdateRefModel return false while m_Cad is null,
        /// and ActivateUserDocument reads m_Cad outside its try. Only the first argument is used.
        /// </summary>
        public void SetApplicationObject(object app, object cd, object rc)
        {
            m_Cad = (CadObjProxy)app;
            synMod.SetObjs(ref m_Cad);
        }

        public void SetSynchronizationMode(EnumSynchronizationMode SynMode)
        {
        }

        public int LinkCount
        {
            get
            {
                return 0;
            }
            // Assigning to value changes only the local parameter, so the setter ignores its input
            // and the getter keeps returning 0.
            set 
            {
                value = 0;
            }
        }

        public Boolean LoadLink(int idx, ref ISynchronizationLink link)
        {
            return false;
        }
        public Boolean SaveLink(int idx, ISynchronizationLink link)
        {
            return false;
        }

        public Boolean Close()
        {
            synMod.synClose.Close();
            return true;
        }

        public bool ActivateUserDocument(string FilePath)
        {
            IRbctAutoCAD ac = (IRbctAutoCAD)m_Cad.GetComAutoCAD();
            try
            {
                IRbctAcadDocuments docs = ac.Documents;
                int count = ac.Documents.Count;
                // The document collection is indexed from 1, hence i + 1. A document whose
                // FullName compares equal to FilePath is activated; otherwise the file is opened.
                // Either way the result is true unless an exception occurs.
                for (int i = 0; i < count; i++)
                {
                    IRbctAcadDocument doc = docs[(i + 1)];
                    if (doc != null)
                    {
                        string str = (string)doc.FullName;
                        if (str.CompareTo(FilePath) == 0)
                        {
                            doc.Activate();
                            return true;
                        }
                    }
                }
                object obj = false;
                object obj1 = null;
                ac.Documents.Open(FilePath, obj, obj1);
                return true;
            }
            catch (Exception ex)
            {
                string exStr = ex.Message;
            }
            return false;
        }
        
        public Boolean LoadRefModel(ref ReferenceModel A_RefModel, ISynchronizationProgress SynchProgress, EnumSynchAppType otherAppType)
        {
            if (m_Cad == null) return false;
            IRbctRcad rcad = (IRbctRcad)m_Cad.GetComRcad();
            if (rcad == null) return false;
            // The load only proceeds when IsCurDbRbcs returns 1; any other value returns false
            // without touching the reference model.
            int vlevSOLRADEX = rcad.IsCurDbRbcs();
            if (vlevSOLRADEX != 1)
            {
                return false;
            }
            
            try
            {
                Boolean boolNewVersion = true;
                // Returns true once the incremental loader finishes. Any exception from the loader
                // is swallowed and reported as false.
                synMod.synIncr.Load(ref A_RefModel, SynchProgress);
                return boolNewVersion;
            }
            catch (Exception ex)
            {
            }
            finally
            {
            }
            return false;
        }

        public Boolean UpdateRefModel(ref ReferenceModel A_RefModel, ISynchronizationProgress SynchProgress)
        {
            if (m_Cad == null) return false;
            try
            {
                Boolean boolNewVersion = true;
                // Updates follow the same pattern as loading, but without the IsCurDbRbcs check on
                // the current drawing.
                synMod.synUpd.Update(ref A_RefModel, SynchProgress);
                return boolNewVersion;
            }
            catch (Exception ex)
            {
            }
            finally
            {
            }
            return false;
        }
        public Boolean ObjectsAllowed()
        {
            return false;
        }
        /// <summary>
        /// Callback for asynchronous commands. On eOK it acts on CommandName, either activating
        /// curDoc or opening filePath through curDocCollection. A failure in either step, or an
        /// eUserError result, sets opened to false; other results leave opened unchanged.
        /// </summary>
        public override void Run(REXAsyncCommandEventArgs e)
        {
            if (e.Result == REXAsyncCommandEventArgs.CmdResult.eOK)
            {
                if (CommandName == "ActivateAcadDoc")
                {
                    try
                    {
                        curDoc.Activate();
                    }
                    catch (Exception ex)
                    {
                        opened = false;
                    }
                }
                if (CommandName == "OpenAcadDoc")
                {
                    try
                    {
                        curDocCollection.Open(filePath, null, null);
                    }
                    catch (Exception ex)
                    {
                        opened = false;
                    }
                }
            }
            else
            {
                if (e.Result == REXAsyncCommandEventArgs.CmdResult.eUserError)
                    opened = false;
            }
        }
        #endregion ModelSynchronization
    }
}
