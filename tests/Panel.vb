''' <summary>
''' Runs the panel as the program does: the MixW stand-in started, then Form1's default instance
''' shown on a thread of its own, and the input given to its controls as their windows would.
''' </summary>
Module Panel
    Sub Run(ByVal body As Action(Of Form1))
        Dim mixW As Process = Process.Start(New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MixW.exe")) With {.UseShellExecute = False})
        Dim failure As Exception = Nothing
        Try
            If Not Pump(Function() WindowCount("RX (*) - *") = 1, 20000) Then Throw New TimeoutException("The MixW stand-in did not start.")
            ' A new process: no buttons yet, numbered from 1 as MixButton's Sequence expects.
            Form1.myButtons = Nothing
            GetType(Form1.MixButton).GetField("GlobalSequence", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, 0)
            Dim thread As New Thread(Sub()
                                         Try
                                             Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
                                             Dim form As Form1 = MixWButtons.My.MyProject.Forms.Form1
                                             form.Show()
                                             body(form)
                                             If Not form.IsDisposed Then form.Close()
                                         Catch e As Exception
                                             failure = e
                                         End Try
                                     End Sub)
            thread.SetApartmentState(ApartmentState.STA)
            thread.Start()
            thread.Join()
        Finally
            If Not mixW.HasExited Then mixW.Kill()
            mixW.WaitForExit()
        End Try
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Runs the message loop until done() holds or the time is up; returns done().</summary>
    Function Pump(ByVal done As Func(Of Boolean), Optional ByVal milliseconds As Integer = 5000) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not done() AndAlso watch.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return done()
    End Function

    ''' <summary>How many windows on the display have a title Like the pattern.</summary>
    Function WindowCount(ByVal pattern As String) As Integer
        Dim count As Integer = 0
        Form1.EnumChildWindows(Form1.GetDesktopWindow(), Function(hwnd, lParam)
                                                             Dim title As New StringBuilder(255)
                                                             Form1.GetWindowText(hwnd, title, 255)
                                                             If title.ToString() Like pattern Then count += 1
                                                             Return True
                                                         End Function, 0)
        Return count
    End Function

    ''' <summary>Answers the dialog with this title, once it shows, from within its modal loop.</summary>
    Sub Answer(Of T As Form)(ByVal title As String, ByVal action As Action(Of T))
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If open.Text = title AndAlso open.Visible Then
                                           timer.Dispose()
                                           action(DirectCast(open, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Raises a mouse event on a control through its On... method, as its window would.</summary>
    Sub Mouse(ByVal control As Control, ByVal onEvent As String, ByVal buttons As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {New MouseEventArgs(buttons, 1, x, y, 0)})
    End Sub
End Module
