' Stand-in for the MixW program, which this machine lacks: a main window whose title ends with
' "- MixW", one sub-receive window, and the automation class that MixWButtons attaches to.
' Closing the main window ends it.
Module MixW
    Sub Main()
        Dim mainWindow As New Form With {.Text = "Untitled - MixW", .StartPosition = FormStartPosition.Manual, .Location = New Point(420, 100), .Size = New Size(400, 250)}
        Dim rxWindow As New Form With {.Text = "RX (1) - 14070.000", .StartPosition = FormStartPosition.Manual, .Location = New Point(420, 380), .Size = New Size(400, 150)}
        AddHandler mainWindow.Load, Sub() rxWindow.Show()
        Application.Run(mainWindow)
    End Sub
End Module

''' <summary>
''' The automation object. ExecuteMacros writes each call to standard output, one line a call.
''' </summary>
<ProgId("MixW2.Application")> _
Public Class MixWApplication
    Public Sub ExecuteMacros(ByVal macros As String)
        Console.WriteLine("ExecuteMacros: " & macros)
    End Sub
End Class
