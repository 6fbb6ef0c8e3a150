Option Compare Text
Option Strict On
Option Explicit On

Namespace Localization
    ''' <summary>
    ''' The texts that callers read and the generated module lacks; same resource file, same keys.
    ''' </summary>
    Partial Friend Module LocalizedStrings

        ''' <summary>
        ''' Each property below looks its text up anew on every read, so a change of resourceCulture
        ''' between reads shows at once; nothing is cached here.
        ''' </summary>
        Friend ReadOnly Property FloorTypeFailed() As String
            Get
                ' The key is the property name with the "R2R_" prefix; GetString gives Nothing for
                ' a key found in no culture's resources, so callers get Nothing rather than an
                ' exception.
                Return ResourceManager.GetString("R2R_FloorTypeFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NameLb() As String
            Get
                Return ResourceManager.GetString("R2R_NameLb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProgConnect() As String
            Get
                Return ResourceManager.GetString("R2R_ProgConnect", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProgElements() As String
            Get
                Return ResourceManager.GetString("R2R_ProgElements", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' For a culture without its own entry, GetString falls back through the parent cultures to
        ''' the neutral resources.
        ''' </summary>
        Friend ReadOnly Property ProgReadElements() As String
            Get
                Return ResourceManager.GetString("R2R_ProgReadElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProgScanElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgScanElems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SendStructure() As String
            Get
                Return ResourceManager.GetString("R2R_SendStructure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatisticsItemMultiValue() As String
            Get
                Return ResourceManager.GetString("R2R_StatisticsItemMultiValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LevelMoved() As String
            Get
                ' The key is a plain string the compiler does not check, so renaming the entry in
                ' the resource file or here makes the property return Nothing.
                Return ResourceManager.GetString("R2R_LevelMoved", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
