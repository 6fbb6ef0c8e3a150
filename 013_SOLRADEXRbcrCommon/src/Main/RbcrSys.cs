/*
 * Holds the process-wide AutoCAD and Solradex references and the three edit services derived from
 * them. Its nested static helpers prompt the user, create editors, select, group and move drawing
 * objects addressed by integer object id. A caller first passes the host references to SetCad,
 * which stores them and runs InitGlobals. Only after that succeeds are the services set and
 * IsInitialized true. Helpers report failure mostly by returning false and writing RbcrError.Code
 * rather than throwing. Id lookups in Boundary and Move go through Objects.SetEntFromId, which
 * resolves ids against the active document.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Reinforcement;
using Autodesk.SOLRADEX.Steel;
using SOLRADEX.RbcrCommon.Types;
namespace SOLRADEX.RbcrCommon.Main {
  /// <summary>
  /// All state is static and shared by every caller in the process, so a second SetCad call
  /// replaces the references and services for everyone.
  /// </summary>
  public static class RbcrSys {
    static IRbctDotAutoCAD acad;
    static IRbctDotRcad rcad;
    /// <summary>
    /// The three service fields are assigned only inside InitGlobals, after the reference and
    /// template checks have passed.
    /// </summary>
    static IRbctDotDbEditService service;
    static IRbcrDotDbEditService serviceRebar;
    static IRbcrDotElEditService serviceRebarElement;
    /// <summary>
    /// Set to true only at the end of a fully successful InitGlobals; no shown path sets it back to
    /// false.
    /// </summary>
    static bool isInit;
    //---------------------------------------------------------
    static RbcrSys() {
    }
    /// <summary>
    /// Checks the stored AutoCAD and Solradex references and the current drawing type, each failing
    /// check writing its own error code. It then fetches the services and initializes preferences,
    /// conversion, the bin named "Default", data tables and base entities in that fixed order. It
    /// stops at the first step that returns false.
    /// </summary>
    private static bool InitGlobals() {
      //acad
      if (acad == null) {
        RbcrError.Code = ERbcrErrorCode.AutoCadReferenceIsNull;
        return false;
      }
      if (Solradex == null) {
        RbcrError.Code = ERbcrErrorCode.SolradexReferenceIsNull;
        return false;
      }
      // A drawing for which IsCurDbRbcr is false is rejected with WrongTemplate; otherwise
      // RbcrError.Application is tagged with the RBCR application name.
      if (IsRnfTemplate)
        RbcrError.Application = eRBCT_APPLICATION.eRBCT_APPLICATION_RBCR.ToString();
      else {
        RbcrError.Code = ERbcrErrorCode.WrongTemplate;
        return false;
      }
      service = Solradex.GetDbEditService();
      serviceRebar = Solradex.GetReinforcementDbEditService();
      serviceRebarElement = Solradex.GetReinforcementElEditService();
      if (!RbcrPref.Initialize())
        return false;
      if (!RbcrConvert.Init())
        return false;
      if (!RbcrBin.Init("Default"))
        return false;
      if (!RbcrData.InitTables())
        return false;
      if (!SOLRADEX.RbcrCommon.Structures.RbcrBaseEntity.Prepare())
        return false;
      if (!SOLRADEX.RbcrCommon.Structures.RbcrBaseEntity.Prepare())
        return false;
      isInit = true;
      return true;
    }
    //---------------------------------------------------------
    // Постоянные свойства
    public static bool IsInitialized { get { return isInit; } }
    /// <summary>
    /// Reading this property while the reference is null sets SolradexReferenceIsNull as a side effect,
    /// so even a mere null check overwrites RbcrError.Code.
    /// </summary>
    public static IRbctDotRcad Solradex {
      get {
        if (rcad == null)
          RbcrError.Code = ERbcrErrorCode.SolradexReferenceIsNull;
        return rcad;
      }
    }
    public static IRbctDotAutoCAD AutoCAD {
      get {
        if (acad == null)
          RbcrError.Code = ERbcrErrorCode.AutoCadReferenceIsNull;
        return acad;
      }
    }
    /// <summary>
    /// False when no Solradex reference is set; otherwise whatever IsCurDbRbcr reports for the
    /// current database.
    /// </summary>
    public static bool IsRnfTemplate {
      get {
        if (Solradex == null)
          return false;
        return Solradex.IsCurDbRbcr();
      }
    }
    public static IRbctDotDbEditService RbctService { get { return service; } }
    public static IRbcrDotDbEditService RbcrService { get { return serviceRebar; } }
    public static IRbcrDotElEditService RbcrServiceElement { get { return serviceRebarElement; } }
    /// <summary>
    /// The two references taken from the combined object are not null-checked here; InitGlobals
    /// does that, testing AutoCAD first and then Solradex.
    /// </summary>
    public static bool SetCad(IRbctDotCad cad) {
      if (cad == null) {
        RbcrError.Code = ERbcrErrorCode.CadReferenceIsNull;
        return false;
      }
      rcad = cad.GetRcad();
      acad = cad.GetAutoCAD();
      return InitGlobals();
    }
    /// <summary>
    /// Both arguments are checked before either is stored, so a null argument leaves the previously
    /// stored references untouched.
    /// </summary>
    public static bool SetCad(IRbctDotRcad solradex, IRbctDotAutoCAD acad) {
      if (solradex == null) {
        RbcrError.Code = ERbcrErrorCode.SolradexReferenceIsNull;
        return false;
      }
      if (acad == null) {
        RbcrError.Code = ERbcrErrorCode.AutoCadReferenceIsNull;
        return false;
      }
      rcad = solradex;
      // The parameter acad shadows the static field, hence the RbcrSys qualification when storing
      // it.
      RbcrSys.acad = acad;
      return InitGlobals();
    }
    //---------------------------------------------------------
    public static class Boundary {
      static Boundary() {
      }
      /// <summary>
      /// Grows one RbcrBoundary from the bounding-box corners of every id that resolves to an
      /// entity; zero ids and ids that fail to resolve are skipped silently. Because bnd is created
      /// before the loop, the method returns true for any non-null array, even when no corner was
      /// added.
      /// </summary>
      public static bool GetBoundary(int[] ids, out RbcrBoundary bnd) {
        bnd = null;
        if (ids == null) {
          RbcrError.Code = ERbcrErrorCode.ParameterNull;
          return false;
        }
        bnd = new RbcrBoundary();
        object min = null, max = null;
        for (int i = 0; i < ids.Length; i++) {
          IRbctDotAcadEntity ent;
          if (ids[i] == 0) continue;
          if (!RbcrSys.Objects.SetEntFromId(ids[i], out ent)) continue;
          // GetBoundingBox fills min and max by reference as objects holding double arrays, which
          // are cast back to build the two corner points.
          ent.GetBoundingBox(ref min, ref max);
          if (min != null && max!=null) {
            bnd.Update(new RbcrPoint((double[])min));
            bnd.Update(new RbcrPoint((double[])max));
          }
        }
        return (null != bnd);
      }
      /// <summary>
      /// A zero id is rejected with ParameterZero before being wrapped in a one-element array for
      /// the array overload.
      /// </summary>
      public static bool GetBoundary(int id, out RbcrBoundary bnd) {
        int[] ids;
        bnd = null;
        if (id == 0) {
          RbcrError.Code = ERbcrErrorCode.ParameterZero;
          return false;
        }
        ids = new int[] { id };
        return GetBoundary(ids, out bnd);
      }
    }
    //---------------------------------------------------------
    public static class Display {
      static Display() {
      }
      /// <summary>
      /// Returns false without prompting when no AutoCAD reference is set, and the getter then
      /// records AutoCadReferenceIsNull. Any exception from the host prompt is swallowed and gives
      /// false with result null.
      /// </summary>
      public static bool GetTextFromCommandLine(string prompt, out string result) {
        result = null;
        if (RbcrSys.AutoCAD == null) return false;
        try {
          // The leading newline makes the prompt start on its own command line; every prompt
          // helper below adds the same prefix.
          prompt = "\n" + prompt;
          result = RbcrSys.AutoCAD.ActiveDocument.Utility.GetString(0, prompt);
          return true;
        }
        catch { return false; }
      }
      public static bool GetTextFromCommandLine(out string result) {
        return GetTextFromCommandLine("", out result);
      }
      public static bool GetDblFromCommandLine(string prompt, out double result) {
        result = 0;
        if (RbcrSys.AutoCAD == null) return false;
        try {
          prompt = "\n" + prompt;
          result = RbcrSys.AutoCAD.ActiveDocument.Utility.GetReal(prompt);
          return true;
        }
        catch { return false; }
      }
      public static bool GetDblFromCommandLine(out double result) {
        return GetDblFromCommandLine("", out result);
      }
      /// <summary>
      /// obj receives the picked object; pt is built from the pick point when the host returns one
      /// and otherwise stays null.
      /// </summary>
      public static bool GetObject(string prompt, out object obj, out RbcrPoint pt) {
        obj = null;
        pt = null;
        if (RbcrSys.AutoCAD == null) return false;
        object p = null;
        try {
          prompt = "\n" + prompt;
          RbcrSys.AutoCAD.ActiveDocument.Utility.GetEntity(ref obj, ref p, prompt);
          if (p != null) pt = new RbcrPoint((double[])p);
          return true;
        }
        catch { return false; }
      }
      public static bool GetObject(out object obj, out RbcrPoint pt) {
        return GetObject("", out obj, out pt);
      }
      /// <summary>
      /// A null start is passed as Type.Missing so the host treats the base point as omitted;
      /// otherwise start goes in as a coordinate array. A null result from the host is reported as
      /// false.
      /// </summary>
      public static bool GetPoint(string prompt, RbcrPoint start, out RbcrPoint pt) {
        pt = null;
        if (RbcrSys.AutoCAD == null) return false;
        try {
          object ptarr = null;
          prompt = "\n" + prompt;
          if (null == start)
            ptarr = RbcrSys.AutoCAD.ActiveDocument.Utility.GetPoint(System.Type.Missing, prompt);
          else
            ptarr = RbcrSys.AutoCAD.ActiveDocument.Utility.GetPoint(start.asArray(), prompt);
          if (ptarr == null)
            return false;
          pt = new RbcrPoint((double[])ptarr);
          return true;
        }
        catch {return false;}
      }
      public static bool GetPoint(string prompt, out RbcrPoint pt) {
        return GetPoint(prompt, null, out pt);
      }
      public static bool GetPoint(out RbcrPoint pt) {
        return GetPoint("", out pt);
      }
      public static bool GetPositionNumber(out int pos) {
        return GetPositionNumber("", out pos);
      }
      /// <summary>
      /// Takes the default from the position-number attribute of a freshly created association
      /// control and returns it unchanged when prompt is null or empty. Otherwise it asks until the
      /// answer is a number above the default or is empty. With default 5, typing 3 asks again and
      /// typing 7 returns 7. Pressing Enter with nothing fails the parse but leaves check true, so
      /// 5 is returned. Any other exception sets CanNotGetValue.
      /// </summary>
      public static bool GetPositionNumber(string prompt, out int pos) {
        pos = 0;
        try {
          IRbcrDotAssociationCtrl assoc = RbcrSys.RbcrService.CreateAssociationCtrl(eRBCR_OBJ.eRBCR_OBJ_ASSOCIATION);
          IRbcrDotData data = assoc.GetData();
          IRbcrDotAttribute posattr = data.GetAttribute(eRBCR_ATT.eRBCR_ATT_POSITION_NUMBER_NUMBER, -1);
          pos= posattr.GetLongValue(eRBCR_PAR.eRBCR_ATT_POSITION_NUMBER_NUMBER_POSITION_NUMBER, -1);
          if (prompt == null || prompt.Length == 0)
            return true;
          String NULL = "";
          RbcrSys.AutoCAD.ActiveDocument.Utility.InitializeUserInput(6, NULL);
          bool check = false;
          while (!check) {
            String num = RbcrSys.AutoCAD.ActiveDocument.Utility.GetString(0, prompt + " <" + pos.ToString() + ">:");
            check = true;
            try {
              int n = Int32.Parse(num);
              // Only a strictly greater number is accepted, so typing the default itself back is
              // rejected and the prompt repeats.
              if (n > pos)  pos = n;
              else          check = false;
            }
            catch { if (num.Length>0) check = false; }
          }
          return check;
        }
        catch {
          RbcrError.Code = ERbcrErrorCode.CanNotGetValue;
          return false;
        }
      }
      /// <summary>
      /// Brings the host window to the foreground, activates it and gives it focus, in that order.
      /// </summary>
      public static void Activate() {
        try {
          RbcrSys.Solradex.GetSynchronizationMngr().SetRcadForegroundWindow();
          RbcrSys.Solradex.GetSynchronizationMngr().SetRcadActiveWindow();
          RbcrSys.Solradex.GetSynchronizationMngr().SetRcadFocus();
        }
        catch {  } // ничего не делаем.
      }
    }
    //---------------------------------------------------------
    public static class Editor {
      static Editor() {
      }
      /// <summary>
      /// The three editor factories share one pattern. A null Solradex ends with false, the getter
      /// recording the code. A null RbctService gives ServiceIsNull, and a null editor from the
      /// factory gives CanNotCreateEditor. All three create through RbctService.
      /// </summary>
      public static bool SetEditor(eRBCT_OBJ objtype, eRBCT_EDITOR editortype, out IRbctDotDbEditor editor) {
        editor = null;
        if (RbcrSys.Solradex == null) return false;
        if (RbcrSys.RbctService == null) {
          RbcrError.Code = ERbcrErrorCode.ServiceIsNull;
          return false;
        }
        editor = RbcrSys.RbctService.CreateEditor(objtype, editortype);
        if (editor == null) {
          RbcrError.Code = ERbcrErrorCode.CanNotCreateEditor;
          return false;
        }
        return true;
      }
      public static bool SetReinforcementEditor(eRBCR_OBJ objtype, eRBCR_EDITOR editortype, out IRbcrDotDbEditor editor) {
        editor = null;
        if (RbcrSys.Solradex == null) return false;
        if (RbcrSys.RbctService == null) {
          RbcrError.Code = ERbcrErrorCode.ServiceIsNull;
          return false;
        }
        editor = RbcrSys.RbctService.CreateReinforcementEditor(objtype, editortype);
        if (editor == null) {
          RbcrError.Code = ERbcrErrorCode.CanNotCreateEditor;
          return false;
        }
        return true;
      }
      public static bool SetSteelEditor(eRBCS_OBJ objtype, eRBCS_EDITOR editortype, out IRbCSDotDbEditor editor) {
        editor = null;
        if (RbcrSys.Solradex == null) return false;
        if (RbcrSys.RbctService == null) {
          RbcrError.Code = ERbcrErrorCode.ServiceIsNull;
          return false;
        }
        editor = RbcrSys.RbctService.CreateSteelEditor(objtype, editortype);
        if (editor == null) {
          RbcrError.Code = ERbcrErrorCode.CanNotCreateEditor;
          return false;
        }
        return true;
      }
    }
    //---------------------------------------------------------
    public static class Mouse {
      static Mouse() {
      }
      /// <summary>
      /// MouseWait and MouseArrow begin and end the host wait cursor; both return quietly when no
      /// Solradex reference is set and ignore exceptions.
      /// </summary>
      public static void MouseWait() {
        try {
          if (RbcrSys.Solradex == null) return;
          RbcrSys.Solradex.GetSynchronizationMngr().BeginWaitCursor();
        }
        catch { } // ничего не делаем.
      }
      public static void MouseArrow() {
        try {
          if (RbcrSys.Solradex == null) return;
          RbcrSys.Solradex.GetSynchronizationMngr().EndWaitCursor();
        }
        catch { } // ничего не делаем.
      }
    }
    //---------------------------------------------------------
    public static class Move {
      static Move() {
      }
      /// <summary>
      /// Rebuilds a group named RBCRGROUP holding every id from RbcrBin, then sends a _move command
      /// that selects that group and gives 0,0,0 as the base point. A failure while building the
      /// group returns before the command is sent.
      /// </summary>
      public static void MoveAllOnExit() {
        if (RbcrSys.AutoCAD == null) return;
        IRbctDotAcadGroup group;
        string name = "RBCRGROUP";
        if (!CreateGroup(name, out group)) return;
        if (!Append(group, RbcrBin.GetAllIds().ToArray())) return;
        RbcrSys.AutoCAD.ActiveDocument.SendCommand("_move\r_group\r"+name+"\r\r0,0,0\r");
      }
      /// <summary>
      /// An existing group of that name is emptied and deleted before a new one is added, so the
      /// new group starts without members from an earlier call. Items are read with one-based
      /// indexes into a zero-based array, last to first. Any exception, including from the lookup,
      /// sets CanNotCreateGroup.
      /// </summary>
      private static bool CreateGroup(string name, out IRbctDotAcadGroup group) {
        group = null;
        if (RbcrSys.AutoCAD == null) return false;
        try {
          group = RbcrSys.AutoCAD.ActiveDocument.Groups.Item(name);
          if (group != null) {
            if (group.Count > 0) {
              IRbctDotAcadEntity[] c = new IRbctDotAcadEntity[group.Count];
              for (int i = group.Count - 1; i >= 0; i--) {
                c[i] = group.Item(i + 1);
              }
              group.RemoveItems(c);
              group.Update();
            }
            group.Delete();
          }
          group = RbcrSys.AutoCAD.ActiveDocument.Groups.Add(name);
          return (null != group);
        }
        catch {
          RbcrError.Code = ERbcrErrorCode.CanNotCreateGroup;
          return false;
        }
      }
      /// <summary>
      /// Zero ids are skipped. An id that fails to resolve has its error code cleared and gets one
      /// more lookup, and is skipped if that also fails, so one bad id does not abort the group.
      /// </summary>
      private static bool Append(IRbctDotAcadGroup group, int[] ids) {
        if (group == null || ids == null) {
          RbcrError.Code = ERbcrErrorCode.ParameterNull;
          return false;
        }
        try {
          List<IRbctDotAcadEntity> ents = new List<IRbctDotAcadEntity>();
          for (int i = 0; i < ids.Length; i++) {
            int id = ids[i];
            if (id == 0) continue;
            IRbctDotAcadEntity ent;
            if (!RbcrSys.Objects.SetEntFromId(id, out ent)) {
              RbcrError.Clear();
              if (!RbcrSys.Objects.SetEntFromId(id, out ent)) continue;
            }
            if (ent != null) ents.Add(ent);
          }
          group.AppendItems(ents.ToArray());
          return true;
        }
        catch { return false; }
      }
      /// <summary>
      /// The vector becomes a displacement from the origin to its tip; for vector (10,0,0) each
      /// entity moves from (0,0,0) to (10,0,0), that is 10 units along X.
      /// </summary>
      public static bool MoveObject(int id, RbcrVector vector) {
        return MoveObject(id, new RbcrSegment(RbcrPoint.Zero, vector.asPoint()));
      }
      public static bool MoveObject(int[] ids, RbcrVector vector) {
        return MoveObject(ids, new RbcrSegment(RbcrPoint.Zero, vector.asPoint()));
      }
      public static bool MoveObject(int id, RbcrSegment seg) {
        return MoveObject(new int[] { id }, seg);
      }
      /// <summary>
      /// Moves every resolvable id by the displacement from seg.Start to seg.End and skips
      /// unresolved ids. The result is true unless an exception occurs, which a null ids array or
      /// segment also causes.
      /// </summary>
      public static bool MoveObject(int[] ids, RbcrSegment seg) {
        try {
          double[] start = seg.Start.asArray();
          double[] end = seg.End.asArray();
          for (int i = 0; i < ids.Length; i++) {
            IRbctDotAcadEntity ent;
            if (RbcrSys.Objects.SetEntFromId(ids[i], out ent))
              if (ent != null)
                ent.Move(start, end);
          }
          return true;
        }
        catch { return false; }
      }
    }
    //---------------------------------------------------------
    public static class Objects {
      static Objects() {
      }
      /// <summary>
      /// Both entity getters resolve through SetObjFromId and then use an explicit cast, which
      /// throws instead of returning false when the object does not implement the target interface.
      /// </summary>
      public static bool SetReinfEntFromId(int id, out IRbctDotRbcrRcadEntity ent) {
        ent = null;
        if (id == 0) {
          RbcrError.Code = ERbcrErrorCode.ParameterNull;
          return false;
        }
        IRbctDotAcadObject obj;
        if (!SetObjFromId(id, out obj)) return false;
        ent = (IRbctDotRbcrRcadEntity)obj;
        return (null != ent);
      }
      public static bool SetEntFromId(int id, out IRbctDotAcadEntity ent) {
        ent = null;
        if (id == 0) {
          RbcrError.Code = ERbcrErrorCode.ParameterNull;
          return false;
        }
        IRbctDotAcadObject obj;
        if (!SetObjFromId(id, out obj)) return false;
        ent = (IRbctDotAcadEntity)obj;
        return (null != ent);
      }
      /// <summary>
      /// Zero ids are rejected with ParameterNull. A missing AutoCAD reference returns false, the
      /// getter recording the code. Otherwise the id is looked up in the active document.
      /// </summary>
      public static bool SetObjFromId(int id, out IRbctDotAcadObject obj) {
        obj = null;
        if (id == 0) {
          RbcrError.Code = ERbcrErrorCode.ParameterNull;
          return false;
        }
        if (RbcrSys.AutoCAD == null) return false;
        obj = RbcrSys.AutoCAD.ActiveDocument.ObjectIdToObject(id);
        return (null != obj);
      }
    }
    //---------------------------------------------------------
    public static class Select {
      static Select() {
      }
      /// <summary>
      /// Selects every object in the drawing into the given set, passing Type.Missing for the
      /// optional arguments; any exception, including from a null set, gives CanNotCreateObject.
      /// </summary>
      public static bool All(IRbctDotAcadSelectionSet selection) {
        try {
          selection.Select(eRBCT_ACSELECT.eRBCT_ACSELECT_ALL, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing); return true;
        }
        catch { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
      }
      /// <summary>
      /// Appends a counter starting at 1 to name and increments it each time Add throws, until a
      /// set is created. For name "Sel" it tries "Sel1", then "Sel2" if that fails, and so on.
      /// </summary>
      public static bool Create(out IRbctDotAcadSelectionSet selection, string name) {
        selection = null;
        if (RbcrSys.AutoCAD == null) return false;
        try {
          int n = 1;
          while (selection == null) {
            try {
              selection = RbcrSys.AutoCAD.ActiveDocument.SelectionSets.Add(name + n.ToString());
            }
            catch { n++; }
          }
          return true;
        }
        catch { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
      }
    }
  }
}
