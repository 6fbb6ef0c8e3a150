Option Compare Text

Namespace SteelContentConversion

    Partial Friend Class SteelContentConverter

        ''' <summary>
        ''' The way back from general content: the pair that ConvertContextToGeneral returns gives
        ''' its description; other content is named by its text. The catalogue stays as it was.
        ''' </summary>
        Public Function ConvertGeneralToContext(ByVal context As REX.API.Steel.ESteelConnectionContext, ByVal contentType As REX.API.Steel.EContentType, ByVal content As System.Object, ByRef dbName As System.String) As System.String Implements REX.API.Steel.IContentConverter.ConvertGeneralToContext
            If content Is Nothing Then Return ""
            If TypeOf content Is KeyValuePair(Of String, String) Then
                Return CType(content, KeyValuePair(Of String, String)).Key
            End If
            Return content.ToString()
        End Function

    End Class

End Namespace
