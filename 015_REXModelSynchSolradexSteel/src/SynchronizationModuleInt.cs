using System;
using Autodesk.REX.Common;
using REX.ContentGenerator.Converters;

namespace REX.ModelSynch.SolradexSteel
{
    /// <summary>
    /// The working half of the steel-drawing synchronization module: it keeps the drawing proxy
    /// and the family converter of one session. synIncr reads the drawing's profiles and groups
    /// into a reference model, synUpd writes a reference model into the drawing, synClose ends the
    /// session.
    /// </summary>
    internal class SynchronizationModuleInt
    {
        private CadObjProxy m_Cad;
        private REXFamilyConverter m_Converter;
        private SynSOLRADEXSteelSections m_Sections = new SynSOLRADEXSteelSections();
        private SynSOLRADEXSteelFamilies m_Families = new SynSOLRADEXSteelFamilies();

        internal readonly Loader synIncr;
        internal readonly Updater synUpd;
        internal readonly Closer synClose;

        public SynchronizationModuleInt()
        {
            m_Cad = null;
            m_Converter = null;
            synIncr = new Loader(this);
            synUpd = new Updater(this);
            synClose = new Closer(this);
        }

        /// <summary>
        /// The drawing that the next Load or Update works on.
        /// </summary>
        public void SetObjs(ref CadObjProxy A_Cad)
        {
            m_Cad = A_Cad;
        }

        /// <summary>
        /// One converter serves the whole session; it is made on first use and closed by Close.
        /// </summary>
        private REXFamilyConverter GetConverter()
        {
            if (m_Converter == null)
                m_Converter = new REXFamilyConverter();
            return m_Converter;
        }

        private void CheckDrawing()
        {
            if (m_Cad == null)
                throw new InvalidOperationException("SetObjs must be called before the drawing is read or written.");
        }

        /// <summary>
        /// Drawing to reference model.
        /// </summary>
        internal class Loader
        {
            private readonly SynchronizationModuleInt owner;

            internal Loader(SynchronizationModuleInt A_Owner)
            {
                owner = A_Owner;
            }

            public void Load(ref ReferenceModel A_RefModel, ISynchronizationProgress A_Progress)
            {
                owner.CheckDrawing();
                REXFamilyConverter rfc = owner.GetConverter();
                SynSOLRADEXSteelProfiles profiles = new SynSOLRADEXSteelProfiles(ref owner.m_Cad, ref rfc);
                profiles.CreateModel(ref A_RefModel, A_Progress);
            }
        }

        /// <summary>
        /// Reference model to drawing.
        /// </summary>
        internal class Updater
        {
            private readonly SynchronizationModuleInt owner;

            internal Updater(SynchronizationModuleInt A_Owner)
            {
                owner = A_Owner;
            }

            public void Update(ref ReferenceModel A_RefModel, ISynchronizationProgress A_Progress)
            {
                owner.CheckDrawing();
                REXFamilyConverter rfc = owner.GetConverter();
                SynSOLRADEXSteelElementsActualizer actualizer = new SynSOLRADEXSteelElementsActualizer(ref owner.m_Cad, ref rfc, ref owner.m_Sections, ref owner.m_Families);
                actualizer.Update(ref A_RefModel, A_Progress);
            }
        }

        /// <summary>
        /// Ends the session: the family converter is closed and forgotten.
        /// </summary>
        internal class Closer
        {
            private readonly SynchronizationModuleInt owner;

            internal Closer(SynchronizationModuleInt A_Owner)
            {
                owner = A_Owner;
            }

            public void Close()
            {
                if (owner.m_Converter != null)
                    owner.m_Converter.Close();
                owner.m_Converter = null;
            }
        }
    }
}
