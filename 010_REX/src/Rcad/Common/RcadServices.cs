using System;
using System.Collections.Generic;
using RBCTCOMSERVERLib;

namespace Rcad.Common
{
    /// <summary>
    /// The bar database of the drawing, opened once per system and closed with the system
    /// (<see cref="RCADSystem.ReleaseResources"/>).
    /// </summary>
    public class RCADDatabaseService
    {
        private readonly RCADSystem rcSys;
        private RcadDatabase.RcadBarDatabase barDatabase;

        internal RCADDatabaseService(RCADSystem _sys)
        {
            rcSys = _sys;
        }

        /// <summary>The bar database (steel grades, diameters, hooks and the units they are read in).</summary>
        internal RcadDatabase.RcadBarDatabase GetBarDatabase()
        {
            if (barDatabase == null) barDatabase = new RcadDatabase.RcadBarDatabase(rcSys);
            return barDatabase;
        }

        internal void CloseDataBase()
        {
            if (barDatabase == null) return;
            barDatabase.ReleaseBarNormDbCtrl();
            barDatabase = null;
        }
    }

    /// <summary>A steel profile of the drawing's section storage: its section name and database.</summary>
    public class RCADSteelProfile
    {
        public string Name;
        public string DatabaseName;

        public RCADSteelProfile(string name, string databaseName)
        {
            Name = name;
            DatabaseName = databaseName;
        }
    }

    /// <summary>Lists the steel profiles stored in the drawing.</summary>
    public class RCADSteelProfileManager
    {
        private readonly RCADSystem rcSys;
        private List<RCADSteelProfile> profiles;

        public RCADSteelProfileManager(RCADSystem _sys)
        {
            rcSys = _sys;
        }

        /// <summary>Reads the profiles from the drawing's section storage again.</summary>
        public void SelectProfiles()
        {
            profiles = new List<RCADSteelProfile>();
            IRbCSProfileCSStorage storage = rcSys.ObjRcad.GetSteelProfileCSStorage();
            if (storage == null) return;
            int count = storage.GetCount();
            for (int i = 0; i < count; i++)
                profiles.Add(new RCADSteelProfile(storage.GetSection(i), storage.GetSectionDBName(i)));
        }

        public List<RCADSteelProfile> GetProfiles()
        {
            if (profiles == null) SelectProfiles();
            return profiles;
        }
    }
}
