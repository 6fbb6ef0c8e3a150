/*
 * Connects native window, COM and string helpers to managed InfoCenter, ribbon and process
 * services. Native routines are reached through cdecl P/Invoke declarations. The managed methods
 * named like C++ members (ctor, dtor, assign, DeletingDestructor) work on raw pointers. Several of
 * them keep a GCHandle in the first eight bytes of a native block: each must be constructed before
 * any assign or read and destroyed last, because every call reinterprets that slot. The remaining
 * methods push host settings (name, window, culture, help menu) into static managed state, trigger
 * update polling, and log InfoCenter events to the debug output.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Security;

internal partial class Module1
{
/// <summary>
/// Every import below shares the same shape: cdecl calling convention, SetLastError enabled so
/// Marshal.GetLastWin32Error can read the native error after the call, and
/// SuppressUnmanagedCodeSecurity to skip the per-call stack walk.
/// </summary>
[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe CWnd* CWnd_get_Wnd_1(CWnd* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int CWnd_set_Wnd_1(CWnd* p0, int p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe CWnd* CWnd_FromHandle_1(HWND__* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int CWnd_Create_1(CWnd* p0, CWnd* p1, int p2, int p3, int p4, int p5, uint p6);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int IsWindowVisible(HWND__* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe long CWnd_m_hWnd_get_1(CWnd* p0);

/// <summary>
/// wParam and lParam are 64-bit here (ulong and long), matching pointer-sized message parameters,
/// and the long return carries the message-specific result.
/// </summary>
[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe long SendMessageW(HWND__* p0, uint p1, ulong p2, long p3);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int CEdit_Create_1(CEdit* p0, uint p1, tagRECT* p2, CWnd* p3, uint p4);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CEdit_SetValue_1(CEdit* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe CWnd* CButton_GetOwner_1(CWnd* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CButton_SetButtonStyle_1(CWnd* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CSpinButtonCtrl_DoDataExchange_1(CSpinButtonCtrl* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int CWnd_Create_2(CWnd* p0, char* p1, char* p2, uint p3, tagRECT* p4, CWnd* p5, uint p6, CCreateContext* p7);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int EnableWindow(HWND__* p0, int p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe CRuntimeClass* CHwndSpinner_GetRuntimeClass_1();

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CObject_Serialize_1(void* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void delete(void* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe char* HostApplicationServices_get_WorkingFolder_1(ATL.bv* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe char* CAcString_GetData_1(ATL.bv* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe ATL.bx* HostApplicationServices_assign_1(ATL.bx* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void HostApplicationServices_Management_SetHostApplicationName_1(ATL.bx* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe ATL.bx* HostApplicationServices_assign_2(ATL.bx* p0, char* p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe ATL.bx* HostApplicationServices_assign_3(ATL.bx* p0, char* p1);

/// <summary>
/// Allocates raw native memory of the given byte count; Operator_new_1 forwards to it unchanged.
/// </summary>
[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void* @new(ulong p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CPtrArray_DeleteAllPattern_1(CPtrArray* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe CPtrArray* CPtrArray_assign_1(CPtrArray* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe std.cw* std_cw_assign_1(std.cw* p0, std.cw* p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void std_cw_tidy_1(std.cw* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe sbyte* std_cw_c_str_1(std.cw* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe std.ef* std_ef_assign_1(std.ef* p0, std.ef* p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CPtrArray_InvokeSetAt_1(CPtrArray* p0, long p1, void* p2);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern void AfxThrowInvalidArgException();

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void CPtrArray_InvokeInsertAt_2(CPtrArray* p0, long p1, long p2);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe std.exception* std_exception_assign_1(std.exception* p0, std.exception* p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe void std_exception_tidy_1(std.exception* p0);

/// <summary>
/// Together with SysAllocStringByteLen below, this gives CComBSTR_Copy_1 the byte length and the
/// allocator it needs for a byte-exact duplicate.
/// </summary>
[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe uint SysStringByteLen(char* p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern void AfxThrowOleException(int p0);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern void AfxThrowMemoryException();

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe char* SysAllocStringByteLen(sbyte* p0, uint p1);

[DllImport("", EntryPoint = "", CallingConvention = CallingConvention.Cdecl, SetLastError = true), SuppressUnmanagedCodeSecurity]
[MethodImpl(MethodImplOptions.Unmanaged)]
public static extern unsafe int VariantCopy(tagVARIANT* p0, tagVARIANT* p1);

/// <summary>
/// Runs the destructor, then frees the memory only when bit 0 of l is set. For example, l = 1
/// destroys and frees, while l = 0 or l = 2 only destroys. The original pointer is returned in both
/// cases, even after it has been freed, so a caller must not dereference it when bit 0 was set.
/// </summary>
internal static unsafe void* CHwndSpinner_DeletingDestructor(CHwndSpinner* b, uint l)
{
    // Destruction must come before the free, because the destructor still reads the object's
    // memory.
    CHwndSpinner_Destructor(b);
    if (((uint)l & (uint)1u) != 0u)
    {
        // This type frees through CObject_delete_1, whereas the two InfoCenter destructors below
        // call delete directly; both paths end in the same import.
        CObject_delete_1((void*)(b));
    }
    void* p = (void*)(b);
    return p;
}
/// <summary>
/// Forwards to the native runtime-class lookup and returns its pointer unchanged.
/// </summary>
internal static unsafe CRuntimeClass* CHwndSpinner_GetRuntimeClass()
{
    CRuntimeClass* b = CHwndSpinner_GetRuntimeClass_1();
    return b;
}
/// <summary>
/// The instance pointer is not consulted, so every instance gets the same static message map from
/// CHwndSpinner_GetThisMessageMap.
/// </summary>
internal static unsafe AFX_MSGMAP* CHwndSpinner_GetMessageMap(CHwndSpinner* b)
{
    AFX_MSGMAP* l = CHwndSpinner_GetThisMessageMap();
    return l;
}
internal static unsafe void CHwndSpinner_OnSize(CWnd* b, uint nType, int cx, int cy)
{
    CWnd_m_hWnd_get_1(b);
}
/// <summary>
/// Thin wrapper that forwards all four arguments to SendMessageW and returns its result.
/// </summary>
internal static unsafe long SendMessage(HWND__* hWnd, uint Msg, ulong wParam, long lParam)
{
    long b = SendMessageW(hWnd, Msg, wParam, lParam);
    return b;
}
internal static unsafe void CObject_Serialize(CObject* b, CArchive* ar)
{
}
internal static unsafe void CObject_AssertValid(CObject* b)
{
}
internal static unsafe void CObject_Dump(CObject* b, CDumpContext* dc)
{
}
internal static unsafe void CWnd_DoDataExchange(CWnd* b, CDataExchange* pDX)
{
}
internal static unsafe void CObject_delete_1(void* p)
{
    delete((p));
}
/// <summary>
/// Same bit 0 rule as CHwndSpinner_DeletingDestructor: destroy always, free only when (l &amp; 1)
/// != 0, and return the pointer either way.
/// </summary>
internal static unsafe void* InfoCenterHost_DeletingDestructor(InfoCenterHost* b, uint l)
{
    InfoCenterHost_Destructor(b);
    if (((uint)l & (uint)1u) != 0u)
    {
        delete((void*)(b));
    }
    void* p = (void*)(b);
    return p;
}
/// <summary>
/// Follows the same destroy-then-optionally-free pattern, keyed on bit 0 of l.
/// </summary>
internal static unsafe void* InfoCenterJournalHost_DeletingDestructor(InfoCenterJournalHost* b, uint l)
{
    InfoCenterJournalHost_Destructor(b);
    if (((uint)l & (uint)1u) != 0u)
    {
        delete((void*)(b));
    }
    void* p = (void*)(b);
    return p;
}
internal static unsafe void InfoCenterHost_SetControl(InfoCenterHost* b, HWND__* control)
{
}
/// <summary>
/// Reads the managed InfoCenter toolbar host's window handle from ComponentManager and reinterprets
/// the IntPtr as a native HWND, so native code can treat the toolbar as an ordinary window.
/// </summary>
internal static unsafe HWND__* InfoCenterHost_GetToolBarHandle(InfoCenterHost* b)
{
    HWND__* handle;
    System.IntPtr toolBarHandle = Autodesk.Windows.ComponentManager.InfoCenterToolBarHost.Handle;
    handle = (HWND__*)toolBarHandle.ToPointer();
    return handle;
}
internal static unsafe void InfoCenterHost_ShowDidYouKnowBalloon(InfoCenterHost* b)
{
    // The explicit cast below passes null through, but it throws InvalidCastException if the
    // palette manager is some other type; the null check that follows covers only the first case.
    Autodesk.Internal.InfoCenter.PaletteMgr paletteManager = null;
    paletteManager = (Autodesk.Internal.InfoCenter.PaletteMgr)Autodesk.Windows.ComponentManager.InfoCenterPaletteManager;
    if (!(((object)paletteManager)!= ((object)null)))
    {
        return;
    }
    // Shows a fixed test balloon. The last argument is a XAML StackPanel string with a main
    // TextBlock and a nested expanded TextBlock, so the markup must remain valid XAML for
    // ShowBalloon to render it.
    paletteManager.ShowBalloon("IC_DYK_1", "Robot", "InfoCenter - Test Did You Know Balloon Notification", "<StackPanel xmlns=\"http://schemas.microsoft.com/winfx/2006/xaml/presentation\"                 xmlns:x=\"http://schemas.microsoft.com/winfx/2006/xaml\"                 xmlns:src=\"clr-namespace:Autodesk.Windows;assembly=AdWindows\"                 Height=\"Auto\" Width=\"Auto\" xml:space=\"preserve\" >                 <TextBlock Width =\"Auto\" Margin=\"0,5,0,5\" TextWrapping=\"Wrap\"                 Background=\"Transparent\" Cursor=\"Arrow\">This is the Main Test message.</TextBlock>                 <StackPanel Height=\"Auto\" Width=\"Auto\">                     <TextBlock Width =\"Auto\" Margin=\"0,5,0,5\" TextWrapping=\"Wrap\"                     Background=\"Transparent\" Cursor=\"Arrow\">This is the Expanded Test Message.</TextBlock>                 </StackPanel>                </StackPanel>");
}
/// <summary>
/// Flips the Did You Know balloon setting. For example, true becomes false, and a second call
/// restores true. It returns silently when no palette manager is registered.
/// </summary>
internal static unsafe void InfoCenterHost_ToggleDidYouKnowBalloons(InfoCenterHost* b)
{
    Autodesk.Internal.InfoCenter.PaletteMgr paletteManager = null;
    paletteManager = (Autodesk.Internal.InfoCenter.PaletteMgr)Autodesk.Windows.ComponentManager.InfoCenterPaletteManager;
    if (!(((object)paletteManager)!= ((object)null)))
    {
        return;
    }
    paletteManager.Configuration.IsEnabledDidYouKnowBalloons = !((bool)paletteManager.Configuration.IsEnabledDidYouKnowBalloons);
}
/// <summary>
/// Handler for toolbar button clicks: it ignores a null sender or null args, then logs the palette
/// index and query text. Debug.WriteLine is compiled only in DEBUG builds, so in release builds
/// this handler has no visible effect.
/// </summary>
internal static void InfoCenterHost_Command_Implementation(object sender, Autodesk.Internal.InfoCenter.InfoToolbarItemClickedEventArgs args)
{
    if (((object)sender)== ((object)null))
    {
        return;
    }
    if (((object)args)== ((object)null))
    {
        return;
    }
    System.Diagnostics.Debug.WriteLine("InfoCenter Toolbar Button Clicked");
    System.Diagnostics.Debug.WriteLine(string.Concat((object)"--PaletteIndex:", (object)args.PaletteIndex));
    System.Diagnostics.Debug.WriteLine((@"--Query:")+(string)args.QueryText);
}
/// <summary>
/// Handler for clicks on individual InfoCenter items. After the same null guards, it logs the
/// item's type (formatted as the InfoServiceItemType enum name), category, group, title and URL,
/// one field per line.
/// </summary>
internal static void InfoCenterHost_Command_Implementation_1(object sender, Autodesk.Internal.InfoCenter.IcLaunchEventArgs args)
{
    if (((object)sender)== ((object)null))
    {
        return;
    }
    if (((object)args)== ((object)null))
    {
        return;
    }
    System.Diagnostics.Debug.WriteLine("InfoCenter Item Clicked");
    System.Diagnostics.Debug.WriteLine((" --Type:")+(object)((object)((Autodesk.Internal.InfoCenter.InfoServiceItemType)args.mIcType)));
    System.Diagnostics.Debug.WriteLine((" --Category:")+(string)args.mCategory);
    System.Diagnostics.Debug.WriteLine((" --Group:")+(string)args.mGroup);
    System.Diagnostics.Debug.WriteLine((" --Title:")+(string)args.mTitle);
    System.Diagnostics.Debug.WriteLine((" --Url:")+(string)args.mUrl);
}
/// <summary>
/// The next three handlers only write a fixed debug message and ignore both of their arguments.
/// </summary>
internal static void InfoCenterHost_InfoCenter_Launched(object b, System.EventArgs l)
{
    System.Diagnostics.Debug.WriteLine("InfoCenter Settings Dialog launched");
}
internal static void InfoCenterHost_ActivePanel_PanelClosed(object b, System.EventArgs l)
{
    System.Diagnostics.Debug.WriteLine("InfoCenter Active Palette Closed");
}
internal static void InfoCenterHost_ActivePanel_PinStateToggled(object b, System.EventArgs l)
{
    System.Diagnostics.Debug.WriteLine("InfoCenter Active Palette Pin State Toggled");
}
/// <summary>
/// Logs the name of the property that changed. Unlike the other handlers, it has no null check on
/// args, so a null args would throw.
/// </summary>
internal static void InfoCenterHost_OnNewItemPropertyChanged(object __unnamed000, System.ComponentModel.PropertyChangedEventArgs args)
{
    System.Diagnostics.Debug.WriteLine((@"Property changed: ")+(string)args.PropertyName);
}
/// <summary>
/// Logs which NotifyCollectionChangedAction occurred on the RSS collection, such as Add or Reset.
/// </summary>
internal static void InfoCenterHost_OnNewRssItemCollectionChanged(object __unnamed000, System.Collections.Specialized.NotifyCollectionChangedEventArgs args)
{
    System.Diagnostics.Debug.WriteLine((@"RSS Collection Changed: ")+args.Action.ToString());
}
internal static void InfoCenterHost_OnSearchItemCollectionChanged(object __unnamed000, System.Collections.Specialized.NotifyCollectionChangedEventArgs args)
{
    System.Diagnostics.Debug.WriteLine((@"Search Collection Changed: ")+args.Action.ToString());
}
/// <summary>
/// Logs a search dropdown click. When SearchAll is true, only the Search ALL line is written;
/// otherwise the group and category chosen for the narrowed search are logged.
/// </summary>
internal static void InfoCenterHost_SearchLocationClicked(object __unnamed000, Autodesk.Internal.InfoCenter.SearchLocationClickedEventArgs args)
{
    bool trueValue = true;
    if (((object)args)== ((object)null))
    {
        return;
    }
    System.Diagnostics.Debug.WriteLine("Search DropDown Item Clicked");
    System.Diagnostics.Debug.WriteLine((" --Query: ")+(string)args.QueryText);
    if (args.SearchAll == trueValue)
    {
        System.Diagnostics.Debug.WriteLine(" --Search ALL");
    }
    else
    {
        System.Diagnostics.Debug.WriteLine((" --Group: ")+(string)args.SearchGroup);
        System.Diagnostics.Debug.WriteLine((" --Category: ")+(string)args.SearchCategory);
    }
}
/// <summary>
/// Allocates a GCHandle with no target and stores its IntPtr in the first eight bytes of b. This
/// slot is what InfoCenterHost_assign_1, get_Value_1, cast_1 and dtor_1 read back, so the ctor must
/// run first.
/// </summary>
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe cb* InfoCenterHost_ctor_1(cb* b)
{
    // A null target is allowed; the object is supplied later through the assign method.
    System.IntPtr m_pHandle = (System.IntPtr)System.Runtime.InteropServices.GCHandle.Alloc((object)null);
    *(long*)(b) = (long)m_pHandle;
    return b;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe void InfoCenterHost_dtor_1(cb* b)
{
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    handle.Free();
    *(long*)(b) = 0;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe cb* InfoCenterHost_assign_1(cb* b, Autodesk.Internal.InfoCenter.InfoToolbar t)
{
    cb* retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    handle.Target = (object)t;
    retVal = (cb*)(b);
    return retVal;
}
/// <summary>
/// Reads the handle's current target and casts it. The result is null before any assign, and an
/// InvalidCastException is thrown if the target is some other type.
/// </summary>
internal static unsafe Autodesk.Internal.InfoCenter.InfoToolbar InfoCenterHost_get_Value_1(cb* b)
{
    Autodesk.Internal.InfoCenter.InfoToolbar retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    retVal = (Autodesk.Internal.InfoCenter.InfoToolbar)handle.Target;
    return retVal;
}
/// <summary>
/// Returns exactly what InfoCenterHost_get_Value_1 returns; it is the conversion-style entry point
/// for the same lookup.
/// </summary>
internal static unsafe Autodesk.Internal.InfoCenter.InfoToolbar InfoCenterHost_cast_1(cb* b)
{
    Autodesk.Internal.InfoCenter.InfoToolbar retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    retVal = (Autodesk.Internal.InfoCenter.InfoToolbar)handle.Target;
    return retVal;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe cc* InfoCenterHost_ctor_2(cc* b)
{
    System.IntPtr m_pHandle = (System.IntPtr)System.Runtime.InteropServices.GCHandle.Alloc((object)null);
    *(long*)(b) = (long)m_pHandle;
    return b;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe void InfoCenterHost_dtor_2(cc* b)
{
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    handle.Free();
    *(long*)(b) = 0;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe cc* InfoCenterHost_assign_2(cc* b, Autodesk.Internal.InfoCenter.PaletteMgr t)
{
    cc* retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    handle.Target = (object)t;
    retVal = (cc*)(b);
    return retVal;
}
/// <summary>
/// Returns the stored PaletteMgr, or null if nothing has been assigned yet.
/// </summary>
internal static unsafe Autodesk.Internal.InfoCenter.PaletteMgr InfoCenterHost_get_Value_2(cc* b)
{
    Autodesk.Internal.InfoCenter.PaletteMgr retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    retVal = (Autodesk.Internal.InfoCenter.PaletteMgr)handle.Target;
    return retVal;
}
internal static unsafe Autodesk.Internal.InfoCenter.PaletteMgr InfoCenterHost_cast_2(cc* b)
{
    Autodesk.Internal.InfoCenter.PaletteMgr retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    retVal = (Autodesk.Internal.InfoCenter.PaletteMgr)handle.Target;
    return retVal;
}
internal static unsafe HostApplicationServices* HostApplicationServices_operator_asgn_1(HostApplicationServices* b, HostApplicationServices* l)
{
    HostApplicationServices* retVal = (HostApplicationServices*)(b);
    return retVal;
}
/// <summary>
/// Delegates element cleanup to the native CPtrArray routine, treating the block as a CPtrArray.
/// </summary>
internal static unsafe void SpinnerArray_dtor_1(cd* b)
{
    CPtrArray_DeleteAllPattern_1((CPtrArray*)(b));
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe ce* RobwinInteropApplicationServices_ctor_1(ce* b)
{
    System.IntPtr m_pHandle = (System.IntPtr)System.Runtime.InteropServices.GCHandle.Alloc((object)null);
    *(long*)(b) = (long)m_pHandle;
    return b;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe void RobwinInteropApplicationServices_dtor_1(ce* b)
{
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    handle.Free();
    *(long*)(b) = 0;
}
internal static unsafe void* Operator_new_1(ulong nSize)
{
    void* retVal = @new((ulong)nSize);
    return retVal;
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe std._Container_base_aux* Container_base_aux_copy_1(std._Container_base_aux* b, std._Container_base_aux* l)
{
    return (std._Container_base_aux*)(b);
}
/// <summary>
/// Fetches the untyped element at nIndex and reinterprets it as a CHwndSpinner pointer. The array
/// must therefore hold only such pointers, as CPtrArray_Add_1 ensures when it is the only way
/// elements are added.
/// </summary>
internal static unsafe CHwndSpinner* CPtrArray_GetAt_1(cd* b, long nIndex)
{
    CHwndSpinner* retVal = (CHwndSpinner*)CPtrArray_InvokeGetAt_1((CPtrArray*)(b), (long)nIndex);
    return retVal;
}
/// <summary>
/// Stores the spinner as an untyped pointer and returns whatever index the native Add reports.
/// </summary>
internal static unsafe long CPtrArray_Add_1(cd* b, CHwndSpinner* newElement)
{
    long retVal = CPtrArray_InvokeAdd_1((CPtrArray*)(b), (void*)(newElement));
    return retVal;
}
/// <summary>
/// Treats the first eight bytes of the converter as a pointer to its wide-character buffer and
/// returns that pointer without copying, so its lifetime is bound to the converter.
/// </summary>
internal static unsafe char* StringToWchar_get_Val_1(StringToWchar* b)
{
    char* retVal = (char*)(*(long*)(b));
    return retVal;
}
/// <summary>
/// Maps a COM failure code onto the matching native exception: this one specific value raises a
/// memory exception, and every other code raises an OLE exception that carries hr.
/// </summary>
internal static void AfxThrowComException(int hr)
{
    if (((int)hr)== (-2147024882))
    {
        AfxThrowMemoryException();
    }
    else
    {
        AfxThrowOleException((int)hr);
    }
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe ATL.fi* IUnknownPtr_IUnknownPtr_1(ATL.fi* b, ATL.fi* lp)
{
    ComPtr_Attach_1((ATL.gh*)(b), *(long*)(lp));
    return b;
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe ATL.fj* IDispatchPtr_IDispatchPtr_1(ATL.fj* b, ATL.fj* lp)
{
    IDispatchPtr_operator_asgn_1((ATL.fk*)(b), (IUnknown*)(*(long*)(lp)));
    return b;
}
/// <summary>
/// Releases the interface held by b when the smart pointer goes away.
/// </summary>
internal static unsafe void IDispatchPtr_dtor_1(ATL.fk* b)
{
    ComPtr_Release_1((ATL.gi*)(b));
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe ATL.CComBSTR* CComBSTR_CComBSTR_2(ATL.CComBSTR* b, ATL.CComBSTR* src)
{
    *(long*)(b) = (long)CComBSTR_Copy_1((ATL.CComBSTR*)(src));
    if (!BSTRT__IsNull((ATL.CComBSTR*)(src))&&BSTRT__IsNull((ATL.CComBSTR*)(b)))
    {
        AfxThrowComException((int)-2147024882);
    }
    ATL.CComBSTR* retVal = (ATL.CComBSTR*)(b);
    return retVal;
}
/// <summary>
/// Produces an independent BSTR. A null source gives null, and otherwise a new string is allocated
/// with the same byte length. Because SysStringByteLen counts bytes rather than characters,
/// embedded nulls and odd byte lengths survive the copy.
/// </summary>
internal static unsafe char* CComBSTR_Copy_1(ATL.CComBSTR* b)
{
    char* retVal;
    if (BSTRT__IsNull((ATL.CComBSTR*)(b)))
    {
        retVal = null;
    }
    else if (*(long*)(b) != (long)0L)
    {
        retVal = SysAllocStringByteLen((sbyte*)(*(long*)(b)), SysStringByteLen((char*)(*(long*)(b))));
    }
    else
    {
        retVal = SysAllocStringByteLen(null, (uint)0u);
    }
    return retVal;
}
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static unsafe bool BSTRT__IsNull(ATL.CComBSTR* b)
{
    bool retVal = ((int)(*(long*)(b)== (long)0L?1:0))!=0;
    return retVal;
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe ATL.CComVariant* CComVariant_CComVariant_2(ATL.CComVariant* b, ATL.CComVariant* varSrc)
{
    *(short*)(b) = (short) 0;
    CComVariant_InternalCopy_1((ATL.CComVariant*)(b), (tagVARIANT*)(varSrc));
    return b;
}
/// <summary>
/// Copies pSrc into b with VariantCopy and returns its HRESULT unchanged instead of throwing.
/// </summary>
internal static unsafe int CComVariant_Copy_1(ATL.CComVariant* b, tagVARIANT* pSrc)
{
    int retVal = VariantCopy((tagVARIANT*)(b), (tagVARIANT*)(pSrc));
    return retVal;
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe ATL.CFileTimeSpan* CFileTimeSpan_CFileTimeSpan_1(ATL.CFileTimeSpan* b, ATL.CFileTimeSpan* span)
{
    *(long*)(b) =*(long*)(span);
    return b;
}
/// <summary>
/// Always returns 0 and has no side effects.
/// </summary>
internal static int _AfxInitManaged()
{
    int retVal = 0;
    return retVal;
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe CDumpContext* CDumpContext_CDumpContext_1(CDumpContext* b, CDumpContext* dcSrc)
{
    return (CDumpContext*)(b);
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe gf* CComPtr_CComPtr_2(gf* b, gf* cp)
{
    CComPtrBase_copy_1((go*)(b), (go*)(cp));
    return (gf*)(b);
}
/// <summary>
/// Forwards the assignment to the native smart-pointer routine and returns b for chaining.
/// </summary>
internal static unsafe ATL.fk* IDispatchPtr_operator_asgn_1(ATL.fk* b, IUnknown* lp)
{
    ComPtr_operator_asgn_1((ATL.gi*)(b), (IUnknown*)(lp));
    return (ATL.fk*)(b);
}
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe go* CComPtrBase_copy_1(go* b, go* cp)
{
    *(long*)(b) =*(long*)(cp);
    CComPtrBase_AddRef_1((go*)(b));
    return (go*)(b);
}
internal static unsafe void CComPtrBase_dtor_1(go* b)
{
    CComPtrBase_Release_1((go*)(b));
}
/// <summary>
/// Builds the fixed default Help menu. Each item takes three strings: a parent id, its own id and
/// its text. Entries with an empty parent are top level, and the two web-page entries name
/// ID_WEB_PAGES, which is the id of the item added just before them. Entries whose id is empty and
/// whose text is separator act as dividers.
/// </summary>
internal static void InitializeHelp()
{
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", "ID_HELP", "Help"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", @"", "separator"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", "ID_TIP_OF_THE_DAY", "Tip of the day"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", "ID_WEB_PAGES", "Web pages"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem("ID_WEB_PAGES", "ID_WEB_PAGE_AUTODESK_USER_GROUP_INTERNATIONAL", "Autodesk User Group International"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem("ID_WEB_PAGES", "ID_WEB_PAGE_STUDENT_COMMUNITY", "Student Community"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", @"", "separator"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", "ID_CUSTOMER_INVOLVEMENT_PROGRAM", "Customer Involvement Program"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", @"", "separator"));
    RobwinRibbon.Module.Help.Add((object)new RobwinRibbon.RMenuItem(@"", "ID_ABOUT", "About"));
    // The ribbon module is initialized only after every item is in its Help list, so the full menu
    // is present when it builds.
    RobwinRibbon.Module.InitializeHelp();
}
/// <summary>
/// Reads the help menu from a flat native string vector, taking one item per three consecutive
/// entries (parent id, id, text). The size should be a multiple of three: for size 6 the loop runs
/// at i = 0 and i = 3 and creates two items.
/// </summary>
internal static unsafe void InitializeHelp(std.ld* help)
{
    RobwinRibbon.RMenuItem menuItem = null;
    for ( ulong i = (ulong) 0; i < std_ld_size_1(help); i+=(ulong) 3)
    {
        // Each native narrow string becomes a managed string through new string(sbyte*), which
        // decodes it with the default ANSI code page.
        menuItem = new RobwinRibbon.RMenuItem(new string(std_cw_c_str_1(std_ld_at_1(help, i))), new string(std_cw_c_str_1(std_ld_at_1(help, i + (ulong) 1))), new string(std_cw_c_str_1(std_ld_at_1(help, i + (ulong) 2))));
        RobwinRibbon.Module.Help.Add((object)menuItem);
    }
    RobwinRibbon.Module.InitializeHelp();
}
/// <summary>
/// Converts the wide, null-terminated name to a managed string and stores it in static ribbon
/// state.
/// </summary>
internal static unsafe void SetHostApplicationName(char* pszAppName)
{
    RobwinRibbon.Module.HostApplicationName =WcharToString((char*)(pszAppName));
}
/// <summary>
/// Wraps the native window handle as an IntPtr so the managed ribbon can use it as its owner
/// window.
/// </summary>
internal static unsafe void SetHostApplicationWindow(HWND__* hwnd)
{
    RobwinRibbon.Module.HostApplicationMainWindow = new IntPtr((void*)(hwnd));
}
/// <summary>
/// U1 marshaling makes the native caller pass a one-byte bool.
/// </summary>
internal static void SetIsCIPEnabled([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool bIsCIPEnable)
{
    Autodesk.Windows.ComponentManager.IsCIPEnabled = bIsCIPEnable;
}
/// <summary>
/// Applies the language name to both the formatting culture and the UI culture of the calling
/// thread only; other threads keep their cultures. An unrecognized name makes the CultureInfo
/// constructor throw CultureNotFoundException before either culture changes.
/// </summary>
internal static unsafe void SetUICulture(char* lang)
{
    string languageName = null;
    languageName =new string((char*)(lang));
    System.Threading.Thread.CurrentThread.CurrentCulture =new System.Globalization.CultureInfo(languageName);
    System.Threading.Thread.CurrentThread.CurrentUICulture =new System.Globalization.CultureInfo(languageName);
}
/// <summary>
/// Asks the update manager for this process to poll immediately, at most once per process lifetime.
/// </summary>
internal static void CheckUpdates()
{
    Autodesk.Private.InfoCenterLib.CommCntrManager manager = null;
    Autodesk.Private.InfoCenterLib.CommCntrController controller = null;
    manager = null;
    if (!Module1.checkOnce)
    {
        return;
    }
    // The flag is cleared before the COM object is created, so a failed creation or a missing
    // manager is never retried.
    Module1.checkOnce = false;
    controller =(Autodesk.Private.InfoCenterLib.CommCntrController)(object)(new Autodesk.Private.InfoCenterLib.CommCntrControllerClass());
    if (!(((object)controller)!= ((object)null)))
    {
        return;
    }
    // The manager is looked up by the current process id, which ties the poll to this application
    // instance.
    manager = (Autodesk.Private.InfoCenterLib.CommCntrManager)((Autodesk.Private.InfoCenterLib.ICommCntrController)controller).GetCommCntrManager((int)System.Diagnostics.Process.GetCurrentProcess().Id);
    if (!(((object)manager)!= ((object)null)))
    {
        return;
    }
    ((Autodesk.Private.InfoCenterLib.ICommCntrManager)manager).PollDataNow();
}
/// <summary>
/// Counts running processes that have the given name. It returns 0 if no array comes back and -1 if
/// the lookup throws, so callers can tell a failure apart from zero matches.
/// </summary>
internal static unsafe int CheckProcessesCount(char* processName)
{
    int count;
    System.Diagnostics.Process[] procs = null;
    try
    {
        procs = (System.Diagnostics.Process[])System.Diagnostics.Process.GetProcessesByName((string)new string((char*)(processName)));
        if (!(((object)procs)!= ((object)null)))
        {
            count = 0;
        }
        else
        {
            count = (int)procs.Length;
        }
    }
    catch (System.Exception )
    {
        count = (int)(-1);
    }
    return count;
}
[System.Diagnostics.DebuggerStepThrough]
internal static unsafe ce* RobwinInteropApplicationServices_assign_1(ce* b, RobwinInteropApplicationServices t)
{
    ce* retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    handle.Target = (object)t;
    retVal = (ce*)(b);
    return retVal;
}
/// <summary>
/// Returns the stored services object, or null before any assign.
/// </summary>
internal static unsafe RobwinInteropApplicationServices RobwinInteropApplicationServices_get_Value_1(ce* b)
{
    RobwinInteropApplicationServices retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    retVal = (RobwinInteropApplicationServices)handle.Target;
    return retVal;
}
internal static unsafe RobwinInteropApplicationServices RobwinInteropApplicationServices_cast_1(ce* b)
{
    RobwinInteropApplicationServices retVal;
    System.IntPtr man = new System.IntPtr(*(long*)(b));
    System.Runtime.InteropServices.GCHandle handle = (System.Runtime.InteropServices.GCHandle)man;
    retVal = (RobwinInteropApplicationServices)handle.Target;
    return retVal;
}
/// <summary>
/// Copies a null-terminated wide string into a new managed string; the native buffer is only read,
/// and the caller still owns it.
/// </summary>
internal static unsafe string WcharToString(char* value)
{
    string retVal =new string((char*)(value));
    return retVal;
}
}
