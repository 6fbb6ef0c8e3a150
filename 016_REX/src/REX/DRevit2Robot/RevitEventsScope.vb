' Creating an instance hooks ExchangeBridge.OnDialogShowing to the Revit application's
' DialogBoxShowing event.
Namespace REX.DRevit2Robot
Public Class RevitEventsScope

    Public Sub New()

        AddHandler RevitSections.SectionLoader.ExternalCommandData.Application.DialogBoxShowing, AddressOf RevitRobotExchange.ExchangeBridge.OnDialogShowing

    End Sub
End Class
End Namespace
