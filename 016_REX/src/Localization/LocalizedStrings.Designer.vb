Option Compare Text
Option Strict On
Option Explicit On


Namespace Localization
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module LocalizedStrings
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("REX.DRevit2Robot.Resources", GetType(LocalizedStrings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property SendBitmap() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BMP_send", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property SendOnBitmap() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BMP_send_on", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property UpdateBitmap() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BMP_update", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property UpdateOnBitmap() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BMP_update_on", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogFamilies() As String
            Get
                Return ResourceManager.GetString("LOG_FAMILIES", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogFamilySymbols() As String
            Get
                Return ResourceManager.GetString("LOG_FAMILY_SYMBOLS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogFloorTypes() As String
            Get
                Return ResourceManager.GetString("LOG_FLOOR_TYPES", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogFootings() As String
            Get
                Return ResourceManager.GetString("LOG_FOOTINGS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogGrids() As String
            Get
                Return ResourceManager.GetString("LOG_GRIDS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogInfoChoose() As String
            Get
                Return ResourceManager.GetString("LOG_INFO_CHOOSE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogInfoNoUpdate() As String
            Get
                Return ResourceManager.GetString("LOG_INFO_NO_UPDATE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogInfoSelect() As String
            Get
                Return ResourceManager.GetString("LOG_INFO_SELECT", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogInfoUpdated() As String
            Get
                Return ResourceManager.GetString("LOG_INFO_UPDATED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogLevels() As String
            Get
                Return ResourceManager.GetString("LOG_LEVELS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogMaterials() As String
            Get
                Return ResourceManager.GetString("LOG_MATERIALS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogSectionNotFound() As String
            Get
                Return ResourceManager.GetString("LOG_SECTION_NOT_FOUND", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogSectionUpdated() As String
            Get
                Return ResourceManager.GetString("LOG_SECTION_UPDATED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogWallTypes() As String
            Get
                Return ResourceManager.GetString("LOG_WALL_TYPES", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ActionsAnalyticalModelChange() As String
            Get
                Return ResourceManager.GetString("R2R_ActionsAnalyticalModelChange", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ActionsInvalidChange() As String
            Get
                Return ResourceManager.GetString("R2R_ActionsInvalidChange", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ActionsNone() As String
            Get
                Return ResourceManager.GetString("R2R_ActionsNone", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ActionsPhysicalModelChange() As String
            Get
                Return ResourceManager.GetString("R2R_ActionsPhysicalModelChange", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ADBDatabase() As String
            Get
                Return ResourceManager.GetString("R2R_ADBDatabase", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ADBDatabaseDsc() As String
            Get
                Return ResourceManager.GetString("R2R_ADBDatabaseDsc", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ADBHide() As String
            Get
                Return ResourceManager.GetString("R2R_ADBHide", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ADBShow() As String
            Get
                Return ResourceManager.GetString("R2R_ADBShow", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property AskContinue() As String
            Get
                Return ResourceManager.GetString("R2R_AskContinue", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property BarNumber() As String
            Get
                Return ResourceManager.GetString("R2R_BarNumber", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ChangingFloorType() As String
            Get
                Return ResourceManager.GetString("R2R_ChangingFloorType", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ChangingWallType() As String
            Get
                Return ResourceManager.GetString("R2R_ChangingWallType", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPBeamChanged() As String
            Get
                Return ResourceManager.GetString("R2R_CMPBeamChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPBeamLength() As String
            Get
                Return ResourceManager.GetString("R2R_CMPBeamLength", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPBeamMoved() As String
            Get
                Return ResourceManager.GetString("R2R_CMPBeamMoved", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPBeamOneEndMoved() As String
            Get
                Return ResourceManager.GetString("R2R_CMPBeamOneEndMoved", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPBeamVerticalOffset() As String
            Get
                Return ResourceManager.GetString("R2R_CMPBeamVerticalOffset", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPColumn2Slanted() As String
            Get
                Return ResourceManager.GetString("R2R_CMPColumn2Slanted", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPColumnBottom() As String
            Get
                Return ResourceManager.GetString("R2R_CMPColumnBottom", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPColumnBottomAndTop() As String
            Get
                Return ResourceManager.GetString("R2R_CMPColumnBottomAndTop", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPColumnChanged() As String
            Get
                Return ResourceManager.GetString("R2R_CMPColumnChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPColumnMoved() As String
            Get
                Return ResourceManager.GetString("R2R_CMPColumnMoved", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPColumnTop() As String
            Get
                Return ResourceManager.GetString("R2R_CMPColumnTop", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPFloorChanged() As String
            Get
                Return ResourceManager.GetString("R2R_CMPFloorChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPFloorMoved() As String
            Get
                Return ResourceManager.GetString("R2R_CMPFloorMoved", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPFloorMovedHorizontally() As String
            Get
                Return ResourceManager.GetString("R2R_CMPFloorMovedHorizontally", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPFloorMovedVertically() As String
            Get
                Return ResourceManager.GetString("R2R_CMPFloorMovedVertically", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPFloorOneEdge() As String
            Get
                Return ResourceManager.GetString("R2R_CMPFloorOneEdge", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPFloorOneVertex() As String
            Get
                Return ResourceManager.GetString("R2R_CMPFloorOneVertex", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPSlantedColumn2Vertical() As String
            Get
                Return ResourceManager.GetString("R2R_CMPSlantedColumn2Vertical", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPSlantedColumnBottom() As String
            Get
                Return ResourceManager.GetString("R2R_CMPSlantedColumnBottom", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPSlantedColumnBottomAndTop() As String
            Get
                Return ResourceManager.GetString("R2R_CMPSlantedColumnBottomAndTop", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPSlantedColumnChanged() As String
            Get
                Return ResourceManager.GetString("R2R_CMPSlantedColumnChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPSlantedColumnMoved() As String
            Get
                Return ResourceManager.GetString("R2R_CMPSlantedColumnMoved", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPSlantedColumnTop() As String
            Get
                Return ResourceManager.GetString("R2R_CMPSlantedColumnTop", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallBottom() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallBottom", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallBottomAndTop() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallBottomAndTop", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallChanged() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallMoved() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallMoved", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallMovedHorizontally() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallMovedHorizontally", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallMovedVertically() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallMovedVertically", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallSides() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallSides", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CMPWallTop() As String
            Get
                Return ResourceManager.GetString("R2R_CMPWallTop", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSChangeRange() As String
            Get
                Return ResourceManager.GetString("R2R_CSChangeRange", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSChangeRangeBelow() As String
            Get
                Return ResourceManager.GetString("R2R_CSChangeRangeBelow", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSChangeRangeOver() As String
            Get
                Return ResourceManager.GetString("R2R_CSChangeRangeOver", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSMenuFilter2CellValue() As String
            Get
                Return ResourceManager.GetString("R2R_CSMenuFilter2CellValue", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSMenuFilter2Selection() As String
            Get
                Return ResourceManager.GetString("R2R_CSMenuFilter2Selection", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSMenuFilterRemove() As String
            Get
                Return ResourceManager.GetString("R2R_CSMenuFilterRemove", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSMenuSelectAll() As String
            Get
                Return ResourceManager.GetString("R2R_CSMenuSelectAll", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSMenuSelectAllWithCellValue() As String
            Get
                Return ResourceManager.GetString("R2R_CSMenuSelectAllWithCellValue", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSMenuSelectAllWithSameCellValue() As String
            Get
                Return ResourceManager.GetString("R2R_CSMenuSelectAllWithSameCellValue", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property CSTabElements() As String
            Get
                Return ResourceManager.GetString("R2R_CSTabElements", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Degenerated() As String
            Get
                Return ResourceManager.GetString("R2R_Degenerated", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property DRevit2RobotReadableLong() As String
            Get
                Return ResourceManager.GetString("R2R_DRevit2RobotReadableLong", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property DRevit2RobotReadableShort() As String
            Get
                Return ResourceManager.GetString("R2R_DRevit2RobotReadableShort", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Element() As String
            Get
                Return ResourceManager.GetString("R2R_Element", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrNoSection() As String
            Get
                Return ResourceManager.GetString("R2R_ErrNoSection", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorExportFirst() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_EXPORT_FIRST", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorNoElements() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_NO_ELEMENTS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorNoRobot() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_NO_ROBOT", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorNoSelElements() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_NO_SEL_ELEMENTS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorOpenStructure() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_OPEN_STRUCTURE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorParamNotFound() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_PARAM_NOT_FOUND", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorParamZero() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_PARAM_ZERO", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorProt() As String
            Get
                Return ResourceManager.GetString("R2R_ERROR_PROT", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ErrorRMProjectCreatedFromSelection() As String
            Get
                Return ResourceManager.GetString("R2R_ErrorRMProjectCreatedFromSelection", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Export() As String
            Get
                Return ResourceManager.GetString("R2R_Export", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ExportFile() As String
            Get
                Return ResourceManager.GetString("R2R_ExportFile", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ExtOnlyOnRevit() As String
            Get
                Return ResourceManager.GetString("R2R_ExtOnlyOnRevit", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FileNotSaved() As String
            Get
                Return ResourceManager.GetString("R2R_FILE_NOT_SAVED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FileNotSelected() As String
            Get
                Return ResourceManager.GetString("R2R_FILE_NOT_SELECTED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FileNotExist() As String
            Get
                Return ResourceManager.GetString("R2R_FileNotExist", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FinishedMessage01() As String
            Get
                Return ResourceManager.GetString("R2R_FinishedMessage01", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FinishedMessage02() As String
            Get
                Return ResourceManager.GetString("R2R_FinishedMessage02", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FinishedMessage03() As String
            Get
                Return ResourceManager.GetString("R2R_FinishedMessage03", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FinishedMessage04() As String
            Get
                Return ResourceManager.GetString("R2R_FinishedMessage04", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FinishedMessage05() As String
            Get
                Return ResourceManager.GetString("R2R_FinishedMessage05", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FinishedMessage06() As String
            Get
                Return ResourceManager.GetString("R2R_FinishedMessage06", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Floor() As String
            Get
                Return ResourceManager.GetString("R2R_Floor", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property FloorType() As String
            Get
                Return ResourceManager.GetString("R2R_FloorType", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property GP() As String
            Get
                Return ResourceManager.GetString("R2R_GP", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property GridsAndViewsOnly() As String
            Get
                Return ResourceManager.GetString("R2R_GridsAndViewsOnly", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InfoAnalyzeAsChanged() As String
            Get
                Return ResourceManager.GetString("R2R_InfoAnalyzeAsChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InfoBarUserNumberChanged() As String
            Get
                Return ResourceManager.GetString("R2R_InfoBarUserNumberChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InfoObjUserNumberChanged() As String
            Get
                Return ResourceManager.GetString("R2R_InfoObjUserNumberChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InfoSectionChanged() As String
            Get
                Return ResourceManager.GetString("R2R_InfoSectionChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InfoStructuralUsageChanged() As String
            Get
                Return ResourceManager.GetString("R2R_InfoStructuralUsageChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InstanceRegistered() As String
            Get
                Return ResourceManager.GetString("R2R_InstanceRegistered", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property InstancesRegistered() As String
            Get
                Return ResourceManager.GetString("R2R_InstancesRegistered", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Item() As String
            Get
                Return ResourceManager.GetString("R2R_Item", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTAngle() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_ANGLE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTBeamColumn() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_BEAM_COLUMN", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTBeamGirder() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_BEAM_GIRDER", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTColConcr() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_COL_CONCR", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTColFixed() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_COL_FIXED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTColPinned() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_COL_PINNED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTGussetCross() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_GUSSET_CROSS", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTGussetFlange() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_GUSSET_FLANGE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTGussetSimple() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_GUSSET_SIMPLE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTKneeBolted() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_KNEE_BOLTED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTKneeWelded() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_KNEE_WELDED", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTTube() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_TUBE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property JCTUnknown() As String
            Get
                Return ResourceManager.GetString("R2R_JCT_UNKNOWN", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LevelCreated() As String
            Get
                Return ResourceManager.GetString("R2R_LevelCreated", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LoadSelection() As String
            Get
                Return ResourceManager.GetString("R2R_LOAD_SELECTION", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogDTHourMinSecs() As String
            Get
                Return ResourceManager.GetString("R2R_LogDTHourMinSecs", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogDTMinSecs() As String
            Get
                Return ResourceManager.GetString("R2R_LogDTMinSecs", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogDTSecs() As String
            Get
                Return ResourceManager.GetString("R2R_LogDTSecs", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogExeTime() As String
            Get
                Return ResourceManager.GetString("R2R_LogExeTime", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogFinish() As String
            Get
                Return ResourceManager.GetString("R2R_LogFinish", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogFinished() As String
            Get
                Return ResourceManager.GetString("R2R_LogFinished", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogStageExeTime() As String
            Get
                Return ResourceManager.GetString("R2R_LogStageExeTime", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property LogStart() As String
            Get
                Return ResourceManager.GetString("R2R_LogStart", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property NotFloorNotWall() As String
            Get
                Return ResourceManager.GetString("R2R_NotFloorNotWall", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property NotFoundReplaced() As String
            Get
                Return ResourceManager.GetString("R2R_NotFoundReplaced", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Opening() As String
            Get
                Return ResourceManager.GetString("R2R_Opening", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property PanelThickness2FloorType() As String
            Get
                Return ResourceManager.GetString("R2R_PanelThickness2FloorType", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property PanelThickness2WallType() As String
            Get
                Return ResourceManager.GetString("R2R_PanelThickness2WallType", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrElems", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrGrids() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrGrids", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrLoad() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrLoad", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrSec() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrSec", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrStor() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrStor", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgAttrViews() As String
            Get
                Return ResourceManager.GetString("R2R_ProgAttrViews", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgBeamSystem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgBeamSystem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCompareElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCompareElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCompareElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCompareElems", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgConnectionNode() As String
            Get
                Return ResourceManager.GetString("R2R_ProgConnectionNode", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgConnections() As String
            Get
                Return ResourceManager.GetString("R2R_ProgConnections", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCorrect() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCorrect", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateConnection() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateConnection", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateConnectionElement() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateConnectionElement", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateElems", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateObj() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateObj", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateObjs() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateObjs", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgCreateView() As String
            Get
                Return ResourceManager.GetString("R2R_ProgCreateView", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgDefSupports() As String
            Get
                Return ResourceManager.GetString("R2R_ProgDefSupports", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgDelElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgDelElems", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgElemsDel() As String
            Get
                Return ResourceManager.GetString("R2R_ProgElemsDel", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgEnd() As String
            Get
                Return ResourceManager.GetString("R2R_ProgEnd", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgExportElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgExportElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgLoads() As String
            Get
                Return ResourceManager.GetString("R2R_ProgLoads", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgMerge() As String
            Get
                Return ResourceManager.GetString("R2R_ProgMerge", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRC() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRC", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRCElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRCElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgReadElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgReadElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgReadElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgReadElems", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRedraw() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRedraw", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRegroup() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRegroup", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgResults() As String
            Get
                Return ResourceManager.GetString("R2R_ProgResults", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRMCreateProject() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRMCreateProject", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRMLoad() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRMLoad", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgRMSuperBar() As String
            Get
                Return ResourceManager.GetString("R2R_ProgRMSuperBar", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgSharedParameterFile() As String
            Get
                Return ResourceManager.GetString("R2R_ProgSharedParameterFile", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgStorePrjInfo() As String
            Get
                Return ResourceManager.GetString("R2R_ProgStorePrjInfo", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgUngroup() As String
            Get
                Return ResourceManager.GetString("R2R_ProgUngroup", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgUpdateElem() As String
            Get
                Return ResourceManager.GetString("R2R_ProgUpdateElem", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgUpdateElems() As String
            Get
                Return ResourceManager.GetString("R2R_ProgUpdateElems", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgUpdateFootings() As String
            Get
                Return ResourceManager.GetString("R2R_ProgUpdateFootings", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgWarnConnectionNotTransferred() As String
            Get
                Return ResourceManager.GetString("R2R_ProgWarnConnectionNotTransferred", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgWarnConnectionStandAlone() As String
            Get
                Return ResourceManager.GetString("R2R_ProgWarnConnectionStandAlone", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgWarnConnectionTransferError() As String
            Get
                Return ResourceManager.GetString("R2R_ProgWarnConnectionTransferError", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property ProgWarnConnectionTypeNotSupported() As String
            Get
                Return ResourceManager.GetString("R2R_ProgWarnConnectionTypeNotSupported", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RCBeamProjectName() As String
            Get
                Return ResourceManager.GetString("R2R_RCBeamProjectName", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RCColumnProjectName() As String
            Get
                Return ResourceManager.GetString("R2R_RCColumnProjectName", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RCFootProjectName() As String
            Get
                Return ResourceManager.GetString("R2R_RCFootProjectName", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RCSlabProjectName() As String
            Get
                Return ResourceManager.GetString("R2R_RCSlabProjectName", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RMBarNumber() As String
            Get
                Return ResourceManager.GetString("R2R_RMBarNumber", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RMObjectNumber() As String
            Get
                Return ResourceManager.GetString("R2R_RMObjectNumber", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RobotLabels() As String
            Get
                Return ResourceManager.GetString("R2R_RobotLabels", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property RSElemId() As String
            Get
                Return ResourceManager.GetString("R2R_RSElemId", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property SectionLabelNotCreated() As String
            Get
                Return ResourceManager.GetString("R2R_SectionLabelNotCreated", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property SectionName() As String
            Get
                Return ResourceManager.GetString("R2R_SectionName", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property SectionsNotUpdated() As String
            Get
                Return ResourceManager.GetString("R2R_SectionsNotUpdated", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property SectionSubstPrefix() As String
            Get
                Return ResourceManager.GetString("R2R_SectionSubstPrefix", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Send() As String
            Get
                Return ResourceManager.GetString("R2R_SEND", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Send1() As String
            Get
                Return ResourceManager.GetString("R2R_Send1", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property SendFinished() As String
            Get
                Return ResourceManager.GetString("R2R_SendFinished", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property StructureNotSent() As String
            Get
                Return ResourceManager.GetString("R2R_STRUCTURE_NOT_SENT", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString("R2R_TITLE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Update() As String
            Get
                Return ResourceManager.GetString("R2R_UPDATE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Update1() As String
            Get
                Return ResourceManager.GetString("R2R_Update1", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property UpdateAfterLoadingFamily() As String
            Get
                Return ResourceManager.GetString("R2R_UpdateAfterLoadingFamily", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property UpdateFile() As String
            Get
                Return ResourceManager.GetString("R2R_UpdateFile", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property UpdateFinished() As String
            Get
                Return ResourceManager.GetString("R2R_UpdateFinished", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Wall() As String
            Get
                Return ResourceManager.GetString("R2R_Wall", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WallType() As String
            Get
                Return ResourceManager.GetString("R2R_WallType", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnCacheLimitExceeded() As String
            Get
                Return ResourceManager.GetString("R2R_WarnCacheLimitExceeded", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnCalcThickness() As String
            Get
                Return ResourceManager.GetString("R2R_WarnCalcThickness", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnCreateFloor() As String
            Get
                Return ResourceManager.GetString("R2R_WarnCreateFloor", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnCreateFloorAlt() As String
            Get
                Return ResourceManager.GetString("R2R_WarnCreateFloor1", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnCreateWall() As String
            Get
                Return ResourceManager.GetString("R2R_WarnCreateWall", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnCreateWallAlt() As String
            Get
                Return ResourceManager.GetString("R2R_WarnCreateWall1", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnDegeneratedAnalyticalModel() As String
            Get
                Return ResourceManager.GetString("R2R_WarnDegeneratedAnalyticalModel", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnDoubleTee() As String
            Get
                Return ResourceManager.GetString("R2R_WarnDoubleTee", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnFloorDefault() As String
            Get
                Return ResourceManager.GetString("R2R_WarnFloorDefault", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnFloorLevel() As String
            Get
                Return ResourceManager.GetString("R2R_WarnFloorLevel", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnFloorTypeChanged() As String
            Get
                Return ResourceManager.GetString("R2R_WarnFloorTypeChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnFloorTypeChangedCannotAssign() As String
            Get
                Return ResourceManager.GetString("R2R_WarnFloorTypeChangedCannotAssign", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnFloorTypeChangedNoReplacement() As String
            Get
                Return ResourceManager.GetString("R2R_WarnFloorTypeChangedNoReplacement", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnNoParFile() As String
            Get
                Return ResourceManager.GetString("R2R_WARNING_NO_PAR_FILE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnNoUpdate() As String
            Get
                Return ResourceManager.GetString("R2R_WARNING_NO_UPDATE", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSection() As String
            Get
                Return ResourceManager.GetString("R2R_WARNING_SECTION", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnLoad() As String
            Get
                Return ResourceManager.GetString("R2R_WarnLoad", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnNoModelCurve() As String
            Get
                Return ResourceManager.GetString("R2R_WarnNoModelCurve", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnRCBarsNotCreated() As String
            Get
                Return ResourceManager.GetString("R2R_WarnRCBarsNotCreated", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnRCProjectdNotCreated() As String
            Get
                Return ResourceManager.GetString("R2R_WarnRCProjectdNotCreated", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnRCProjectdNotCreatedAlt() As String
            Get
                Return ResourceManager.GetString("R2R_WarnRCProjectdNotCreated1", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnRSElemCantCreate() As String
            Get
                Return ResourceManager.GetString("R2R_WarnRSElemCantCreate", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSectionChangeFailed() As String
            Get
                Return ResourceManager.GetString("R2R_WarnSectionChangeFailed", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSimplifyRect() As String
            Get
                Return ResourceManager.GetString("R2R_WarnSimplifyRect", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSimplifyRectBeam() As String
            Get
                Return ResourceManager.GetString("R2R_WarnSimplifyRectBeam", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSimplifyRound() As String
            Get
                Return ResourceManager.GetString("R2R_WarnSimplifyRound", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSimplifySquare() As String
            Get
                Return ResourceManager.GetString("R2R_WarnSimplifySquare", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnSubstWithRect() As String
            Get
                Return ResourceManager.GetString("R2R_WarnSubstWithRect", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnUpdateToDifferentFile() As String
            Get
                Return ResourceManager.GetString("R2R_WarnUpdateToDifferentFile", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnUpdateToDifferentFileAlt() As String
            Get
                Return ResourceManager.GetString("R2R_WarnUpdateToDifferentFile1", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnWallDefault() As String
            Get
                Return ResourceManager.GetString("R2R_WarnWallDefault", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnWallTypeChanged() As String
            Get
                Return ResourceManager.GetString("R2R_WarnWallTypeChanged", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnWallTypeChangedCannotAssign() As String
            Get
                Return ResourceManager.GetString("R2R_WarnWallTypeChangedCannotAssign", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property WarnWallTypeChangedNoReplacement() As String
            Get
                Return ResourceManager.GetString("R2R_WarnWallTypeChangedNoReplacement", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property SendIcon1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("send_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property SendIcon2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("send_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property UpdateIcon1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("update_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property UpdateIcon2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("update_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
