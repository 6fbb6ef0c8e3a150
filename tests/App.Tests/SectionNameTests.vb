Imports REX.DRevit2Robot
Imports Xunit

' 016: the section names that the exchange compares between the hosts are matched without spaces.
Public Class SectionNameTests

    <Fact>
    Public Sub SectionNamesAreComparedWithoutSpaces()
        Dim utl As New clStringUtl()
        Assert.Equal("HEA200", utl.NoSpaces("HEA 200"))
        Assert.Equal(vbTab & "IPE", utl.NoSpaces(" " & vbTab & "I P E"))
        Assert.Equal("a b", utl.NoDoubleSpaces("a   b"))
        Assert.Equal("007", utl.FormatIndex(7, 3))
        Assert.Equal("1234", utl.FormatIndex(1234, 3))
    End Sub

End Class
