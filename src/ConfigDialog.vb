''' <summary>
''' Modal settings form: the constructor loads a macro file path, two button size strings and four
''' option flags into its controls. The browse button can replace the path with a file chosen in a
''' picker. OK or Cancel sets DialogResult before closing, so the caller can tell which was chosen.
''' </summary>
Public Class ConfigDialog
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Width and height are shown as raw text, so no number check happens here.
    ''' </summary>
    Public Sub New(ByVal inPath As String, ByVal inwidth As String, ByVal inHeight As String, _
                   ByVal inLock As Boolean, ByVal inTop As Boolean, ByVal inBack As Boolean, ByVal inMatch As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MacroPath.Text = inPath
        ButtonWidth.Text = inwidth
        ButtonHeight.Text = inHeight
        LockDialog.Checked = inLock
        KeepOnTop.Checked = inTop
        ReturnFocus.Checked = inBack
        MatchBackColor.Checked = inMatch

    End Sub

    Private Sub ConfigDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub OFDButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OFDButton.Click
        Dim OFD As New OpenFileDialog()

        OFD.Title = "Select Macro Definition File"
        ' The current path may name a file rather than a folder, and RestoreDirectory resets the
        ' working directory after the picker closes.
        OFD.InitialDirectory = MacroPath.Text
        OFD.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        OFD.FilterIndex = 1
        OFD.RestoreDirectory = True

        ' Cancelling the picker leaves the existing path unchanged.
        If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MacroPath.Text = OFD.FileName
        End If

    End Sub

End Class
