' Answers Robot version questions by reading RobotApp.ProgramVersion and applying Val, which reads
' only the leading number, so "18.1.0" gives 18.1. Most checks cache their answer in a tri-state
' integer: -1 means not yet read, 0 means false, 1 means true. IsVersion19Point3OrLater and
' IsVersionAbove18 read the version on every call instead. ResetVersionCache returns every flag
' and cachedVersion to -1, so the next calls read the version again.
Namespace RobotVersionChecks
Module RobotVersionCache

    Dim ver18Point1State As Integer = -1
    Private above19State As Integer = -1
    Private ver19Point5PlusState As Integer = -1
    Private ver19Point3State As Integer = -1
    Private ver19Point5State As Integer = -1
    Private ver20State As Integer = -1

    Sub ResetVersionCache()
        ver18Point1State = -1
        above19State = -1
        ver19Point5PlusState = -1
        ver19Point3State = -1
        ver19Point5State = -1
        ver20State = -1
        cachedVersion = -1
    End Sub

    Function IsVersion18Point1OrLater() As Boolean
        Dim pos As Integer ' pozycja VAL

        ' returns true if RSA or higher

        Dim mtst As String
        Dim ptch As String

        IsVersion18Point1OrLater = False

        ' check RSA
        If ver18Point1State >= 0 Then
            If ver18Point1State > 0 Then IsVersion18Point1OrLater = True
        Else
            ' set RSA FLAG
            mtst = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            ' Any version whose leading number exceeds 18 passes here, for example "18.1.0" (18.1)
            ' or "19.0".
            If Val(mtst) > 18 Then IsVersion18Point1OrLater = True

            ' Reached only for strings like "18.0.x" or "18". The text after the second dot
            ' decides the result: "18.0.1" gives "1" and returns True, "18.0.0" returns False, and
            ' "18" has no dot and returns False.
            If Val(mtst) = 18 Then
                pos = 1
                pos = InStr(pos, mtst, ".", CompareMethod.Text)
                If pos > 0 Then pos = InStr(pos + 1, mtst, ".", CompareMethod.Text)
                If pos > 0 Then
                    ptch = Right(mtst, Len(mtst) - pos)
                    If Len(ptch) > 0 Then
                        If Val(ptch) >= 1 Then IsVersion18Point1OrLater = True
                    End If
                End If
            End If

            If IsVersion18Point1OrLater Then ver18Point1State = 1 Else ver18Point1State = 0
        End If
    End Function

    Function IsVersionAbove19() As Boolean
        Dim msver As String

        ' returns true if RSA 19 or higher
        IsVersionAbove19 = False

        ' check RSA
        If above19State >= 0 Then
            If above19State > 0 Then IsVersionAbove19 = True
        Else
            ' set RSA FLAG
            msver = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            ' "19.0.2" reads as 19 and fails, while "19.1" reads as 19.1 and passes.
            If Val(msver) > 19 Then IsVersionAbove19 = True
            If IsVersionAbove19 Then above19State = 1 Else above19State = 0
        End If
    End Function

    Function IsVersion19Point3OrLater() As Boolean
        Dim msver As String
        msver = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
        IsVersion19Point3OrLater = False
        ' Not cached; the version string is read on each call.
        If Val(msver) >= 19.3 Then IsVersion19Point3OrLater = True
    End Function

    Function IsVersion19Point3OrLaterCached() As Boolean
        Dim tmp As String

        ' returns true for 19.3 version atleast
        IsVersion19Point3OrLaterCached = False

        ' check RobotVersion
        If ver19Point3State >= 0 Then
            If ver19Point3State > 0 Then IsVersion19Point3OrLaterCached = True
        Else
            ' set RSA FLAG
            tmp = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            ' Same test as IsVersion19Point3OrLater, with the result kept in ver19Point3State.
            If Val(tmp) >= 19.3 Then IsVersion19Point3OrLaterCached = True
            If IsVersion19Point3OrLaterCached Then ver19Point3State = 1 Else ver19Point3State = 0
        End If
    End Function

    Function IsVersionAbove18() As Boolean
        Dim tmp As String
        tmp = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
        IsVersionAbove18 = False
        ' Not cached; the version string is read on each call.
        If Val(tmp) > 18 Then IsVersionAbove18 = True
    End Function

    Function IsVersion19Point5Plus() As Boolean
        Dim pos As Integer ' pozycja VAL
        Dim pos1 As Integer ' pozycja VAL
        ' returns true if RSA or higher
        Dim mtst As String
        Dim ptch As String

        IsVersion19Point5Plus = False

        ' check RSA
        If ver19Point5PlusState >= 0 Then
            If ver19Point5PlusState > 0 Then IsVersion19Point5Plus = True
        Else
            ' set RSA FLAG
            mtst = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            ' Leading numbers above 19, such as 19.5 from "19.5.0", pass immediately.
            If Val(mtst) > 19 Then IsVersion19Point5Plus = True

            If Val(mtst) = 19 Then
                pos = 1
                pos = InStr(pos, mtst, ".", CompareMethod.Text)
                If pos > 0 Then pos = InStr(pos + 1, mtst, ".", CompareMethod.Text)
                If pos > 0 Then
                    pos1 = InStr(pos + 1, mtst, ".", CompareMethod.Text)
                    If pos1 > 0 Then
                        ptch = Mid(mtst, pos + 1, pos1 - pos - 1)
                    Else
                        ptch = Right(mtst, Len(mtst) - pos)
                    End If
                    If Len(ptch) > 0 Then
                        If Val(ptch) >= 5 Then IsVersion19Point5Plus = True
                    End If
                End If
            End If

            If IsVersion19Point5Plus Then ver19Point5PlusState = 1 Else ver19Point5PlusState = 0
        End If
    End Function

    Function IsVersion19Point5OrNewer() As Boolean
        Dim pos As Integer ' pozycja VAL
        Dim pos1 As Integer ' pozycja VAL
        ' returns true if RSA or higher
        Dim mtst As String
        Dim ptch As String

        IsVersion19Point5OrNewer = False

        ' check RSA
        If ver19Point5State >= 0 Then
            If ver19Point5State > 0 Then IsVersion19Point5OrNewer = True
        Else
            ' set RSA FLAG
            mtst = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            ' Same parsing as IsVersion19Point5Plus, with its own cache flag ver19Point5State.
            If Val(mtst) > 19 Then IsVersion19Point5OrNewer = True

            If Val(mtst) = 19 Then
                pos = 1
                pos = InStr(pos, mtst, ".", CompareMethod.Text)
                If pos > 0 Then pos = InStr(pos + 1, mtst, ".", CompareMethod.Text)
                If pos > 0 Then
                    pos1 = InStr(pos + 1, mtst, ".", CompareMethod.Text)
                    If pos1 > 0 Then
                        ptch = Mid(mtst, pos + 1, pos1 - pos - 1)
                    Else
                        ptch = Right(mtst, Len(mtst) - pos)
                    End If
                    If Len(ptch) > 0 Then
                        If Val(ptch) >= 5 Then IsVersion19Point5OrNewer = True
                    End If
                End If
            End If

            If IsVersion19Point5OrNewer Then ver19Point5State = 1 Else ver19Point5State = 0
        End If
    End Function

    Function IsVersion20OrLater() As Boolean
        Dim mtst As String
        ' return true if RSA 20 and higher
        IsVersion20OrLater = False

        ' check RSA
        If ver20State >= 0 Then
            If ver20State > 0 Then IsVersion20OrLater = True
        Else
            ' set RSA FLAG
            mtst = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            ' "20" and "20.0.1" both read as 20 and pass.
            If Val(mtst) >= 20 Then IsVersion20OrLater = True
            If IsVersion20OrLater Then ver20State = 1 Else ver20State = 0
        End If
    End Function

    ''' <summary>
    ''' -1 marks "not read". Any value Val returns is at least 0, so even 0 from a non-numeric
    ''' string is cached.
    ''' </summary>
    Private cachedVersion As Double = -1

    Function IsVersion20Point6OrLater() As Boolean
        Dim vm As Double
        vm = GetVersionNumber()
        IsVersion20Point6OrLater = False
        ' "20.6.1" reads as 20.6 and passes, while "20.5" fails.
        If vm >= 20.6 Then IsVersion20Point6OrLater = True
    End Function

    Function GetVersionNumber() As Double
        Dim mtst As String

        If cachedVersion >= 0 Then
            GetVersionNumber = cachedVersion
            Exit Function
        End If

        mtst = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
        GetVersionNumber = Val(mtst)
        cachedVersion = GetVersionNumber
    End Function
End Module
End Namespace
