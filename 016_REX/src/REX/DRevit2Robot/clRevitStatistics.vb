' Holds counters of converted items and writes each nonzero counter to the exchange error log as a
' localized line. Callers raise the public counters during conversion and then call WriteToLog,
' which passes each counter with its localized label to a helper that formats and logs it.
Imports REX.Common
Imports REX.FE
Imports REX.Geometry

Namespace REX.DRevit2Robot
	''' <summary>
	''' Trieda obsahuje štatistické údaje o prevedených prvkoch
	''' </summary>
	Public Class clRevitStatistics
		''' <summary>
		''' Counters start at zero and are raised directly by callers; a counter left at zero
		''' produces no log line.
		''' </summary>
		Public nFamilySymbols As Integer = 0
		Public nFamilies As Integer = 0
		Public nFootings As Integer = 0
		Public nWallTypes As Integer = 0
		Public nFloorTypes As Integer = 0
		Public nMaterials As Integer = 0
		Public nLevels As Integer = 0
		Public nGrids As Integer = 0

		''' <summary>
		''' Konštruktor inicializuje štatistické údaje
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Z nastavených štatistických údajov vytvorí text a zapíše do logu
		''' </summary>
		Public Sub WriteToLog()
			' Log lines appear in this fixed order, one for each counter above zero.
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogFamilySymbols(), nFamilySymbols)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogFamilies(), nFamilies)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogFootings(), nFootings)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogWallTypes(), nWallTypes)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogFloorTypes(), nFloorTypes)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogMaterials(), nMaterials)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogLevels(), nLevels)
			PrepareStatisticItemTextAndWriteToLog(Localization.LocalizedStrings.LogGrids(), nGrids)
		End Sub

		''' <summary>
		''' Z poskytnutých vstupov vytvorí text a zapíše do logu
		''' </summary>
		Private Sub PrepareStatisticItemTextAndWriteToLog(a_sItemName As String, a_nItemValue As Integer)
			' Above one uses the multi-value format, exactly one uses the single-instance format,
			' and zero or negative writes nothing. Str puts a leading space before a positive
			' number, so Trim turns 3 into "3" before it fills the format placeholder after the
			' label and colon.
			If a_nItemValue > 1 Then
				RevitRobotExchange.ExchangeBridge.ErrorLog.LogMsg(a_sItemName & ": " & [String].Format(Localization.LocalizedStrings.StatisticsItemMultiValue(), Trim(Str(a_nItemValue))), -1)
			ElseIf a_nItemValue > 0 Then
				RevitRobotExchange.ExchangeBridge.ErrorLog.LogMsg(a_sItemName & ": " & [String].Format(Localization.LocalizedStrings.InstanceRegistered(), Trim(Str(a_nItemValue))), -1)
			End If
		End Sub

	End Class
End Namespace
