''' <summary>
''' One test a job of ../shared/JOBS.md, each in a scratch folder of its own where the panel
''' reads and writes MixWButtons.ini, with the MixW stand-in running.
''' </summary>
Public Class JobsTests
    ''' <summary>
    ''' Each test gets its own new temporary folder as the working folder, so relative names such as
    ''' MixWButtons.ini resolve there and no test sees another's settings.
    ''' </summary>
    Public Sub New()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "MixWButtons-" & Guid.NewGuid().ToString("N"))).FullName
    End Sub

    Private Shared Function Labels(ByVal count As Integer) As String()
        ' Takes labels in myButtons order, which is the cell order the move tests check.
        Return Form1.myButtons.Cast(Of Form1.MixButton)().Take(count).Select(Function(b) b.Label).ToArray()
    End Function

    <Fact>
    Public Sub StartAttachesToMixWAndShowsTheButtonsWithDefaults()
        Panel.Run(Sub(form)
                      ' The pattern accepts any version with digits on both sides of the dot.
                      Assert.Matches("^N0CALL's MixWButtons V\d+\.\d+$", form.Text)
                      Dim title As New StringBuilder(255)
                      ' mixWindow is the handle the panel found when it attached; its title must
                      ' end like the main window's "Untitled - MixW".
                      Form1.GetWindowText(Form1.mixWindow, title, 255)
                      Assert.EndsWith("- MixW", title.ToString())
                      ' Only the panel's own MixButton controls are counted, and by default they
                      ' are labelled Macro0 to Macro99.
                      Assert.Equal(100, form.Controls.OfType(Of Form1.MixButton)().Count())
                      ' No MixWButtons.ini: the defaults.
                      Assert.Equal(New Point(100, 100), form.Location)
                      Assert.Equal(New Size(300, 300), form.Size)
                      Assert.Equal("Macro99", Form1.myButtons(99).Label)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LoadReadsBothLayouts()
        ' Both layouts are mixed: a section for each button, and the single [Macros] section with
        ' the button number in each key.
        File.WriteAllLines("MixWButtons.ini", {"[Location]", "StartX=-32000", "StartY=50", "Height=400", "Width=500",
            "[MB0]", "MB0Label=CQ", "MB0Text=""CQ CQ de N0CALL""", "MB0Hidden=True",
            "[MB2]", "MB2Label=",
            "[Macros]", "MB1Label=Name", "MB1Text=""My name is Jane""", "MB2Label=QTH", "MB2Text=Denver"})
        Panel.Run(Sub(form)
                      ' A negative coordinate gives the default place and size.
                      Assert.Equal(New Point(100, 100), form.Location)
                      Assert.Equal(New Size(300, 300), form.Size)
                      ' The empty MB2Label in [MB2] does not hide the QTH given in [Macros].
                      ' Button 3 appears in neither, so it keeps its default label.
                      Assert.Equal({"CQ", "Name", "QTH", "Macro3"}, Labels(4))
                      ' The quotes around the stored text are removed on reading.
                      Assert.Equal("CQ CQ de N0CALL", Form1.myButtons(0).MacroText)
                      ' MB0Hidden=True keeps the button invisible from the start.
                      Assert.False(Form1.myButtons(0).Visible)
                      Assert.Equal("My name is Jane", Form1.myButtons(1).MacroText)
                      Assert.Equal("Denver", Form1.myButtons(2).MacroText)
                  End Sub)
    End Sub

    <Fact>
    Public Sub CloseSavesWhatTheNextStartLoads()
        ' The [Config] values should come back after the restart. The old MB3 label should be
        ' replaced by what the first run saves.
        File.WriteAllLines("MixWButtons.ini", {"[MB3]", "MB3Label=Old", "[Config]", "KeepOnTop=False", "LockDialogDimensions=True", "ButtonWidth=80"})
        Dim serif As New Font(FontFamily.GenericSerif, 10, FontStyle.Bold)
        Panel.Run(Sub(form)
                      ' Nothing is saved here; closing the form at the end of Panel.Run writes
                      ' these changes for the second run to read.
                      form.Location = New Point(150, 120)
                      form.Size = New Size(420, 330)
                      Form1.myButtons(3).Label = "Name"
                      ' These texts have inner double and single quotes. They must come back
                      ' exactly, so reading strips only the outer wrapping that saving adds.
                      Form1.myButtons(3).MacroText = "My ""name"" is Jane"
                      Form1.myButtons(3).BackColor = Color.Orange
                      Form1.myButtons(3).Font = serif
                      Form1.myButtons(3).ForeColor = Color.Navy
                      Form1.myButtons(3).Hidden = True
                      Form1.myButtons(4).MacroText = "Jane's ""QTH"""
                  End Sub)
        Panel.Run(Sub(form)
                      Assert.Equal(New Point(150, 120), form.Location)
                      Assert.Equal(New Size(420, 330), form.Size)
                      Assert.False(form.TopMost)
                      ' LockDialogDimensions=True shows up as a fixed border.
                      Assert.Equal(FormBorderStyle.FixedSingle, form.FormBorderStyle)
                      Assert.Equal(80, Form1.myButtons(0).Width)
                      Dim button As Form1.MixButton = Form1.myButtons(3)
                      Assert.Equal("Name", button.Label)
                      Assert.Equal("My ""name"" is Jane", button.MacroText)
                      ' Colours are compared by ARGB because a colour rebuilt from the file is not
                      ' the named Color.Orange, and Color equality also compares the name.
                      Assert.Equal(Color.Orange.ToArgb(), button.BackColor.ToArgb())
                      Assert.Equal(Color.Navy.ToArgb(), button.ForeColor.ToArgb())
                      ' The reloaded font is a new object, so it is compared by name, size and
                      ' style.
                      Assert.Equal({serif.Name, "10", "Bold"}, {button.Font.Name, button.Font.Size.ToString(), button.Font.Style.ToString()})
                      Assert.False(button.Visible)
                      Assert.Equal("Jane's ""QTH""", Form1.myButtons(4).MacroText)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ClickSendsTheMacroAndClosesRxWindows()
        Dim output As New StringWriter()
        Dim standardOutput As TextWriter = Console.Out
        Panel.Run(Sub(form)
                      ' The redirect is made on the form's thread and undone in Finally, so a
                      ' failed assertion cannot leave Console.Out captured. ExecuteMacros writes
                      ' to Console.Out in this process, so the capture sees each macro sent.
                      Console.SetOut(output)
                      Try
                          Form1.myButtons(0).MacroText = "CQ CQ de N0CALL"
                          Form1.myButtons(0).PerformClick()
                          ' Button 0 has CloseSubRx off, so the RX window must still exist after a
                          ' full second of pumping, and Pump returns False.
                          Assert.False(Pump(Function() WindowCount("RX (*) - *") = 0, 1000))
                          Form1.myButtons(1).CloseSubRx = True
                          ' Button 1 was never given macro text, so it sends an empty macro; it
                          ' still closes the RX window.
                          Form1.myButtons(1).PerformClick()
                          Assert.True(Pump(Function() WindowCount("RX (*) - *") = 0))
                      Finally
                          Console.SetOut(standardOutput)
                      End Try
                      Assert.Equal("CQ CQ de N0CALL", form.ToolTip1.GetToolTip(Form1.myButtons(0)))
                  End Sub)
        ' Both sends appear in click order, one line each, the second with empty text.
        Assert.Contains("ExecuteMacros: CQ CQ de N0CALL" & Environment.NewLine & "ExecuteMacros: " & Environment.NewLine, output.ToString())
    End Sub

    <Fact>
    Public Sub RightClickEditsAButton()
        Dim serif As New Font(FontFamily.GenericSerif, 12, FontStyle.Italic)
        Dim shown As String = Nothing
        Panel.Run(Sub(form)
                      ' Answer is set up before the press because the right press opens the editor
                      ' modally and does not return until it closes; the timer ticks inside that
                      ' modal loop.
                      Answer("Edit Macro Button", Sub(dialog As Form2)
                                                      ' Keeps what the editor showed on opening, to prove
                                                      ' it was filled from button 2.
                                                      shown = dialog.LabelText.Text
                                                      dialog.LabelText.Text = "QRZ?"
                                                      dialog.MacroTextBox.Text = "QRZ? de N0CALL"
                                                      dialog.HideCheck.Checked = True
                                                      dialog.CloseSubRxCheck.Checked = True
                                                      ' The colour and font fields are set directly, since
                                                      ' the pickers would open modal dialogs of their own.
                                                      dialog.selectedColor = Color.Orange
                                                      dialog.selectedFont = serif
                                                      dialog.selectedFontColor = Color.Navy
                                                      dialog.OK_Button.PerformClick()
                                                  End Sub)
                      Mouse(Form1.myButtons(2), "OnMouseDown", MouseButtons.Right, 5, 5)
                      Dim button As Form1.MixButton = Form1.myButtons(2)
                      Assert.Equal("Macro2", shown)
                      Assert.Equal("QRZ?", button.Label)
                      Assert.Equal("QRZ? de N0CALL", button.MacroText)
                      Assert.True(button.Hidden)
                      ' Hidden takes effect at once: the button disappears as soon as OK returns.
                      Assert.False(button.Visible)
                      Assert.True(button.CloseSubRx)
                      Assert.Equal(Color.Orange, button.BackColor)
                      ' Same, not Equal: the button takes the dialog's Font object itself.
                      Assert.Same(serif, button.Font)
                      Assert.Equal(Color.Navy, button.ForeColor)

                      ' Cancel must throw away the edits made in the controls, so button 3 keeps
                      ' its label and stays visible.
                      Answer("Edit Macro Button", Sub(dialog As Form2)
                                                      dialog.LabelText.Text = "changed"
                                                      dialog.HideCheck.Checked = True
                                                      dialog.Cancel_Button.PerformClick()
                                                  End Sub)
                      Mouse(Form1.myButtons(3), "OnMouseDown", MouseButtons.Right, 5, 5)
                      Assert.Equal("Macro3", Form1.myButtons(3).Label)
                      Assert.True(Form1.myButtons(3).Visible)
                  End Sub)
    End Sub

    <Fact>
    Public Sub RightClickOnAHiddenButtonsCellShowsIt()
        File.WriteAllLines("MixWButtons.ini", {"[MB4]", "MB4Label=QRZ", "MB4Hidden=True"})
        Panel.Run(Sub(form)
                      Assert.False(Form1.myButtons(4).Visible)
                      ' Cell 4 is the middle of the second row: three 90 px buttons fit in 300 px.
                      Mouse(form, "OnMouseDown", MouseButtons.Right, 145, 57)
                      Assert.True(Form1.myButtons(4).Visible)
                      Assert.False(Form1.myButtons(4).Hidden)
                      ' The right half and the top of a cell name that cell too.
                      Form1.myButtons(7).Hidden = True
                      Form1.myButtons(7).Visible = False
                      ' Button 7 is at (100, 80), in the third row; (170, 80) is on its right half
                      ' and its top edge.
                      Mouse(form, "OnMouseDown", MouseButtons.Right, 170, 80)
                      Assert.True(Form1.myButtons(7).Visible)
                      ' Right of the last column or below the last button there is no cell.
                      form.Size = New Size(950, 560)
                      Form1.myButtons(9).Hidden = True
                      ' Neither press lands on a cell, so button 9 stays Hidden.
                      Mouse(form, "OnMouseDown", MouseButtons.Right, 920, 22)
                      Mouse(form, "OnMouseDown", MouseButtons.Right, 50, 500)
                      Assert.True(Form1.myButtons(9).Hidden)
                  End Sub)
    End Sub

    ''' <summary>A left press held past the 750 ms drag timer, released at a point of the panel.</summary>
    Private Shared Sub Drag(ByVal button As Form1.MixButton, ByVal target As Point)
        ' The press at (5, 5) starts the drag timer. Pump with a condition that never holds just
        ' runs the message loop for a full second, so the timer ticks.
        Mouse(button, "OnMouseDown", MouseButtons.Left, 5, 5)
        Pump(Function() False, 1000)
        ' Mouse-up coordinates are relative to the button, so the button's Left and Top are
        ' subtracted to land on the panel point.
        Mouse(button, "OnMouseUp", MouseButtons.Left, target.X - button.Left, target.Y - button.Top)
    End Sub

    <Fact>
    Public Sub HoldAndReleaseMovesAButton()
        Panel.Run(Sub(form)
                      ' Released before the drag timer ticks: a click, not a move.
                      Mouse(Form1.myButtons(4), "OnMouseDown", MouseButtons.Left, 5, 5)
                      ' Button 4 is at (100, 45), so this is the panel point (145, 22) in cell 1.
                      ' No timer tick has happened, so nothing moves.
                      Mouse(Form1.myButtons(4), "OnMouseUp", MouseButtons.Left, 145 - 100, 22 - 45)
                      Assert.Equal("Macro1", Form1.myButtons(1).Label)
                      ' Backwards, from cell 4 onto cell 1: the contents between shift forwards.
                      Form1.myButtons(4).CloseSubRx = True
                      Drag(Form1.myButtons(4), New Point(145, 22))
                      ' Trace: Macro4 is removed from index 4 and put in at index 1, so Macro1 to
                      ' Macro3 each move up one cell.
                      Assert.Equal({"Macro0", "Macro4", "Macro1", "Macro2", "Macro3", "Macro5"}, Labels(6))
                      Assert.Equal({False, True, False, False, False}, Form1.myButtons.Cast(Of Form1.MixButton)().Take(5).Select(Function(b) b.CloseSubRx))
                      ' Forwards, from cell 1 onto cell 4: it lands before that cell.
                      Drag(Form1.myButtons(1), New Point(145, 57))
                      ' Trace: from [0,4,1,2,3,5], taking out index 1 pulls Macro2 and Macro3 back
                      ' one. Macro4 then goes in at index 3, just before Macro3, which was in cell
                      ' 4.
                      Assert.Equal({"Macro0", "Macro1", "Macro2", "Macro4", "Macro3", "Macro5"}, Labels(6))
                      ' A release outside the panel moves nothing.
                      Drag(Form1.myButtons(0), New Point(form.Width + 50, 22))
                      Assert.Equal({"Macro0", "Macro1", "Macro2", "Macro4", "Macro3", "Macro5"}, Labels(6))
                      ' At 350 px three buttons still fit a row: cell 4 is the second of the second row.
                      form.Width = 350
                      ' Trace: Macro0 leaves index 0, leaving [1,2,4,3,5], and goes in at index 3,
                      ' before Macro3.
                      Drag(Form1.myButtons(0), New Point(145, 57))
                      Assert.Equal({"Macro1", "Macro2", "Macro4", "Macro0", "Macro3", "Macro5"}, Labels(6))
                      ' Below the last button, or right of the last column, there is no cell.
                      form.Size = New Size(950, 560)
                      Drag(Form1.myButtons(0), New Point(50, 500))
                      Drag(Form1.myButtons(0), New Point(920, 22))
                      Assert.Equal({"Macro1", "Macro2", "Macro4", "Macro0", "Macro3", "Macro5"}, Labels(6))
                  End Sub)
    End Sub

    ''' <summary>The window menu's "Configure MixWButtons" item: WM_SYSCOMMAND with its id, &amp;H10.</summary>
    Private Shared Sub WindowMenu(ByVal form As Form1)
        ' WM_SYSCOMMAND is &H112. The message is built on the form's real window handle.
        Dim message As Message = Message.Create(form.Handle, &H112, New IntPtr(&H10), IntPtr.Zero)
        ' Form.WndProc is called by reflection with virtual dispatch, so the message goes through
        ' the form's own handling, as a menu pick would, and returns only after it is handled.
        GetType(Form).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {message})
    End Sub

    <Fact>
    Public Sub WindowMenuConfiguresThePanel()
        ' other.ini gives button 0 a different label, so loading it shows on the panel.
        File.WriteAllLines("other.ini", {"[MB0]", "MB0Label=Other"})
        Dim shownPaths As New List(Of String)
        Panel.Run(Sub(form)
                      Answer("Configure MixWButtons", Sub(dialog As ConfigDialog)
                                                          shownPaths.Add(dialog.MacroPath.Text)
                                                          dialog.ButtonWidth.Text = "60"
                                                          dialog.ButtonHeight.Text = "20"
                                                          dialog.KeepOnTop.Checked = False
                                                          dialog.LockDialog.Checked = True
                                                          ' With MatchBackColor checked, the panel takes the
                                                          ' desktop colour.
                                                          dialog.MatchBackColor.Checked = True
                                                          dialog.MacroPath.Text = "other.ini"
                                                          dialog.OK_Button.PerformClick()
                                                      End Sub)
                      ' Both answers wait on their timers and reply to the message boxes that
                      ' follow the configuration dialog. Setting DialogResult closes each modal
                      ' box with Yes.
                      Answer(Of Form)("Save Current Macros", Sub(box) box.DialogResult = DialogResult.Yes)
                      Answer(Of Form)("Load New Macros", Sub(box) box.DialogResult = DialogResult.Yes)
                      WindowMenu(form)
                      Assert.Equal(New Size(60, 20), Form1.myButtons(0).Size)
                      Assert.False(form.TopMost)
                      Assert.Equal(FormBorderStyle.FixedSingle, form.FormBorderStyle)
                      Assert.Equal(Color.FromKnownColor(KnownColor.Desktop), form.BackColor)
                      Assert.Equal("Other", Form1.myButtons(0).Label)
                      ' Answering Yes to saving wrote the current labels to the old file before
                      ' the new one was loaded.
                      Assert.Equal("Macro0", New IniFile("MixWButtons.ini").GetString("MB0", "MB0Label", ""))

                      ' Cancel must leave the size and TopMost as they were.
                      Answer("Configure MixWButtons", Sub(dialog As ConfigDialog)
                                                          shownPaths.Add(dialog.MacroPath.Text)
                                                          dialog.ButtonWidth.Text = "120"
                                                          dialog.KeepOnTop.Checked = True
                                                          dialog.Cancel_Button.PerformClick()
                                                      End Sub)
                      WindowMenu(form)
                      Assert.Equal(New Size(60, 20), Form1.myButtons(0).Size)
                      Assert.False(form.TopMost)
                  End Sub)
        ' The second opening shows other.ini, so the path chosen on OK was kept.
        Assert.Equal({"MixWButtons.ini", "other.ini"}, shownPaths)
        ' The new macro file is used from then on.
        Assert.Equal(".\other.ini", New IniFile("MixWButtons.ini").GetString("Config", "MacroPath", ""))
        ' other.ini held only MB0, so Macro1 there shows that closing saved into the new macro
        ' file.
        Assert.Equal("Macro1", New IniFile("other.ini").GetString("MB1", "MB1Label", ""))
    End Sub

    <Fact>
    Public Sub ResizeFlowsTheButtonsIntoRows()
        Panel.Run(Sub(form)
                      form.Size = New Size(520, 200)
                      ' Five 90 px buttons a row; rows that would come within 30 px of the bottom hide.
                      Assert.True(Pump(Function() Form1.myButtons(5).Top = 45, 2000))
                      Assert.Equal(New Point(400, 10), Form1.myButtons(4).Location)
                      Assert.Equal(New Point(0, 45), Form1.myButtons(5).Location)
                      ' Rows start at 10, 45, 80 and 115 and hold buttons 0 to 19. The next row,
                      ' at 150, is too near the bottom of a 200 px form.
                      Assert.True(Form1.myButtons(19).Visible)
                      Assert.False(Form1.myButtons(20).Visible)
                  End Sub)
    End Sub

    <Fact>
    Public Sub PanelClosesAndSavesWhenMixWIsGone()
        Panel.Run(Sub(form)
                      Form1.myButtons(0).Label = "Bye"
                      ' &H10 is WM_CLOSE. Closing the main window ends the MixW process, and the
                      ' panel must then notice and close itself within ten seconds.
                      Form1.PostMessage(Form1.mixWindow, &H10, 0, 0)
                      Assert.True(Pump(Function() form.IsDisposed, 10000))
                  End Sub)
        ' A close caused by losing MixW still saves the changed label.
        Assert.Equal("Bye", New IniFile("MixWButtons.ini").GetString("MB0", "MB0Label", ""))
    End Sub
End Class
