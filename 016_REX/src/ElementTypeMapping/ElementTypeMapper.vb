' Maps a Revit structural type to a content generator element type value: columns get one value,
' beams and braces share another, and every other type gets 0.
Imports Autodesk.Revit.DB.Structure

Namespace ElementTypeMapping
Module ElementTypeMapper

#Region "Class Public Members"

    ''' <summary>
    ''' Convertion of structural type to content generator element type
    ''' </summary>
    Public Function ToElementType(ByVal EType As StructuralType) As REX.ContentGenerator.Families.EElementType
        ' For example StructuralType.Brace yields 1, the same value as Beam, while Footing falls
        ' to Case Else and yields 0.
        Dim mRes As REX.ContentGenerator.Families.EElementType
        Select Case EType
            Case StructuralType.Column
                mRes = CType(2, REX.ContentGenerator.Families.EElementType)
            Case StructuralType.Beam, StructuralType.Brace
                mRes = CType(1, REX.ContentGenerator.Families.EElementType)
            Case Else
                mRes = 0
        End Select
        Return mRes
    End Function

#End Region

End Module

End Namespace
