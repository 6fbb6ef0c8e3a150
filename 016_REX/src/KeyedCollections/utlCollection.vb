' Groups string values under string keys, keeping one Microsoft.VisualBasic.Collection per key in
' which each value is also its own key, so a value can appear only once per key.
Namespace KeyedCollections
''' <summary>Class that allow to create double indexed collection</summary>
Friend Class LookupCollection

    Private collections As Dictionary(Of String, Collection)

    Public Sub New()
        collections = New Dictionary(Of String, Collection)
    End Sub

    ''' <summary>Adds the value to the collection of the specified key.</summary>
    ''' <param name="key">The key.</param>
    ''' <param name="value">The value.</param>
    Public Sub AddItem(ByVal key As String, ByVal value As String)
        ' Contains checks the Collection's keys, which are the values themselves, so duplicates
        ' are skipped quietly. A key mapped to Nothing is left unchanged and the value is dropped.
        If collections.ContainsKey(key) Then
            Dim collection = collections(key)
            If collection IsNot Nothing Then
                If Not collection.Contains(value) Then
                    collection.Add(value, value)
                End If
            End If
        Else
            Dim valueToAdd As New Collection
            valueToAdd.Add(value, value)
            collections.Add(key, valueToAdd)
        End If
    End Sub

    ''' <summary>
    ''' Returns the internal dictionary itself, so callers can change the stored groups.
    ''' </summary>
    Public ReadOnly Property GetCollections As Dictionary(Of String, Collection)
        Get
            Return Me.collections
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing for an unknown key rather than an empty collection.
    ''' </summary>
    Public ReadOnly Property GetCollection(ByVal key As String) As Collection
        Get
            If collections.ContainsKey(key) Then
                Return collections(key)
            End If
            Return Nothing
        End Get
    End Property
End Class

End Namespace
