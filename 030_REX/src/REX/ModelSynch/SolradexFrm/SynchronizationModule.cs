/*
 * Serves as the Solradex synchronization module: it keeps the CAD proxy passed to
 * SetApplicationObject and uses it to load or update a ReferenceModel. LoadRefModel reads Solradex
 * into the reference model through a SynchronizationController. UpdateRefModel runs the
 * SynSolradexElementsActualizer steps in their required order and makes sure edit mode is left if
 * an exception escapes. ActivateUserDocument activates an already open AutoCAD document, or opens
 * a new one, through an asynchronous command round trip: it registers this object as a client,
 * asks Rcad to run the command, and pumps window messages until Run clears commandPending.
 */
using System;
using System.Reflection;
using System.Runtime.Remoting.Channels;
using System.Windows.Forms;
using Autodesk.SOLRADEX.Root;
using REX.ModelSynch.SolradexFrm.Main;
using Autodesk.REX.Common;
using RexConfiguration;
using Synchronization;

namespace REX.ModelSynch.SolradexFrm
{
    public class SynchronizationModule : REXAsyncCommandClient, ISynchronizationModule
    {
        public SynchronizationModule()
        {
            m_CadObject = null;

            // Hooks assembly resolution for the whole AppDomain as soon as an instance is created;
            // the handler is not removed in this class.
            AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(ModuleAssemblyResolve);
        }

        private Assembly ModuleAssemblyResolve(object sender, ResolveEventArgs args)
        {
            return REXAssemblies.Resolve(sender, args, RexConstants.GetServiceName(), Assembly.GetExecutingAssembly());
        }

        /// <summary>
        /// Only the first argument is used, and the cast throws if it is not a CadObjProxy.
        /// </summary>
        public void SetApplicationObject(object app, object cd, object rc)
        {
            m_CadObject = (CadObjProxy)app;
        }

        public void SetSynchronizationMode(EnumSynchronizationMode SynMode)
        {

        }

        public int         LinkCount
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


        public bool LoadLink(int idx,ref ISynchronizationLink link)
        {
            return (false);
        }

        public bool SaveLink(int idx,ISynchronizationLink link)
        {
            return (false);
        }


        /// <summary>
        /// Returns false without doing any work when there is no proxy, no Rcad, or IsCurDbRbcx is
        /// false. A new SolradexErrorStatus is created for each call.
        /// </summary>
        public bool LoadRefModel(ref ReferenceModel A_RefModel, ISynchronizationProgress SynchProgress, EnumSynchAppType otherAppType)
        {
            if (m_CadObject == null) return false;

            IRbctDotRcad Rcad = (IRbctDotRcad)m_CadObject.GetRcad();
            if (Rcad == null) return false;

            bool A = Rcad.IsCurDbRbcx();
            if (A == false) return false;

            SolradexErrorStatus ES = new SolradexErrorStatus();

            try
            {
                bool success = true;
                SynchronizationController c = new SynchronizationController(ref ES, ref m_CadObject, ref A_RefModel);

                // If adding levels fails, the method returns false at once without logging
                // ActualizerError. The later steps use &=, which evaluates every call, so
                // CloseConverter still runs after a failed element sync.
                success &= c.AddLevels();
                if (!success) return false;

                success &= c.SynchronizeElements(SynchProgress);

                success &= c.CloseConverter();

                if (!success) ES.AddError(SolradexErrorStatus.ErrorCodes.ActualizerError);
                return success;
            }
            catch (Exception e)
            {
                ES.AddError(e);
            }
            finally { };
            return false;
        }


        /// <summary>
        /// Steps run in the order the actualizer needs: edit mode, helpers, levels, deletions,
        /// creations and updates, leaving edit mode, closing the converter, then the view refresh.
        /// Because &amp;= does not short-circuit, each step runs even after an earlier one fails.
        /// </summary>
        public bool UpdateRefModel (ref ReferenceModel A_RefModel, ISynchronizationProgress SynchProgress)
        {
            if (m_CadObject  == null) return false;

            SolradexErrorStatus  ES = new SolradexErrorStatus();

            try
            {
                bool success = true;

                SynSolradexElementsActualizer  c = new SynSolradexElementsActualizer(ref ES, ref m_CadObject, ref A_RefModel);

                success &= c.Start();
                success &= c.InitializeThisClass();

                success &= c.UpdateLevelsInSolradexBasedOnRefModel();

                success &= c.DeleteElementsInSolradexBasedOnRefModel();
                success &= c.CreateAndUpdateElementsInSolradexBasedOnRefModel(SynchProgress);

                success &= c.Finish();

                success &= c.MyDispose();

                success &= SynSolradexElementsActualizer.RefreshAcad(ref ES, ref m_CadObject);

                if (!success) ES.AddError(SolradexErrorStatus.ErrorCodes.ActualizerError);
                return success;

            }
            catch (Exception e)
            {
                ES.AddError(e);

                // On an exception, edit mode is finished here, since the Finish call in the try
                // block may not have been reached.
                IRbctDotRcad    Rcad= (IRbctDotRcad)   m_CadObject.GetRcad();
                IRbctDotUtilService utilService = Rcad.GetSolradexUtilService();
                utilService.FinishSolradexEditMode();
            }
            finally { }

            return false;
        }

        public bool Close()
        {

            return true;
        }


        /// <summary>
        /// Searches the open documents for an exact full-path match and activates it. Otherwise it
        /// asks AutoCAD to open the file, and the result depends on m_OpenFailed, which Run sets.
        /// Any exception is swallowed and gives false.
        /// </summary>
        public bool ActivateUserDocument(string FilePath)
        {
            IRbctDotAutoCAD AutoCAD = (IRbctDotAutoCAD)m_CadObject.GetAutoCAD();

            try
            {
                int N = AutoCAD.Documents.Count;

                for (int ijk = 0; ijk < N; ijk++)
                {
                    IRbctDotAcadDocument AcDoc = (IRbctDotAcadDocument)AutoCAD.Documents.Item(ijk);

                    if (AcDoc != null)
                    {
                        string name = AcDoc.FullName;
                        // CompareTo is case-sensitive, so "C:\a.dwg" does not match "c:\a.dwg" and
                        // the file goes down the open path instead.
                        if (name.CompareTo(FilePath) == 0)
                        {
                            m_ADoc = AcDoc;
                            DoCommand_ActivateAcadDoc();

                            return true;
                        }
                    }
                }

                // These fields are read later by Run, which performs the open from inside the
                // command callback.
                m_ADocs = AutoCAD.Documents;
                m_FPath = FilePath;
                m_OpenFailed = false;
                DoCommand_OpenAcadDoc();

                return !m_OpenFailed;
            }
            catch (Exception)
            {
            }

            return false;
        }

        public bool ObjectsAllowed()
        {
            return (false);
        }

        #region ...
        private CadObjProxy m_CadObject = null;

        private String  m_FPath;
        private IRbctDotAcadDocument m_ADoc;
        private IRbctDotAcadDocuments m_ADocs;
        private bool m_OpenFailed = false;

        /// <summary>
        /// Set to true before the command is started; Run clears it on a successful result or a
        /// timeout, and that ends the DoEvents wait loops.
        /// </summary>
        internal bool commandPending = false;
        /// <summary>
        /// Static and shared by all instances, created lazily on the first command and torn down
        /// after each command completes.
        /// </summary>
        private static REXAsyncCommand m_RAC = null;
        private static IChannel m_LclChannel = null;

        /// <summary>
        /// The command is chosen by CommandName, and on success the document work is done in this
        /// callback. Errors during activation are ignored, while an open failure is passed back
        /// through m_OpenFailed.
        /// </summary>
        public override void Run(REXAsyncCommandEventArgs e)
        {
            if (e.Result == REXAsyncCommandEventArgs.CmdResult.SUCCESS)
            {
                if (CommandName == "ActivateAcadDoc")
                {
                    try { m_ADoc.Activate(); }
                    catch (System.Exception ex) { };

                    commandPending = false;
                }

                if (CommandName == "OpenAcadDoc")
                {
                    try { m_ADocs.Open(m_FPath, null, null); }
                    catch (System.Exception ex) { m_OpenFailed = true; };

                    commandPending = false;
                }
            }
            else if (e.Result == REXAsyncCommandEventArgs.CmdResult.TIMEOUT)
                commandPending = false;
        }

        /// <summary>
        /// Registers the channel if needed, adds this client, starts the command through Rcad and
        /// waits for Run. It then pauses 1500 ms before clearing the server's clients and
        /// unregistering the channel.
        /// </summary>
        private void DoCommand_ActivateAcadDoc()
        {
            if (m_LclChannel == null)
            {
                m_LclChannel = REXAsyncCommandClientServer.RegisterClient();
                m_RAC = REXAsyncCommandClientServer.ServerSOLRADEXObject();
            }

            m_RAC.AddClient(this);

            commandPending = true;

            CommandName = "ActivateAcadDoc";

            Arguments.Clear();

            IRbctDotRcad Rcad = (IRbctDotRcad)m_CadObject.GetRcad();
            Rcad.RunArexCmd();

            while (commandPending) System.Windows.Forms.Application.DoEvents();

            System.Threading.Thread.Sleep(1500);

            if (m_RAC != null) m_RAC.ClearClients();

            if (m_LclChannel != null)
            {
                REXAsyncCommandClientServer.UnregisterChannel(m_LclChannel);
                m_LclChannel = null;
            }

            return;
        }

        /// <summary>
        /// Same sequence as activation, but the file path is passed as the only argument and the
        /// pause after the callback is 3000 ms.
        /// </summary>
        private void DoCommand_OpenAcadDoc()
        {
            if (m_LclChannel == null)
            {
                m_LclChannel = REXAsyncCommandClientServer.RegisterClient();
                m_RAC = REXAsyncCommandClientServer.ServerSOLRADEXObject();
            }

            m_RAC.AddClient(this);

            commandPending = true;

            CommandName = "OpenAcadDoc";

            Arguments.Clear();
            Arguments.Add(m_FPath);

            IRbctDotRcad Rcad = (IRbctDotRcad) m_CadObject.GetRcad();
            Rcad.RunArexCmd();

            while (commandPending) System.Windows.Forms.Application.DoEvents();

            System.Threading.Thread.Sleep(3000);

            if (m_RAC != null) m_RAC.ClearClients();

            if (m_LclChannel != null)
            {
                REXAsyncCommandClientServer.UnregisterChannel(m_LclChannel);
                m_LclChannel = null;
            }

            return;
        }


        #endregion


    }  // End public class SynchronizationModule : ISynchronizationModule 


}  // End namespace REX.ModelSynch.SolradexFrm 
