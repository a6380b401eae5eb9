' A floating panel of 100 configurable buttons, each of which sends its macro text through a
' late-bound COM object to a running application and then hands focus back to that application's
' main window. On load the form attaches to the running application and finds its window, builds
' the button list, reads settings and macros from INI files, and lays the buttons out in a grid;
' on close it writes them back. A press held past a timer turns into a drag to another grid cell,
' a right click edits a button, and the system menu gains a settings entry. Code in the nested
' button class reaches back into the form through the Form1 default instance and shares its flags
' and settings.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Class Form1

    ' Header for GetDeskTopWindows
    Declare Function GetDesktopWindow Lib "user32" () As Integer
    ''' <summary>
    ''' The ANSI call writes at most cch - 1 characters plus a terminator into the builder and
    ''' returns the count copied. The callbacks test that count, not the builder, to decide whether
    ''' the title is usable.
    ''' </summary>
    Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hwnd As Integer, _
                     ByVal lpString As StringBuilder, ByVal cch As Integer) As Integer
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' The callback must return True to keep the walk going; returning False stops it, which
    ''' mixWindowCallback does once it finds its window.
    ''' </summary>
    Declare Function EnumChildWindows Lib "user32" (ByVal hWndParent As Integer, ByVal lpEnumFunc As EnumChildWindowsCallback, ByVal lParam As Integer) As Integer
    Declare Function PostMessage Lib "user32.dll" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' This value also serves as the command ID of the added system-menu item, so WndProc matches
    ''' WM_SYSCOMMAND carrying it. The system's own Close command uses a different code and still
    ''' closes the form.
    ''' </summary>
    Const WM_CLOSE = &H10
    ' Header for GetDeskTopWindows

    Delegate Function EnumChildWindowsCallback(ByVal hWndParent As Integer, ByVal lparam As Integer) As Boolean
    ''' <summary>
    ''' The late-bound COM automation object. ConnectWithMixW sets it, every button click calls it
    ''' to run a macro, and Form1_FormClosed releases it.
    ''' </summary>
    Public Shared mixw As Object
    ''' <summary>
    ''' The handle of the main window that mixWindowCallback found. A value of 0 means no window was
    ''' found, and MixWExitTimer then has nothing to poll.
    ''' </summary>
    Public Shared mixWindow As Integer = 0
    Public Const GW_HWNDFIRST As Long = 0
    Public Const GW_HWNDLAST As Long = 1
    Public Const GW_HWNDNEXT As Long = 2
    Public Const GW_HWNDPREV As Long = 3
    Public Const GW_OWNER As Long = 4
    Public Const GW_CHILD As Long = 5
    ''' <summary>
    ''' The one shared list, created with 100 entries in Form1_Load. A button's list index is the
    ''' grid cell number used by ArrangeButtons, the hit tests and MoveButtons.
    ''' </summary>
    Public Shared myButtons As ButtonList
    ''' <summary>
    ''' Resolved against the working directory. This file holds the settings, and it also holds the
    ''' macros unless MacroPath points elsewhere.
    ''' </summary>
    Private iniFilePath As String = ".\MixWButtons.ini"
    Private keepOnTop As Boolean = True
    Private returnFocus As Boolean = True
    Private macroPath As String = ""
    ''' <summary>
    ''' Kept as text because these values go through the INI file and the settings dialog's text
    ''' boxes. They are converted implicitly when assigned to a button's Width and Height.
    ''' </summary>
    Private buttonWidth As String = "90"
    Private buttonHeight As String = "25"
    Private lockDialogDimensions As Boolean = False
    Private matchDesktopBackground As Boolean = False
    Private defaultButtonFont As Font
    Private defaultButtonColor As Color = Color.PowderBlue
    Private defaultLabelColor As Color = Color.Black
    ''' <summary>
    ''' A non-right press sets buttonDown, and DragTimer sets buttonMoving if the button is still
    ''' held when it fires. MixButton.Up reads both flags to tell a click from a drag, then clears
    ''' them.
    ''' </summary>
    Private buttonDown As Boolean = False
    Private buttonMoving As Boolean = False
    ''' <summary>
    ''' Holds the pressed button's Sequence, which starts at 1, so MoveButtons receives it minus one
    ''' as a list index.
    ''' </summary>
    Private buttonSequence As Integer = -1
    Private Const MF_SEPARATOR As Integer = &H800
    Private Const MF_BYPOSITION As Integer = &H400
    Private Const WM_SYSCOMMAND As Integer = &H112
    <DllImport("user32.dll", EntryPoint:="GetSystemMenu")> _
    Private Shared Function GetSystemMenu(ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    End Function

    <DllImport("user32", EntryPoint:="InsertMenu")> _
    Private Shared Function InsertMenu(ByVal hMenu As IntPtr, ByVal uPosition As Integer, ByVal uFlags As Integer, _
       ByVal uIDNewItem As IntPtr, ByVal lpNewItem As String) As Boolean
    End Function
    ''' <summary>
    ''' A typed CollectionBase of MixButton. The constructor pre-fills it with default buttons,
    ''' which are not on the form until ArrangeButtons adds them to Controls.
    ''' </summary>
    Public Class ButtonList
        Inherits CollectionBase
        Public Sub New(ByVal CountOfButtons As Integer)
            Dim i As Integer
            ' Buttons are numbered in creation order, so when this is the first code to build
            ' MixButtons, the 100 buttons get sequences 1 to 100, one above their index.
            For i = 0 To CountOfButtons - 1
                Dim aButton As New MixButton()
                Add(aButton)
            Next
        End Sub
        Default Public Property Item(ByVal index As Integer) As MixButton
            Get
                ' CollectionBase rejects an index outside 0 to Count - 1.
                Return CType(List(index), MixButton)
            End Get
            Set(ByVal Value As MixButton)
                List(index) = Value
            End Set
        End Property
        Public Function Add(ByVal button As MixButton) As Integer
            ' Add a button to the end of the List.
            Return (List.Add(button))
        End Function
        Public Sub Insert(ByVal index As Integer, ByVal button As MixButton)
            ' Insert a button at a given position.
            List.Insert(index, button)
        End Sub
        Public Sub Remove(ByVal button As MixButton)
            ' Remove a button.
            List.Remove(button)
        End Sub
        ' Returns true if the button is in the list. Otherwise, returns false.
        Public Function Contains(ByVal button As MixButton) As Boolean
            Return List.Contains(button)
        End Function
    End Class


    ''' <summary>
    ''' A flat button with no tab stop that carries macro text, Hidden and CloseSubRx flags and a
    ''' creation number. It handles its own click, press, release and right-click editing.
    ''' </summary>
    Public Class MixButton
        Inherits Button
        ''' <summary>
        ''' Copied from GlobalSequence at construction. MoveButtons moves content between buttons
        ''' but never this number, so a button's Sequence stays tied to its list slot.
        ''' </summary>
        Public Sequence As Integer = 0
        ''' <summary>
        ''' Shared by all instances and only ever incremented, so every new MixButton takes the next
        ''' number, including the temporary copy in MoveButtons.
        ''' </summary>
        Private Shared GlobalSequence As Integer = 0
        Private Macro As String = ""
        Public CloseSubRx As Boolean = False
        Public Hidden As Boolean = False
        Public Property Label() As String
            Get
                Label = Text
            End Get
            Set(ByVal Value As String)
                Text = Value
            End Set
        End Property
        Public Property MacroText() As String
            Get
                MacroText = Macro
            End Get
            Set(ByVal Value As String)
                Macro = Value

                ' Setting the macro also makes it the button's tooltip, so hovering over the
                ' button shows what it sends.
                Form1.ToolTip1.SetToolTip(Me, Value)
                Form1.ToolTip1.Active = True
                Form1.ToolTip1.ShowAlways = True

            End Set
        End Property
        Public Sub New()
            MyClass.New("Button", -10, -10)
        End Sub
        Public Sub New(ByVal Top As Integer, ByVal Left As Integer)
            MyClass.New("Button", Top, Left)
        End Sub
        ''' <summary>
        ''' All constructors end here. The default label is "Button" plus the new sequence number,
        ''' so the third button built reads "Button 3" until ReadMacroFile replaces it.
        ''' </summary>
        Public Sub New(ByVal ButtonName As String, ByVal TopEdge As Integer, ByVal LeftEdge As Integer)
            GlobalSequence += 1
            Label = ButtonName & " " & (GlobalSequence).ToString
            Sequence = GlobalSequence
            Me.Visible = True
            ' Form1's size settings are strings, and the implicit conversion turns "90" into 90.
            Me.Width = Form1.buttonWidth
            Me.Height = Form1.buttonHeight
            Me.Left = LeftEdge
            Me.Top = TopEdge
            Me.TabStop = False
            Me.FlatStyle = FlatStyle.Flat
            AddHandler Me.Click, AddressOf MixButtonClick

        End Sub
        ''' <summary>
        ''' Runs the macro through the COM object. It then returns focus to the stored window if
        ''' returnFocus is set and re-applies the keep-on-top choice. For buttons flagged CloseSubRx
        ''' it also posts close messages to every window whose title matches the pattern in
        ''' mySubwindowCallback.
        ''' </summary>
        Private Sub MixButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim aButton As MixButton = sender
            mixw.ExecuteMacros(aButton.MacroText)
            If Form1.returnFocus Then
                Form1.SetForegroundWindow(Form1.mixWindow)
            End If
            If Form1.keepOnTop Then
                Form1.TopMost = True
            Else
                Form1.TopMost = False
            End If
            If aButton.CloseSubRx Then
                Form1.CloseSubReceiveWindows()
            End If
        End Sub
        ''' <summary>
        ''' A release ends a press. If DragTimer has already turned the press into a move, the drop
        ''' point picks the target cell and the buttons shift. A quick release only clears the
        ''' flags, and the Click event runs the macro.
        ''' </summary>
        Private Sub Up(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
            If e.Button <> MouseButtons.Right Then
                If Form1.buttonMoving Then
                    Form1.Cursor = Cursors.Default
                    Dim newSequence As Integer
                    ' The coordinates in e are relative to this button, so adding its Location
                    ' gives form coordinates. A button at (100, 45) released at (20, 10) tests
                    ' (120, 55).
                    newSequence = Form1.getSequenceFromXY(Me.Location.X + e.X, Me.Location.Y + e.Y)
                    ' A drop outside any cell cancels the drag without moving anything.
                    If newSequence = -1 Then
                        Form1.DragTimer.Enabled = False
                        Form1.buttonMoving = False
                        Form1.buttonDown = False
                        Exit Sub
                    Else
                        Form1.MoveButtons(Form1.buttonSequence - 1, newSequence)
                    End If
                    Form1.buttonMoving = False
                End If
                Form1.DragTimer.Enabled = False
                Form1.buttonDown = False
            Else
                Exit Sub
            End If
        End Sub
        ''' <summary>
        ''' A non-right press arms a 750 ms timer, and if the button is still down when it ticks,
        ''' DragTimer_Tick turns the press into a move. A right press instead opens the editor,
        ''' seeded with this button's current values.
        ''' </summary>
        Private Sub MixButtonMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            If e.Button <> MouseButtons.Right Then
                Form1.buttonSequence = Sequence
                Form1.buttonDown = True
                Form1.DragTimer.Interval = 750
                Form1.DragTimer.Enabled = True
            Else
                Dim aButton As MixButton = sender
                Dim configForm As New Form2(aButton.Label, aButton.MacroText, aButton.Hidden, aButton.BackColor, aButton.Font, aButton.ForeColor, aButton.Height, aButton.Width, aButton.CloseSubRx)
                ' TopMost is dropped so the panel does not cover the modal editor, then restored
                ' from keepOnTop.
                Form1.TopMost = False
                configForm.ShowDialog()
                If Form1.keepOnTop Then Form1.TopMost = True
                If (configForm.DialogResult = Windows.Forms.DialogResult.OK) Then
                    aButton.Hidden = configForm.HideChecked
                    aButton.CloseSubRx = configForm.CloseSubRx
                    aButton.BackColor = configForm.selectedColor
                    aButton.MacroText = configForm.MacroText
                    aButton.Label = configForm.Label
                    aButton.Font = configForm.selectedFont
                    aButton.ForeColor = configForm.selectedFontColor
                    ' Visibility follows the new Hidden flag at once, without waiting for the next
                    ' call to ArrangeButtons.
                    aButton.Visible = Not aButton.Hidden
                    aButton.Enabled = True
                End If
                ' The dialog's values have already been read back at this point. Dispose runs
                ' whether or not the dialog ended with OK.
                configForm.Dispose()


            End If
        End Sub
    End Class
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters here. The connection must succeed, or End terminates the process. The list and
    ''' the default font must exist before ReadIniFile, because ReadMacroFile fills the list, uses
    ''' the font for missing entries and calls ArrangeButtons.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Connect with MixW's API
        If ConnectWithMixW() = False Then
            End
        End If

        AddSysMenuItems()

        myButtons = New ButtonList(100)
        defaultButtonFont = New Font("MS Trebuchet", 8)
        defaultButtonColor = Color.PowderBlue
        defaultLabelColor = Color.Black
        ReadIniFile()
        Me.Invalidate()
        If keepOnTop Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If
        Me.Text = "N0CALL's MixWButtons V" + Version()

        ToolTip1.Active = True
        ' Every 2 s the exit timer checks that the stored window still has a title.
        MixWExitTimer.Interval = 2000
        MixWExitTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Saves the settings and macros first, then drops the COM reference.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        WriteIniFile()
        mixw = Nothing
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Resize can fire while the form is still being built, before Form1_Load creates the list.
        If myButtons Is Nothing Then Exit Sub
        ArrangeButtons(myButtons)

    End Sub

    ''' <summary>
    ''' Uses the first button's size plus a 10 px gap as the grid cell. With Width 300 and 90x25
    ''' buttons, a release at (150, 40) gives column (150+10)\100 = 1, row 40\35 = 1 and sequence
    ''' 1*3+1 = 4. Returns -1 when the point lies beyond the form or names no button.
    ''' </summary>
    Private Function getSequenceFromXY(ByVal InX As Integer, ByVal InY As Integer) As Integer
        ' ArrangeButtons gives every button the same size, so the first button's size stands for
        ' every cell.
        Dim aButton As MixButton = myButtons.Item(0)
        InX += 10
        If InX > Me.Width Or InY > Me.Height Then
            getSequenceFromXY = -1
            Exit Function
        End If
        ' As many as ArrangeButtons fits in a row, a button and its 10 px gap each, the last one
        ' without its gap: (350+10)\100 gives 3.
        Dim buttonsPerRow As Integer = (Me.Width + 10) \ (aButton.Width + 10)
        Dim displayColumn As Integer = Math.Floor(InX / (aButton.Width + 10))
        Dim displayRow As Integer = Math.Floor(InY / (aButton.Height + 10))
        ' Right of the last column or below the last button there is no button to move to.
        If displayRow >= 0 And displayColumn >= 0 And displayColumn < buttonsPerRow And displayRow * buttonsPerRow + displayColumn < myButtons.Count Then
            getSequenceFromXY = displayRow * buttonsPerRow + displayColumn
            Exit Function
        End If

        getSequenceFromXY = -1

    End Function

    ''' <summary>
    ''' Hidden buttons are invisible, so a right click on their empty cell reaches the form. Row
    ''' and column truncate, and the index is row * buttonsPerRow + column, as in getSequenceFromXY.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim aButton As MixButton = myButtons.Item(0)
            Dim iWidth As Integer = aButton.Width
            Dim iHeight As Integer = aButton.Height
            Dim buttonsPerRow As Integer = (Me.Width + 10) \ (iWidth + 10)
            Dim displayColumn As Integer = e.Location.X \ (iWidth + 10)
            Dim displayRow As Integer = e.Location.Y \ (iHeight + 10)
            If displayRow >= 0 And displayColumn >= 0 And displayColumn < buttonsPerRow And displayRow * buttonsPerRow + displayColumn < myButtons.Count Then
                Dim clickedButtonSequence As Integer = displayRow * buttonsPerRow + displayColumn
                If myButtons.Item(clickedButtonSequence).Hidden Then
                    myButtons.Item(clickedButtonSequence).Hidden = False
                    myButtons.Item(clickedButtonSequence).Visible = True
                End If
                If keepOnTop Then
                    Me.TopMost = True
                Else
                    Me.TopMost = False
                End If
                Me.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lays the buttons out left to right in rows that start 10 px from the top, with 10 px gaps.
    ''' Each button is sized from the settings and added to the form on first use. A row wraps when
    ''' the next button would pass the form's width: at Width 300 with 90 px buttons the lefts are
    ''' 0, 100 and 200, then 300 + 90 exceeds 300 and the next row starts 35 px lower.
    ''' </summary>
    Public Sub ArrangeButtons(ByVal CollectionToArrange As ButtonList)
        Dim aButton As MixButton
        Dim ThisRowTop As Integer = 10
        Dim ThisRowLeft As Integer = 0
        For Each aButton In CollectionToArrange
            aButton.Height = Me.buttonHeight
            aButton.Width = Me.buttonWidth
            If aButton.Parent Is Nothing Then
                Me.Controls.Add(aButton)
            End If
            aButton.Top = ThisRowTop
            aButton.Left = ThisRowLeft
            ' A button whose bottom plus 30 px passes the form's height is hidden whatever its
            ' Hidden flag; otherwise Hidden decides. At Height 300, a 25 px button at top 255 is
            ' hidden, since 255 + 25 + 30 = 310.
            If (ThisRowTop + aButton.Height + 30) > Me.Height Then
                aButton.Visible = False
            Else
                If aButton.Hidden Then
                    aButton.Visible = False
                Else
                    aButton.Visible = True
                End If
            End If
            ThisRowLeft = ThisRowLeft + aButton.Width + 10
            If ThisRowLeft + aButton.Width > Me.Width Then
                ThisRowLeft = 0
                ThisRowTop = ThisRowTop + aButton.Height + 10
            End If
        Next
        ' Every layout pass re-applies the keep-on-top setting, which the dialogs turn off while
        ' they are shown.
        If keepOnTop Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The EnumChildWindows callback. It returns True to keep walking until a window title ends in
    ''' the six-character suffix tested below. It then brings that window forward, stores its handle
    ''' in mixWindow and returns False to stop.
    ''' </summary>
    Function mixWindowCallback(ByVal lhWnd As Integer, ByVal lParam As Integer) As Boolean
        Dim name As New StringBuilder(255)
        Dim nameLength As Integer = GetWindowText(lhWnd, name, 255)
        mixWindowCallback = True
        Dim nameString As String = name.ToString()
        ' A length over 6 keeps Substring(Length - 6) at a valid start.
        If nameLength > 6 Then
            If nameString.Substring(nameString.Length - 6) = "- MixW" Then
                SetForegroundWindow(lhWnd)
                mixWindow = lhWnd
                mixWindowCallback = False
            End If
        End If
    End Function

    ''' <summary>
    ''' GetObject with no path attaches to an instance of the COM class that is already running. On
    ''' Error Resume Next turns a failure into a nonzero Err.Number, which is reported and answered
    ''' with False.
    ''' </summary>
    Private Function ConnectWithMixW() As Boolean
        Err.Number = 0
        On Error Resume Next
        mixw = GetObject(, "MixW2.Application")
        If Err.Number <> 0 Then
            MsgBox("MixW V2 is not running.")
            mixw = Nothing
            Return False
        End If
        Err.Number = 0
        'DECLARACION DE VARIABLES LOCALES
        Dim desktopWindow As Integer = GetDesktopWindow()
        ' Walks the windows under the desktop with mixWindowCallback. The connection fails only
        ' when the call returns 0 and no window was stored, so a walk that stopped early after a
        ' match still counts as success.
        Dim lRetVal As Integer = EnumChildWindows(desktopWindow, AddressOf mixWindowCallback, 0)
        If lRetVal = 0 And mixWindow = 0 Then
            lRetVal = Err.Number
            MsgBox(Err.Description)
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' The new item's command ID is the WM_CLOSE value, which WndProc watches for. A separator at
    ''' position 1 divides the item from the standard entries.
    ''' </summary>
    Private Sub AddSysMenuItems()
        'obtens the system menu to update it
        Dim hMenu As IntPtr = GetSystemMenu(Me.Handle, False)

        ' Add new item for example.
        InsertMenu(hMenu, 0, MF_BYPOSITION, New IntPtr(WM_CLOSE), "Configure MixWButtons")
        InsertMenu(hMenu, 1, MF_SEPARATOR Or MF_BYPOSITION, IntPtr.Zero, Nothing)

    End Sub
    Private Sub ShowConfigDialog()
        Dim tempMacroPath As String = macroPath

        ' The dialog shows the macro path without its leading ".\" or "./".
        If tempMacroPath.Substring(0, 2) = ".\" Or tempMacroPath.Substring(0, 2) = "./" Then
            tempMacroPath = tempMacroPath.Substring(2)
        End If
        Dim configDlg As New ConfigDialog(tempMacroPath, buttonWidth, buttonHeight, lockDialogDimensions, keepOnTop, returnFocus, matchDesktopBackground)
        Me.TopMost = False
        configDlg.ShowDialog()

        Dim response As DialogResult
        If configDlg.DialogResult = DialogResult.OK Then
            keepOnTop = configDlg.KeepOnTop.Checked
            returnFocus = configDlg.ReturnFocus.Checked
            buttonWidth = configDlg.ButtonWidth.Text
            buttonHeight = configDlg.ButtonHeight.Text
            lockDialogDimensions = configDlg.LockDialog.Checked
            matchDesktopBackground = configDlg.MatchBackColor.Checked
            If lockDialogDimensions = True Then
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
            Else
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            End If
            If matchDesktopBackground Then
                Me.BackColor = Color.FromKnownColor(KnownColor.Desktop)
            Else
                Me.BackColor = Color.FromKnownColor(KnownColor.Control)
            End If
            tempMacroPath = configDlg.MacroPath.Text
            ' A bare file name is anchored to the working directory, so "Contest.ini" becomes
            ' ".\Contest.ini". A path containing a slash is kept as typed, and an empty entry
            ' falls back to iniFilePath.
            If tempMacroPath <> "" And Not tempMacroPath.Contains("\") And Not tempMacroPath.Contains("/") Then
                tempMacroPath = ".\" + tempMacroPath
            End If
            If tempMacroPath = "" Then
                tempMacroPath = iniFilePath
            End If
            ' The save prompt comes before macroPath changes, so WriteIniFile still writes the
            ' current buttons to the old file. The new path is stored only after the optional
            ' load.
            If tempMacroPath <> macroPath Then
                Dim displayPath As String = macroPath
                If displayPath.Substring(0, 2) = ".\" Or displayPath.Substring(0, 2) = "./" Then
                    displayPath = displayPath.Substring(2)
                End If
                response = MessageBox.Show("Save current macro definitions to file " + displayPath + "?", "Save Current Macros", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If response = System.Windows.Forms.DialogResult.Yes Then
                    WriteIniFile()
                End If
                displayPath = tempMacroPath
                If displayPath.Substring(0, 2) = ".\" Or displayPath.Substring(0, 2) = "./" Then
                    displayPath = displayPath.Substring(2)
                End If
                response = MessageBox.Show("Load new macro defintions from " + displayPath + "?", "Load New Macros", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If response = System.Windows.Forms.DialogResult.Yes Then
                    ReadMacroFile(tempMacroPath)
                End If
                macroPath = tempMacroPath
            End If
            ArrangeButtons(myButtons)
        ElseIf keepOnTop Then
            ' ArrangeButtons restores TopMost after OK; after Cancel it is restored here.
            Me.TopMost = True
        End If
        configDlg.Dispose()

    End Sub

    ''' <summary>
    ''' The base handler runs first, then the custom system-menu command opens the settings dialog.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)

        If m.Msg = WM_SYSCOMMAND AndAlso m.WParam = New IntPtr(WM_CLOSE) Then

            ShowConfigDialog()

        End If
    End Sub
    ''' <summary>
    ''' Reads window placement and options from iniFilePath and applies them to the form. It
    ''' finishes by loading the macros from MacroPath, which defaults to this same file.
    ''' </summary>
    Private Sub ReadIniFile()
        Dim inifile As IniFile = New IniFile(iniFilePath)
        Dim startx As Integer = inifile.GetInteger("Location", "StartX", 100)
        Dim starty As Integer = inifile.GetString("Location", "StartY", 100)
        ' The stored "True" and "False" strings are converted to Boolean implicitly.
        lockDialogDimensions = inifile.GetString("Config", "LockDialogDimensions", "False")
        keepOnTop = inifile.GetString("Config", "KeepOnTop", "True")
        returnFocus = inifile.GetString("Config", "ReturnFocus", "True")
        matchDesktopBackground = inifile.GetString("Config", "MatchDesktopBackground", "False")
        If lockDialogDimensions = True Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        End If
        ' A negative saved coordinate resets the form to (100, 100) at 300 x 300.
        If startx >= 0 And starty >= 0 Then
            Me.Location = New Point(startx, starty)
            Me.Height = inifile.GetString("Location", "Height", 300)
            Me.Width = inifile.GetString("Location", "Width", 300)
        Else
            Me.Location = New Point(100, 100)
            Me.Height = 300
            Me.Width = 300
            Me.WindowState = FormWindowState.Normal
        End If
        buttonWidth = inifile.GetString("Config", "ButtonWidth", "90")
        buttonHeight = inifile.GetString("Config", "ButtonHeight", "25")
        If keepOnTop Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If
        If matchDesktopBackground Then
            Me.BackColor = Color.FromKnownColor(KnownColor.Desktop)
        Else
            Me.BackColor = Color.FromKnownColor(KnownColor.Control)
        End If
        macroPath = inifile.GetString("Config", "MacroPath", Me.iniFilePath)
        inifile = Nothing
        ReadMacroFile(macroPath)
    End Sub
    ''' <summary>
    ''' Fills every button in list order from MacroPathToRead, where an empty path means
    ''' iniFilePath, then lays the buttons out. Button i is first looked up in its own section
    ''' [MBi]. Only if MBiLabel there is empty does it read all its keys from the shared [Macros]
    ''' section, using the same key names.
    ''' </summary>
    Private Sub ReadMacroFile(ByVal MacroPathToRead As String)

        ' use the INI file to set all the buttons
        If defaultButtonFont Is Nothing Then
            MessageBox.Show("Default font not defined", "Program Logic Error")
        End If
        If MacroPathToRead = "" Then
            MacroPathToRead = iniFilePath
        End If
        Dim inifile As IniFile = New IniFile(MacroPathToRead)
        Dim buttonIndex As Integer = 0
        Dim hasButtonSection As Boolean
        Dim newButtonFontName As String
        Dim newButtonFontSize As String
        Dim newButtonFontStyle As String
        Dim newButtonFont As Font
        Dim aButton As MixButton
        Dim newButtonFontSizeFloat As Single
        Dim newButtonFontStyleInt As FontStyle
        For Each aButton In myButtons
            hasButtonSection = True
            ' For button 3 this tries MB3Label in [MB3], then MB3Label in [Macros], and finally
            ' uses "Macro3".
            aButton.Label = inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "Label", "")
            If aButton.Label = "" Then
                hasButtonSection = False
                aButton.Label = inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "Label", "Macro" & buttonIndex.ToString())
            End If
            If hasButtonSection Then
                aButton.MacroText = inifile.GetString("MB" + buttonIndex.ToString(), "MB" + buttonIndex.ToString() + "Text", "")
                aButton.Hidden = inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "Hidden", "False")
                aButton.CloseSubRx = inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "CloseSubRx", "False")
                newButtonFontName = inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "FontName", defaultButtonFont.Name)
                newButtonFontSize = inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "FontSize", defaultButtonFont.Size.ToString())
                newButtonFontStyle = inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "FontStyle", CType(defaultButtonFont.Style, Integer))
                ' Colors are stored as signed ARGB integers from ToArgb. Missing colors take the
                ' default label and button colors.
                aButton.ForeColor = Color.FromArgb(inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "FontColor", defaultLabelColor.ToArgb()))
                aButton.BackColor = Color.FromArgb(inifile.GetString("MB" & buttonIndex.ToString(), "MB" & buttonIndex.ToString() & "Color", defaultButtonColor.ToArgb()))
            Else
                aButton.MacroText = inifile.GetString("Macros", "MB" + buttonIndex.ToString() + "Text", "")
                aButton.Hidden = inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "Hidden", "False")
                aButton.CloseSubRx = inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "CloseSubRx", "False")
                newButtonFontName = inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "FontName", defaultButtonFont.Name)
                newButtonFontSize = inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "FontSize", defaultButtonFont.Size.ToString())
                newButtonFontStyle = inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "FontStyle", CType(defaultButtonFont.Style, Integer))
                aButton.ForeColor = Color.FromArgb(inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "FontColor", defaultLabelColor.ToArgb()))
                aButton.BackColor = Color.FromArgb(inifile.GetString("Macros", "MB" & buttonIndex.ToString() & "Color", defaultButtonColor.ToArgb()))
            End If

            ' Int truncates, so a saved size of "8.25" becomes 8. The style string holds the
            ' integer value of the FontStyle flags, so 3 means Bold plus Italic.
            newButtonFontSizeFloat = Int(newButtonFontSize)
            newButtonFontStyleInt = CType(Int(newButtonFontStyle), FontStyle)
            newButtonFont = New Font(newButtonFontName, newButtonFontSizeFloat, newButtonFontStyleInt)

            aButton.Font = newButtonFont

            newButtonFont = Nothing
            If aButton.Hidden Then
                aButton.Visible = False
            Else
                aButton.Visible = True
            End If
            buttonIndex += 1
        Next

        inifile = Nothing

        ArrangeButtons(myButtons)

    End Sub

    ''' <summary>
    ''' Writes the settings to iniFilePath and every button to macroPath, with button i in section
    ''' [MBi], the layout that ReadMacroFile tries first.
    ''' </summary>
    Private Sub WriteIniFile()
        Dim inifile As IniFile = New IniFile(iniFilePath)
        inifile.WriteString("Ident", "Program", "N0CALL MixWButtons")
        inifile.WriteString("Ident", "Copyright", "Copyright (c) 2008 Jane Example")
        inifile.WriteString("Ident", "Version", "V" + Version)
        ' A minimized window reports a far negative location. Restoring the form first keeps a
        ' usable position in the file, which ReadIniFile's negative check would otherwise reset.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        End If
        inifile.WriteString("Location", "StartX", Me.Location.X.ToString)
        inifile.WriteString("Location", "StartY", Me.Location.Y.ToString)
        inifile.WriteString("Location", "Height", Me.Height.ToString)
        inifile.WriteString("Location", "Width", Me.Width.ToString)

        inifile.WriteString("Config", "ButtonHeight", buttonHeight.ToString)
        inifile.WriteString("Config", "ButtonWidth", buttonWidth.ToString)
        inifile.WriteString("Config", "LockDialogDimensions", lockDialogDimensions.ToString)
        inifile.WriteString("Config", "KeepOnTop", keepOnTop.ToString)
        inifile.WriteString("Config", "ReturnFocus", returnFocus.ToString)
        inifile.WriteString("Config", "MatchDesktopBackground", matchDesktopBackground.ToString)
        inifile.WriteString("Config", "MacroPath", macroPath)

        inifile = Nothing
        inifile = New IniFile(macroPath)
        Dim aButton As MixButton
        Dim buttonIndex As Integer = 0
        Dim chrEndQuote As String
        For Each aButton In myButtons
            ' The macro is wrapped in double quotes, in single quotes if it contains a double
            ' quote, and in Chr(0) if it contains both. The delimiter therefore differs from every
            ' quote inside the text.
            chrEndQuote = Chr(34)
            If aButton.MacroText.Contains(Chr(34)) Then
                chrEndQuote = Chr(39)
                If aButton.MacroText.Contains(Chr(39)) Then
                    chrEndQuote = Chr(0)
                End If
            End If
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "Text", chrEndQuote & aButton.MacroText & chrEndQuote)
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "Label", aButton.Label)
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "Color", aButton.BackColor.ToArgb())
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "FontSize", aButton.Font.Size.ToString())
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "FontName", aButton.Font.Name)
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "FontStyle", CType(aButton.Font.Style, Integer))
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "FontColor", aButton.ForeColor.ToArgb())
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "Hidden", aButton.Hidden)
            inifile.WriteString("MB" & buttonIndex.ToString, "MB" & buttonIndex.ToString & "CloseSubRx", aButton.CloseSubRx)
            buttonIndex += 1
        Next
        inifile = Nothing
    End Sub
    ''' <summary>
    ''' Moves the content of list slot fromSequence to the target and shifts the slots between by
    ''' one. The controls stay in place; only their text, macro, font, colors and flags move. Going
    ''' backward from 5 to 2, slots 4, 3 and 2 shift up into 5, 4 and 3, and the moved content lands
    ''' in 2.
    ''' </summary>
    Private Sub MoveButtons(ByVal fromSequence As Integer, ByVal toSequence As Integer)
        If fromSequence = toSequence Then Exit Sub
        ' The temporary copy holds the dragged content while the other buttons shift over its
        ' slot.
        Dim clickedButtonCopy As New MixButton()
        clickedButtonCopy.Text = myButtons.Item(fromSequence).Text
        clickedButtonCopy.MacroText = myButtons.Item(fromSequence).MacroText
        clickedButtonCopy.Font = myButtons.Item(fromSequence).Font
        clickedButtonCopy.ForeColor = myButtons.Item(fromSequence).ForeColor
        clickedButtonCopy.BackColor = myButtons.Item(fromSequence).BackColor
        clickedButtonCopy.Hidden = myButtons.Item(fromSequence).Hidden
        clickedButtonCopy.CloseSubRx = myButtons.Item(fromSequence).CloseSubRx
        clickedButtonCopy.Visible = myButtons.Item(fromSequence).Visible
        Dim i As Integer = 0
        If fromSequence > toSequence Then
            For i = fromSequence To toSequence + 1 Step -1
                myButtons.Item(i).Text = myButtons.Item(i - 1).Text
                myButtons.Item(i).MacroText = myButtons.Item(i - 1).MacroText
                myButtons.Item(i).Font = myButtons.Item(i - 1).Font
                myButtons.Item(i).ForeColor = myButtons.Item(i - 1).ForeColor
                myButtons.Item(i).BackColor = myButtons.Item(i - 1).BackColor
                myButtons.Item(i).Hidden = myButtons.Item(i - 1).Hidden
                myButtons.Item(i).CloseSubRx = myButtons.Item(i - 1).CloseSubRx
                myButtons.Item(i).Visible = myButtons.Item(i - 1).Visible
            Next
            myButtons.Item(toSequence).Text = clickedButtonCopy.Text
            myButtons.Item(toSequence).MacroText = clickedButtonCopy.MacroText
            myButtons.Item(toSequence).Font = clickedButtonCopy.Font
            myButtons.Item(toSequence).ForeColor = clickedButtonCopy.ForeColor
            myButtons.Item(toSequence).BackColor = clickedButtonCopy.BackColor
            myButtons.Item(toSequence).Hidden = clickedButtonCopy.Hidden
            myButtons.Item(toSequence).CloseSubRx = clickedButtonCopy.CloseSubRx
            myButtons.Item(toSequence).Visible = clickedButtonCopy.Visible
        Else
            ' Going forward, the content lands just before the target cell. From 1 to 4, slots 2
            ' and 3 shift down into 1 and 2, and the moved content lands in 3.
            For i = fromSequence + 1 To toSequence - 1
                myButtons.Item(i - 1).Text = myButtons.Item(i).Text
                myButtons.Item(i - 1).MacroText = myButtons.Item(i).MacroText
                myButtons.Item(i - 1).Font = myButtons.Item(i).Font
                myButtons.Item(i - 1).ForeColor = myButtons.Item(i).ForeColor
                myButtons.Item(i - 1).BackColor = myButtons.Item(i).BackColor
                myButtons.Item(i - 1).Hidden = myButtons.Item(i).Hidden
                myButtons.Item(i - 1).CloseSubRx = myButtons.Item(i).CloseSubRx
                myButtons.Item(i - 1).Visible = myButtons.Item(i).Visible
            Next
            myButtons.Item(toSequence - 1).Text = clickedButtonCopy.Text
            myButtons.Item(toSequence - 1).MacroText = clickedButtonCopy.MacroText
            myButtons.Item(toSequence - 1).Font = clickedButtonCopy.Font
            myButtons.Item(toSequence - 1).ForeColor = clickedButtonCopy.ForeColor
            myButtons.Item(toSequence - 1).BackColor = clickedButtonCopy.BackColor
            myButtons.Item(toSequence - 1).Hidden = clickedButtonCopy.Hidden
            myButtons.Item(toSequence - 1).CloseSubRx = clickedButtonCopy.CloseSubRx
            myButtons.Item(toSequence - 1).Visible = clickedButtonCopy.Visible
        End If
    End Sub

    Public Sub CloseSubReceiveWindows()

        ' Walks every window under the desktop with mySubwindowCallback.
        EnumChildWindows(GetDesktopWindow(), AddressOf mySubwindowCallback, 0)

    End Sub

    ''' <summary>
    ''' Posts WM_CLOSE to each window whose title matches the Like pattern, such as "RX (2) - x". It
    ''' always returns True, so the walk covers all windows. Posting does not wait for a window to
    ''' close.
    ''' </summary>
    Public Function mySubwindowCallback(ByVal lhWnd As Integer, ByVal lParam As Integer) As Boolean
        Dim name As New StringBuilder(255)
        Dim nameLength As Integer = GetWindowText(lhWnd, name, 255)
        Dim nameString As String = name.ToString()
        mySubwindowCallback = True
        If nameLength > 6 Then
            If nameString Like "RX (*) - *" Then
                PostMessage(lhWnd, WM_CLOSE, 0, 0)
            End If
        End If
    End Function

    ''' <summary>
    ''' Fires 750 ms after a press. If the button is still held, the press becomes a move and the
    ''' cursor changes to show it. The timer keeps running until the release disables it.
    ''' </summary>
    Private Sub DragTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DragTimer.Tick
        If buttonDown Then
            buttonMoving = True
            Me.Cursor = Cursors.SizeAll
        End If
    End Sub

    Public Function Version() As String
        Version = System.Windows.Forms.Application.ProductVersion
        Version = Version.Substring(0, Version.IndexOf(".", Version.IndexOf(".") + 1))
    End Function

    ''' <summary>
    ''' Polls every 2 s while a window is known. GetWindowTextLength gives 0 once the window is
    ''' gone, and the panel then closes, which saves and exits; Mono's Application.Exit would skip
    ''' FormClosed. It also exits if that window's title becomes empty.
    ''' </summary>
    Private Sub MixWExitTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MixWExitTimer.Tick
        ' With no window stored there is nothing to watch.
        If mixWindow = 0 Then
        Else
            If GetWindowTextLength(mixWindow) = 0 Then
                Me.Close()
            End If
        End If
    End Sub

End Class
