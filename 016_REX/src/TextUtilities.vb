' Shared string helpers that decode Base64 into UTF-16 text and complement the low byte of each
' character.
Imports System.Text

Friend Class TextUtilities

    Private Shared m_bEnabled As Boolean
    Private Shared m_bWasError As Boolean = False
    Private Shared m_bEnded As Boolean = False
    Private Shared m_bFullLog As Boolean = False

    Friend Shared Sub ApplyFlag(ByVal g_set As Boolean)

    End Sub

    Friend Shared Function DecodeBase64(ByVal data As String) As String
        Dim toEncodeAsBytes As Byte() = Convert.FromBase64String(data)
        Dim returnValue As String = Encoding.Unicode.GetString(toEncodeAsBytes, 0, toEncodeAsBytes.Length)
        Return returnValue
    End Function

    Friend Shared Function InvertChars(ByVal str As String) As String
        Dim pass As String = ""
        Dim i As Integer
        For i = 0 To str.Length - 1
            ' Only the low 8 bits are used. For example, 'A' (65) becomes ChrW(190), and applying
            ' the function twice restores characters below 256.
            pass = pass & ChrW(255 - (AscW(str(i)) And &HFF))
        Next
        Return pass
    End Function

    Friend Shared Function ReturnZero() As Integer
        ' Nothing converts to 0 for an Integer.
        Return Nothing
    End Function

    Friend Shared Sub DoNothing()

    End Sub

    Friend Shared Function ReturnNull() As Object
        Return Nothing
    End Function

End Class
