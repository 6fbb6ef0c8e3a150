' Gathers the numeric constants, structure layouts and Declare statements through which the
' program reaches user32, kernel32, shell32 and advapi32, plus three small helpers built on them.
' SetRegistryValue picks one of the two RegSetValueExA overloads from the value type. IsKeyDown
' tests one bit of the byte GetKeyState returns. AppendLogLine writes to a log file whose path and
' on/off flag persist between calls in Static locals. It must be called once with a file name
' before any text is written, because until then its stored path is empty and each call does
' nothing. Option Compare Text makes the module's string comparisons ignore case.
Option Compare Text

Imports System.Runtime.InteropServices

Namespace InputHooks
''' <summary>
''' Module members are shared, so every caller in the program sees the same Declare entries and the
''' same Static state inside AppendLogLine.
''' </summary>
Module NativeMethods
#Region "Constants"
    ''' <summary>
    ''' Virtual-key codes, typed Short to match the parameter of GetKeyState and IsKeyDown.
    ''' </summary>
    Public Const KeyScrollLock As Short = 145
    Public Const KeyOemFunction As Short = 146
    Public Const KeyLeftShift As Short = 160
    Public Const KeyRightShift As Short = 161
    Public Const KeyLeftControl As Short = 162
    Public Const KeyRightControl As Short = 163
    Public Const KeyLeftMenu As Short = 164
    Public Const KeyRightMenu As Short = 165
    ''' <summary>
    ''' Letter keys share their codes with the uppercase character codes, so KeyP and KeyT are 80
    ''' and 84, the same as Asc("P") and Asc("T").
    ''' </summary>
    Public Const KeyP As Short = 80
    Public Const KeyT As Short = 84
    Public Const FlagNone As Short = 0
    Public Const FlagBitOne As Short = 1
    Public Const ResultError As Short = -1
    Public Const ResultCancel As Short = -2
    Public Const RegistryTypeString As Short = 1
    Public Const ShowMinimized As Short = 2
    ''' <summary>
    ''' These carry decimal values, not single bits, so Or and + can give different results: 10 Or
    ''' 40 gives 42, while 10 + 40 gives 50.
    ''' </summary>
    Public Const FlagValue4 As Short = 4
    Public Const FlagValue10 As Short = 10
    Public Const FlagValue20 As Short = 20
    Public Const FlagValue40 As Short = 40
    Public Const FlagValue80 As Short = 80
    Public Const FlagValue100 As Short = 100
    Public Const FlagValue200 As Short = 200
    Public Const FlagValue400 As Short = 400
    Public Const FlagValue800 As Short = 800
    Public Const FlagValue1000 As Short = 1000
    Public Const FlagValue2000 As Short = 2000
    Public Const ModeTwo As Short = 2
    Public Const ModeSeven As Short = 7
    ''' <summary>
    ''' FlagBit29 is 2 to the 29th power, one set bit, and FlagBit26, FlagBit27 and FlagBit20 below
    ''' are likewise 2^26, 2^27 and 2^20.
    ''' </summary>
    Public Const FlagBit29 As Integer = 536870912
    Public Const MessageNone As Short = 0
    Public Const MessageMouseMove513 As Short = 513
    Public Const MessageLeftButtonDown As Short = 514
    Public Const CommandOne As Short = 1
    Public Const CommandTwo As Short = 2
    Public Const CommandThree As Short = 3
    Public Const CommandFive As Short = 5
    Public Const CommandSix As Short = 6
    Public Const CommandSeven As Short = 7
    Public Const CommandEight As Short = 8
    Public Const CommandNine As Short = 9
    Public Const CommandTen As Short = 10
    Public Const StyleFlag512 As Short = 512
    Public Const StyleFlag1024 As Short = 1024
    Public Const StyleFlag2048 As Short = 2048
    Public Const StyleFlag4096 As Short = 4096
    Public Const StyleFlag8192 As Short = 8192
    Public Const FlagBit26 As Integer = 67108864
    Public Const FlagBit27 As Integer = 134217728
    Public Const OptionOne As Short = 1
    Public Const OptionTwo As Short = 2
    Public Const OptionFour As Short = 4
    Public Const OptionEight As Short = 8
    Public Const OptionTen As Short = 10
    Public Const OptionTwenty As Short = 20
    Public Const OptionForty As Short = 40
    Public Const OptionEighty As Short = 80
    Public Const OptionHundred As Short = 100
    Public Const OptionTwoHundred As Short = 200
    Public Const OptionFourHundred As Short = 400
    Public Const SizeTwenty As Short = 20
    Public Const SizeTwoHundred As Short = 200
    Public Const LevelOne As Short = 1
    Public Const LevelTwo As Short = 2
    Public Const LevelThree As Short = 3
    ''' <summary>
    ''' LevelThreeAlt and LevelFiveAlt hold the same values as LevelThree and LevelFive, so a
    ''' comparison against either name of a pair matches the same input.
    ''' </summary>
    Public Const LevelThreeAlt As Short = 3
    Public Const LevelFour As Short = 4
    Public Const LevelFive As Short = 5
    Public Const LevelFiveAlt As Short = 5
    Public Const LevelEight As Short = 8
    Public Const LevelNine As Short = 9
    Public Const EventCode257 As Short = 257
    Public Const EventCode258 As Short = 258
    Public Const EventCode261 As Short = 261
    Public Const EventCode513 As Short = 513
    Public Const EventCode515 As Short = 515
    Public Const IndexTen As Short = 10
    Public Const IndexEleven As Short = 11
    Public Const IndexTwelve As Short = 12
    Public Const IndexThirteen As Short = 13
    ''' <summary>
    ''' CodeMinShort is the smallest value a Short can hold; it fits the Short type only because it
    ''' is exactly that minimum.
    ''' </summary>
    Public Const CodeMinShort As Short = -32768
    Public Const IndexSixteen As Short = 16
    Public Const IndexSeventeen As Short = 17
    Public Const CursorCode32512 As Short = 32512
    Public Const CursorCode32513 As Short = 32513
    Public Const CursorCode32514 As Short = 32514
    Public Const CursorCode32515 As Short = 32515
    Public Const CursorCode32516 As Short = 32516
    Public Const IconCode32640 As Short = 32640
    Public Const IconCode32641 As Short = 32641
    Public Const IconCode32642 As Short = 32642
    Public Const IconCode32643 As Short = 32643
    Public Const IconCode32644 As Short = 32644
    Public Const IconCode32645 As Short = 32645
    ''' <summary>
    ''' Passed by SetRegistryValue as the reserved argument of RegSetValueExA, which the API
    ''' requires to be zero.
    ''' </summary>
    Public Const RegistryReserved As Integer = 0
    Public Const HookTypeOne As Integer = 1
    Public Const HookTypeTwo As Integer = 2
    Public Const HookTypeThree As Integer = 3
    Public Const HookTypeFour As Integer = 4
    Public Const HookTypeFive As Integer = 5
    Public Const ModeSixteen As Integer = 16
    Public Const ModeThirtyTwo As Integer = 32
    Public Const ModeFortyEight As Integer = 48
    Public Const ModeSixtyFour As Integer = 64
    ''' <summary>
    ''' IsKeyDown masks the GetKeyState byte with this value, so only bit 7 of that byte decides the
    ''' result.
    ''' </summary>
    Public Const KeyDownBit As Integer = 128
    Public Const MaskFortyEight As Integer = 48
    Public Const MaskSixteen As Integer = 16
    Public Const MaskSixtyFour As Integer = 64
    Public Const MaskSixteenAlt As Integer = 16
    Public Const WindowStyleNone As Integer = 0
    Public Const WindowStyle256 As Integer = 256
    Public Const WindowStyle512 As Integer = 512
    Public Const WindowStyle768 As Integer = 768
    Public Const ExtendedStyleNone As Integer = 0
    Public Const ExtendedStyle4096 As Integer = 4096
    Public Const ExtendedStyle8192 As Integer = 8192
    Public Const ExtendedStyle16384 As Integer = 16384
    Public Const ExtendedStyle32768 As Integer = 32768
    Public Const ExtendedStyle65536 As Integer = 65536
    Public Const ExtendedStyle131072 As Integer = 131072
    Public Const ExtendedStyle262144 As Integer = 262144
    Public Const ExtendedStyle524288 As Integer = 524288
    Public Const ExtendedStyle1048576 As Integer = 1048576
    Public Const ActionOne As Integer = 1
    Public Const ActionTwo As Integer = 2
    Public Const ActionThree As Integer = 3
    Public Const ActionFour As Integer = 4
    Public Const ActionFive As Integer = 5
    Public Const ActionSix As Integer = 6
    Public Const ActionSeven As Integer = 7
    Public Const ActionEight As Integer = 8
    Public Const ActionNine As Integer = 9
    Public Const KeyStateNone As Short = 0
    Public Const KeyStateOne As Short = 1
    Public Const KeyStateTwo As Short = 2
    Public Const KeyState128 As Short = 128
    Public Const KeyState129 As Short = 129
    ''' <summary>
    ''' KeyState129Alt repeats the value of KeyState129, so tests against the two names cannot tell
    ''' inputs apart.
    ''' </summary>
    Public Const KeyState129Alt As Short = 129
    Public Const KeyState134 As Short = 134
    Public Const KeyState136 As Short = 136
    Public Const KeyState255 As Short = 255
    Public Const KeyState130 As Short = 130
    Public Const KeyState177 As Short = 177
    Public Const KeyState178 As Short = 178
    Public Const KeyState161 As Short = 161
    Public Const KeyState162 As Short = 162
    Public Const KeyState163 As Short = 163
    Public Const KeyState222 As Short = 222
    Public Const KeyState238 As Short = 238
    Public Const KeyState204 As Short = 204
    Public Const KeyState77 As Short = 77
    Public Const KeyState186 As Short = 186
    Public Const FlagBit20 As Integer = 1048576
    Public Const FlagBit5 As Integer = 32
    Public Const BitOne As Short = 1
    Public Const BitTwo As Short = 2
    Public Const BitFour As Short = 4
    Public Const BitEight As Short = 8
    Public Const BitSixteen As Short = 16
    Public Const BitThirtyTwo As Short = 32
    Public Const BitSixtyFour As Short = 64
    Public Const BitOneTwentyEight As Short = 128
    Public Const BitTwoFiftySix As Short = 256
    Public Const SelectorZero As Short = 0
    Public Const SelectorOne As Short = 1
    Public Const SelectorTwo As Short = 2
    Public Const SelectorThree As Short = 3
    Public Const SelectorFour As Short = 4
    Public Const SelectorFive As Short = 5
    Public Const SelectorSix As Short = 6
    Public Const SelectorSeven As Short = 7
    Public Const SelectorEight As Short = 8
    Public Const SelectorNine As Short = 9
    Public Const SelectorTen As Short = 10
    Public Const SelectorEleven As Short = 11
    Public Const SelectorTwelve As Short = 12
    Public Const SelectorThirteen As Short = 13
    Public Const SelectorFourteen As Short = 14
    Public Const SelectorFifteen As Short = 15
    Public Const SelectorSixteen As Short = 16
    Public Const SelectorSeventeen As Short = 17
    Public Const SelectorEighteen As Short = 18
    Public Const SelectorNineteen As Short = 19
    Public Const SelectorTwenty As Short = 20
    Public Const SelectorTwentyOne As Short = 21
    Public Const SelectorTwentyTwo As Short = 22
    Public Const SelectorTwentyThree As Short = 23
    Public Const SelectorTwentyFour As Short = 24
    Public Const SelectorTwentySix As Short = 26
    Public Const SelectorTwentySeven As Short = 27
    Public Const SelectorTwentyEight As Short = 28
    Public Const ModifierOne As Short = 1
    Public Const ModifierFifteen As Short = 15
    Public Const ModifierSixteen As Short = 16
    ''' <summary>
    ''' ModifierTwentyA, ModifierTwentyB and ModifierTwentyC all equal 20 and are interchangeable
    ''' wherever they are compared.
    ''' </summary>
    Public Const ModifierTwentyA As Short = 20
    Public Const ModifierTwentyB As Short = 20
    Public Const ModifierTwentyC As Short = 20
    Public Const ModifierFive As Short = 5
    Public Const ReturnOne As Integer = 1
    Public Const RegistryTypeDword As Integer = 4
    ''' <summary>
    ''' These are the four lowest Integer values; read as unsigned 32-bit numbers they run from
    ''' 2147483648 to 2147483651, which is how the Integer handle parameters below carry them.
    ''' </summary>
    Public Const ReturnMinInt As Integer = -2147483648
    Public Const ReturnMinIntPlusOne As Integer = -2147483647
    Public Const ReturnMinIntPlusTwo As Integer = -2147483646
    Public Const ReturnMinIntPlusThree As Integer = -2147483645
    Public Const TypeZero As Short = 0
    Public Const TypeOne As Short = 1
    Public Const TypeTwo As Short = 2
    Public Const TypeThree As Short = 3
    Public Const TypeFour As Short = 4
    Public Const TypeFive As Short = 5
    Public Const TypeSix As Short = 6
    Public Const TypeSeven As Short = 7
    Public Const TypeEight As Short = 8
    Public Const TypeEightySeven As Short = 87
    Public Const TypeTwo59 As Short = 259
    Public Const TypeSixtyThree As Short = 63
    Public Const FlagBit131097 As Integer = 131097
    Public Const CountZero As Short = 0
#End Region

    'Declarations for REX system functions

    Public Structure Bounds
        ''' <summary>
        ''' Four Integer edges in the same order as Rect, so the two structures share one 16-byte
        ''' layout.
        ''' </summary>
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure
    ''' <summary>
    ''' GetWindowRect fills this ByRef in field order, so left, top, right and bottom must keep
    ''' their order and Integer width.
    ''' </summary>
    Public Structure Rect
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure
    ''' <summary>
    ''' Marshalling follows declaration order, so reordering fields or changing their widths shifts
    ''' every later field for native code that reads the structure.
    ''' </summary>
    Public Structure WindowApiState
        Public cb As Integer
        Public lpReserved As String
        Public lpDesktop As String
        Public lpTitle As String
        Public dwX As Integer
        Public dwY As Integer
        Public dwXSize As Integer
        Public dwYSize As Integer
        Public dwXCountChars As Integer
        Public dwYCountChars As Integer
        Public dwFillAttribute As Integer
        Public dwFlags As Integer
        Public wShowWindow As Short
        Public cbReserved2 As Short
        Public lpReserved2 As Integer
        Public hStdInput As Integer
        Public hStdOutput As Integer
        Public hStdError As Integer
    End Structure
 
#Region "REX system functions"
    ''' <summary>
    ''' A hook procedure returns this call's result so the hooks installed after it still receive
    ''' the event.
    ''' </summary>
    Public Declare Function CallNextHookEx Lib "user32" (ByVal hookHandle As Integer, ByVal code As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Declare Function UnhookWindowsHookEx Lib "user32" (ByVal hookHandle As Integer) As Integer

    ''' <summary>
    ''' Its return value is the handle that CallNextHookEx and UnhookWindowsHookEx take; 0 means no
    ''' hook was installed.
    ''' </summary>
    Public Declare Function SetWindowsHookExA Lib "user32" (ByVal hookType As Integer, ByVal hookProc As Integer, ByVal moduleHandle As Integer, ByVal threadId As Integer) As Integer

    ''' <summary>
    ''' The caller pre-fills buffer to the given size; the function writes the path into it and
    ''' returns the number of characters, so the string must be cut to that length.
    ''' </summary>
    Public Declare Function GetSystemDirectoryA Lib "kernel32" (ByVal buffer As String, ByVal size As Integer) As Integer

    Public Declare Function GetSysColor Lib "user32" (ByVal index As Short) As Integer

    Public Declare Function SetCursor Lib "user32" (ByVal cursorHandle As Short) As Short

    ''' <summary>
    ''' Declared as Byte, so only the low eight bits of the key state reach IsKeyDown.
    ''' </summary>
    Public Declare Function GetKeyState Lib "user32" (ByVal virtualKey As Short) As Byte

    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hwndInsertAfter As Integer, ByVal x As Short, ByVal y As Short, ByVal cx As Short, ByVal cy As Short, ByVal flags As Short) As Integer

    Public Declare Function WinHelpA Lib "user32" (ByVal hwnd As Integer, ByVal helpFile As String, ByVal command As Short, ByVal data As Integer) As Integer

    Public Declare Function SetParent Lib "user32" (ByVal childHandle As Integer, ByVal newParentHandle As Integer) As Integer

    Public Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Function GetTopWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Function SetActiveWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Function FindWindowExA Lib "user32" (ByVal parentHandle As Integer, ByVal childAfter As Integer, ByVal className As String, ByVal windowName As String) As Integer

    ''' <summary>
    ''' ByRef lets the API write the window's screen coordinates straight into the caller's Rect.
    ''' </summary>
    Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef windowRect As NativeMethods.Rect) As Integer

    Public Declare Function SetLayeredWindowAttributes Lib "user32" (ByVal hwnd As Integer, ByVal colorKey As Integer, ByVal alpha As Byte, ByVal flags As Integer) As Integer

    ''' <summary>
    ''' No A suffix is given; Declare uses ANSI by default, and the runtime binds to the A export
    ''' when no exact name exists.
    ''' </summary>
    Public Declare Function GetModuleHandle Lib "kernel32" (ByVal moduleName As String) As Integer

    Public Declare Function ShellExecuteA Lib "shell32" (ByVal hwnd As Integer, ByVal operation As String, ByVal file As String, ByVal parameters As String, ByVal directory As String, ByVal showCommand As Integer) As Integer

    Public Declare Function WinExec Lib "kernel32" (ByVal commandLine As String, ByVal showCommand As Short) As Short

    Public Declare Function MessageBoxA Lib "user32" (ByVal hwnd As Integer, ByVal text As String, ByVal caption As String, ByVal style As Integer) As Integer

    Public Declare Function SetCurrentDirectoryA Lib "kernel32" (ByVal path As String) As Integer

    Public Declare Function GetProcessWorkingSetSize Lib "kernel32" (ByVal processHandle As Integer, ByRef minimumSize As Integer, ByRef maximumSize As Integer) As Integer

    Public Declare Function GetExitCodeProcess Lib "kernel32" (ByVal processHandle As Integer, ByRef exitCode As Integer) As Integer

    Public Declare Function GetCurrentThreadId Lib "kernel32" () As Integer

    Public Declare Function GetCurrentThread Lib "kernel32" () As Integer

    Public Declare Function TerminateThread Lib "kernel32" (ByVal threadHandle As Integer, ByVal exitCode As Integer) As Integer

    Public Declare Function OpenProcess Lib "kernel32" (ByVal desiredAccess As Integer, ByVal inheritHandle As Short, ByVal processId As Integer) As Integer

    Public Declare Function TerminateProcess Lib "kernel32" (ByVal processHandle As Integer, ByVal exitCode As Integer) As Integer

    Public Declare Function GetCurrentProcessId Lib "kernel32" () As Integer

    Public Declare Function GetCurrentProcess Lib "kernel32" () As Integer

    Public Declare Function CloseHandle Lib "kernel32" (ByVal handle As Integer) As Integer

    Public Declare Sub Sleep Lib "kernel32" (ByVal milliseconds As Integer)

#End Region

#Region "Registry API Declarations"
    ''' <summary>
    ''' The Alias binds this name to the ANSI entry point, matching the String parameter.
    ''' </summary>
    Public Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal libraryName As String) As Integer

    Public Declare Sub FreeLibrary Lib "kernel32" (ByVal libraryHandle As Integer)

    Public Declare Function GetProcAddress Lib "kernel32" (ByVal moduleHandle As Integer, ByVal procName As String) As Integer

    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal keyHandle As Integer) As Integer

    Public Declare Function RegCreateKeyExA Lib "advapi32.dll" (ByVal keyHandle As Integer, ByVal subKey As String, ByVal reserved As Integer, ByVal className As String, ByVal options As Integer, ByVal desiredAccess As Integer, ByVal securityAttributes As Integer, ByRef resultHandle As Integer, ByRef disposition As Integer) As Integer

    Public Declare Function RegOpenKeyExA Lib "advapi32.dll" (ByVal keyHandle As Integer, ByVal subKey As String, ByVal options As Integer, ByVal desiredAccess As Integer, ByRef resultHandle As Integer) As Integer

    ''' <summary>
    ''' The String overload receives text data; the caller sizes the string first and dataSize
    ''' returns the bytes written.
    ''' </summary>
    Public Declare Function RegQueryValueExA Lib "advapi32.dll" (ByVal keyHandle As Integer, ByVal valueName As String, ByVal reserved As Integer, ByRef valueType As Integer, ByVal data As String, ByRef dataSize As Integer) As Integer

    ''' <summary>
    ''' This overload takes the data ByRef as an Integer, so a 4-byte value lands straight in the
    ''' caller's variable.
    ''' </summary>
    Public Declare Function RegQueryValueExA Lib "advapi32.dll" (ByVal keyHandle As Integer, ByVal valueName As String, ByVal reserved As Integer, ByRef valueType As Integer, ByRef data As Integer, ByRef dataSize As Integer) As Integer

    ''' <summary>
    ''' Data is passed ByVal as an Integer, so a caller can pass 0 as a null data pointer and get
    ''' back only valueType and the needed dataSize.
    ''' </summary>
    Public Declare Function RegQueryValueExNull Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal keyHandle As Integer, ByVal valueName As String, ByVal reserved As Integer, ByRef valueType As Integer, ByVal data As Integer, ByRef dataSize As Integer) As Integer

    ''' <summary>
    ''' String overload: dataSize must count the trailing Chr(0) that SetRegistryValue appends.
    ''' </summary>
    Public Declare Function RegSetValueExA Lib "advapi32.dll" (ByVal keyHandle As Integer, ByVal valueName As String, ByVal reserved As Integer, ByVal valueType As Integer, ByVal data As String, ByVal dataSize As Integer) As Integer

    ''' <summary>
    ''' ByRef Integer overload: the API reads the Integer's four bytes from the caller's variable.
    ''' </summary>
    Public Declare Function RegSetValueExA Lib "advapi32.dll" (ByVal keyHandle As Integer, ByVal valueName As String, ByVal reserved As Integer, ByVal valueType As Integer, ByRef data As Integer, ByVal dataSize As Integer) As Integer

    ''' <summary>
    ''' Writes value under valueName in an already open key; the ByRef parameters are only read, and
    ''' the result is whatever RegSetValueExA returns.
    ''' </summary>
    Public Function SetRegistryValue(ByVal keyHandle As Integer, ByRef valueName As String, ByRef valueType As Integer, ByRef value As Object) As Integer

        ' Stays 0 when valueType matches neither case, so the function then returns 0 without
        ' writing anything.
        Dim result As Integer
        Dim text As String
        Dim number As Integer
        Select Case valueType
            Case RegistryTypeString 'REG_SZ
                ' Appending Chr(0) makes the terminator part of the stored data: "abc" becomes
                ' four characters and Len reports 4; a Nothing value turns into Chr(0) alone with
                ' length 1.
                text = value & Chr(0)
                result = RegSetValueExA(keyHandle, valueName, RegistryReserved, valueType, text, Len(text))
            Case RegistryTypeDword 'REG_DWORD
                ' CInt rounds halves to even, so 2.5 stores 2 and 3.5 stores 4; text that is not
                ' numeric throws InvalidCastException before any write.
                number = CInt(value)
                ' The size is fixed at 4 because the Integer overload sends exactly one 32-bit
                ' value.
                result = RegSetValueExA(keyHandle, valueName, RegistryReserved, valueType, number, 4)
        End Select
        ' Assigning to the function name sets the return value.
        SetRegistryValue = result
    End Function


    ''' <summary>
    ''' Returns True only when bit 7 of the key-state byte is set, whatever the other bits hold.
    ''' </summary>
    Public Function IsKeyDown(ByVal virtualKey As Short) As Boolean
        Dim state As Byte
        ' And leaves only bit 7, so state is either 0 or 128: a byte of 129 gives 128, and a byte
        ' of 1 gives 0.
        state = GetKeyState(virtualKey) And KeyDownBit
        ' Exit Function returns at once so the False assignment below is skipped.
        If state = KeyDownBit Then
            IsKeyDown = True
            Exit Function
        End If
        IsKeyDown = False
    End Function

#End Region

#Region "Debug Window Printing File"
    ''' <summary>
    ''' Two modes in one call: a non-empty fileName starts a new log and writes nothing, while an
    ''' empty fileName appends text to the stored log.
    ''' </summary>
    Public Sub AppendLogLine(ByRef text As String, Optional ByRef fileName As String = "", Optional ByRef enableLogging As Boolean = False)
        'UPGRADE_WARNING: Static has a new behavior.
        Static logFilePath As String
        'UPGRADE_WARNING: Static has a new behavior.
        Static printDebug As Boolean

        ' Nothing and "" compare equal in Visual Basic, so an omitted fileName always takes the
        ' append branch.
        If fileName <> "" Then  ' to start a new file
            ' enableLogging defaults to False, so starting a file without passing it turns logging
            ' off until the next call with a file name.
            printDebug = enableLogging
            logFilePath = fileName
            ' Dir returns "" when no file matches, so Kill runs only on an existing file, and each
            ' new start empties the log.
            If Dir(logFilePath) <> "" Then Kill(logFilePath)
        ElseIf logFilePath <> "" And printDebug Then
            ' File number 1 is opened and closed on every call, so the log is never held open
            ' between lines.
            FileOpen(1, logFilePath, OpenMode.Append, OpenAccess.Write)
            ' PrintLine adds a line break after the text, giving one log line per call.
            PrintLine(1, text)
            FileClose(1)
        End If
    End Sub
#End Region

End Module
End Namespace
