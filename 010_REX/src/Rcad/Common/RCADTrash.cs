/*
 * Keeps a registry of the drawing objects this program created, recording for each ID its owning
 * type in one of three ObjectIdRegistry instances (AutoCAD, reinforcement and steel) and its name
 * in a list sorted by ID. Add methods fill both structures; Forget drops the records only, while
 * Delete and the erase methods also erase the object through AutoCAD or a reinforcement or steel
 * editor. The name list is the master ID list that GetIds, GetIdList and EraseAll read. The
 * Enabled flag gates every add, forget and delete, so a disabled trash neither records nor erases
 * anything.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using Rcad.Common.Acad;
using RBCTCOMSERVERLib;

namespace Rcad.Common
{
    public class RCADTrash
    {
        /// <summary>
        /// Checked at the start of each add, Forget, Delete and EraseAll; EraseObjects goes through
        /// Delete, so it is gated too.
        /// </summary>
        public bool Enabled;

        RCADSystem _sys;

        /// <summary>
        /// Each registry maps an ID to the enum value of its owning type, which RemoveObject and
        /// GetObjectType cast back to the matching enum.
        /// </summary>
        ObjectIdTracking.ObjectIdRegistry _ID2RbcrType;
        ObjectIdTracking.ObjectIdRegistry _ID2RbctType;
        ObjectIdTracking.ObjectIdRegistry _ID2AcadType;
        /// <summary>
        /// Keys are the long IDs, so enumeration and GetKey follow ascending ID order.
        /// </summary>
        SortedList _ID2Name;

        string _defAreaName;

        internal RCADTrash(RCADSystem _sys)
            : this(_sys, "DEF_AREA")
        {
        }
        internal RCADTrash(RCADSystem _sys, string _defAreaName)
        {
            this._sys = _sys;

            this._defAreaName = _defAreaName;

            Enabled = true;
            _ID2RbcrType = new ObjectIdTracking.ObjectIdRegistry();
            _ID2RbctType = new ObjectIdTracking.ObjectIdRegistry();
            _ID2AcadType = new ObjectIdTracking.ObjectIdRegistry();

            _ID2Name = new SortedList();
        }

        internal string GetDefaultAreaName()
        {
            return _defAreaName;
        }

        /// <summary>
        /// Add element to trash
        /// </summary>
        /// <param name="_name">Trash name</param>
        /// <param name="_ID">Element ID</param>
        /// <param name="_type">Element type</param>
        internal void AddAcadObject(string _name, long _ID, EAcadObjectType _type)
        {
            // SortedList.Add throws on a key that is already present, which for a duplicate ID
            // happens after the registry has already recorded it.
            if (!Enabled) return;
            this._ID2AcadType.Register(_type, _ID);
            _ID2Name.Add(_ID, _name);
        }
        internal void AddSteelObject(string _name, long _ID, eRbCSObjectType _type)
        {
            if (!Enabled) return;
            this._ID2RbctType.Register(_type, _ID);
            _ID2Name.Add(_ID, _name);
        }
        internal void AddReinforcementObject(string _name, long _ID, ERbcrObjectType _type)
        {
            if (!Enabled) return;
            this._ID2RbcrType.Register(_type, _ID);
            _ID2Name.Add(_ID, _name);
        }

        /// <summary>
        /// SoftDelete element (not delete autocad drawing)
        /// </summary>
        /// <param name="_ID">Element ID</param>
        internal void Forget(long _ID)
        {
            // Removes the records only; the drawing object itself is left in place.
            if (!Enabled) return;
            RemoveObject(_ID, false);
        }

        internal void EraseObjects(long[] _ID)
        {
            for (int i = 0; i < _ID.Length; ++i)
                Delete(_ID[i]);
        }

        internal void Delete(long _ID)
        {
            if (!Enabled) return;
            RemoveObject(_ID, true);
        }

        /// <summary>
        /// Each registry is checked on its own, so an ID recorded in more than one is handled for
        /// each. With _hard set, the object is erased before its record is dropped; an exception
        /// during erasure leaves the record in place.
        /// </summary>
        internal void RemoveObject(long _ID, bool _hard)
        {
            if (this._ID2AcadType.ContainsId(_ID))
            {
                if (_hard)
                    DeleteFromAcad(_ID);
                this._ID2AcadType.Unregister(_ID);
            }

            if (this._ID2RbcrType.ContainsId(_ID))
            {
                if (_hard)
                    DeleteFromApp(_ID, (ERbcrObjectType)_ID2RbcrType.FindOwner(_ID));
                this._ID2RbcrType.Unregister(_ID);
            }
            if (this._ID2RbctType.ContainsId(_ID))
            {
                if (_hard)
                    DeleteFromRbct(_ID, (eRbCSObjectType)_ID2RbctType.FindOwner(_ID));
                this._ID2RbctType.Unregister(_ID);
            }

            // Removing a key that is not present is a no-op for SortedList, so unknown IDs pass
            // through without error.
            _ID2Name.Remove(_ID);
        }

        void DeleteFromAcad(long _ID)  // from autocad
        {
            IRbctAcadEntity obj = this._sys.Tool.IdToAcadEnt(_ID);
            if (obj == null) return;
            obj.Delete();
        }
        void DeleteFromApp(long _ID, ERbcrObjectType _type) // from current mode
        {
            // The editor is opened for write, erased, closed and its COM object released; a null
            // editor skips erasure but the caller still drops the record.
            IRbcrDbEditor pAccess = this._sys.RBCTService.CreateReinforcementEditor(
                _type,
                ERbcrEditorType.TRbcrDbRealEditor);
            if (pAccess == null)
                return;
            pAccess.SetId((int)_ID);
            pAccess.Open(ERbcrDbOpenMode.TRbcrOpenForWrite);
            pAccess.Erase();
            pAccess.Close();
            Marshal.ReleaseComObject(pAccess);
        }
        void DeleteFromRbct(long _ID, eRbCSObjectType _type)
        {
            // The steel editor is given the ID, then erased and closed.
            IRbCSDbEditor pAccess = this._sys.RBCTService.CreateSteelEditor(
                _type,
                (eRbCSEditorType.TRbcaDbRealEditor));
            if (pAccess == null)
                return;
            pAccess.SetId((int)_ID);
            pAccess.Erase();
            pAccess.Close();
        }


        internal void EraseAll()
        {
            if (!Enabled)
                return;
            // Walking backward keeps the remaining indices valid while Delete removes keys from
            // the sorted list.
            for (int i = _ID2Name.Count - 1; i >= 0; --i)
                Delete((long)_ID2Name.GetKey(i));
        }
        internal string GetName(long _ID)
        {
            // The SortedList indexer yields null for an unknown ID, so the result is null in that
            // case.
            return (string)_ID2Name[_ID];
        }

        internal long[] GetIds()
        {
            long[] res = new long[_ID2Name.Count];
            _ID2Name.GetKeyList().CopyTo(res, 0);
            return res;
        }
        internal ArrayList GetIdList()
        {
            
          ArrayList arrIDs = new ArrayList();
          arrIDs.AddRange(_ID2Name.Keys);

          return arrIDs; 

        }

        internal long[] GetIdsByName(string _name)
        {
            return (long[])FindIdsByName(_name).ToArray(typeof(long));
        }
        internal ArrayList FindIdsByName(string _name)
        {
            ArrayList res = new ArrayList();
            // A linear scan in ascending ID order; names are compared by exact string equality.
            for (int i = 0; i < _ID2Name.Count; ++i)
            {
                long curId = (long)_ID2Name.GetKey(i);
                if ((string)_ID2Name[curId] == _name)
                    res.Add(curId);
            }

            return res;
        }
        internal string GetObjectType(long _ID)
        {
            // Registries are checked in the order AutoCAD, reinforcement, steel, and the first
            // match decides; an ID in none of them gives an empty string.
            if (this._ID2AcadType.ContainsId(_ID))
            {
                EAcadObjectType type = (EAcadObjectType)this._ID2AcadType.FindOwner(_ID);
                return type.ToString();
            }
            else if (this._ID2RbcrType.ContainsId(_ID))
            {
                ERbcrObjectType type = (ERbcrObjectType)this._ID2RbcrType.FindOwner(_ID);
                return type.ToString();
            }
            else if (this._ID2RbctType.ContainsId(_ID))
            {
                eRbCSObjectType type = (eRbCSObjectType)this._ID2RbctType.FindOwner(_ID);
                return type.ToString();
            }
            else
                return "";
        }
    }
}
