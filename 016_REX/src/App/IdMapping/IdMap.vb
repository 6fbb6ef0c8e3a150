' Keeps integer-to-integer id associations in late-bound Scripting.Dictionary objects: _idMap is a
' one-way map, while _forwardMap and _reverseMap together form a two-way pairing that TryAddPair
' keeps in step.
Option Compare Text

Imports Autodesk.Revit.DB

Namespace App.IdMapping

    Friend Class IdMap

        Public _forwardMap As Scripting.Dictionary = CreateObject("Scripting.Dictionary")
        Public _reverseMap As Scripting.Dictionary = CreateObject("Scripting.Dictionary")
        Public _idMap As Scripting.Dictionary = CreateObject("Scripting.Dictionary")

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Adds only when the key is new; an existing key keeps its first value and the call
        ''' returns False.
        ''' </summary>
        Public Function TryAddId(ByVal keyVar As Integer, ByVal valueString As Integer) As Boolean
            TryAddId = False
            'проверка наличия ключа
            If Not (_idMap.Exists(keyVar)) Then
                _idMap.Add(keyVar, valueString)
                TryAddId = True
            End If
        End Function

        ''' <summary>
        ''' Rejects the pair if either side is already used, so each key and value appears once;
        ''' example: after (5, 9), both (5, 10) and (6, 9) return False. The pairing holds only for
        ''' entries added through this method.
        ''' </summary>
        Public Function TryAddPair(ByVal keyVar As Integer, ByVal valueString As Integer) As Boolean
            TryAddPair = False

            'проверка наличия ключа
            Dim lbKey As Object = _forwardMap.Exists(keyVar)
            Dim lbVal As Object = _reverseMap.Exists(valueString)

            If Not (lbKey) And Not (lbVal) Then
                _forwardMap.Add(keyVar, valueString)
                _reverseMap.Add(valueString, keyVar)
                TryAddPair = True
            End If
        End Function

    End Class

End Namespace
