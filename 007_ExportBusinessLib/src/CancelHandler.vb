''' <summary>
''' Tells the console when the user presses Ctrl+C or Ctrl+Break, so that it can remove the
''' partial export before the process ends.
''' </summary>
Public Class CancelHandler

    Public Enum ConsoleEvent
        CTRL_C = 0
        CTRL_BREAK = 1
    End Enum

    Public Event ControlEvent(ByVal consoleEvent As ConsoleEvent)

    Public Sub New()
        AddHandler Console.CancelKeyPress, AddressOf OnCancelKeyPress
    End Sub

    Private Sub OnCancelKeyPress(ByVal sender As Object, ByVal e As ConsoleCancelEventArgs)
        ' The handler of ControlEvent ends the process itself once the export is cleared.
        e.Cancel = True
        If e.SpecialKey = ConsoleSpecialKey.ControlBreak Then
            RaiseEvent ControlEvent(ConsoleEvent.CTRL_BREAK)
        Else
            RaiseEvent ControlEvent(ConsoleEvent.CTRL_C)
        End If
    End Sub

End Class
