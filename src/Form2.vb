''' <summary>
''' A modal editor for one macro button. The constructor copies the button's label, macro, flags,
''' colours, font and size into the controls and a sample button. The label box and the colour and
''' font pickers update that sample as the user works. OK copies the texts and check states into the
''' public fields and returns DialogResult.OK; Cancel returns Cancel. The colour and font fields
''' change as soon as a picker is confirmed, so they only match the other results when the dialog
''' ends with OK.
''' </summary>
Public Class Form2
    ' What the editor gives back after OK; the caller reads these and the selected colours and font.
    Public Label As String
    Public MacroText As String
    Public HideChecked As Boolean
    Public CloseSubRx As Boolean
    Public selectedColor As Color
    Public selectedFont As Font
    Public selectedFontColor As Color

    ''' <summary>
    ''' Fills the controls and the sample button from the button being edited, so OK with nothing
    ''' changed gives back what came in.
    ''' </summary>
    Public Sub New(ByVal inLabel As String, ByVal inMacro As String, ByVal inHidden As Boolean, ByVal inColor As Color, _
                   ByVal inFont As Font, ByVal inFontColor As Color, ByVal inHeight As Integer, ByVal inWidth As Integer, ByVal inCloseSubRx As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Setting the text raises TextChanged, which also puts the label on the sample button.
        LabelText.Text = inLabel
        MacroTextBox.Text = inMacro
        HideCheck.Checked = inHidden
        CloseSubRxCheck.Checked = inCloseSubRx
        selectedColor = inColor
        selectedFont = inFont
        selectedFontColor = inFontColor
        ' The sample takes the real button's size, so its label wraps the way the panel's button
        ' will.
        SampleButton.Size = New Size(inWidth, inHeight)
        SampleButton.BackColor = inColor
        SampleButton.Font = inFont
        SampleButton.ForeColor = inFontColor
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Label, MacroText, HideChecked and CloseSubRx are assigned only here, so after Cancel
        ' they keep whatever they held before.
        Label = LabelText.Text
        MacroText = MacroTextBox.Text
        HideChecked = HideCheck.Checked
        CloseSubRx = CloseSubRxCheck.Checked
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LabelText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelText.TextChanged
        SampleButton.Text = LabelText.Text
    End Sub

    Private Sub ColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButton.Click
        Dim CD As New ColorDialog()
        ' The picker opens on the current colour, so OK with no change keeps it.
        CD.Color = selectedColor
        If CD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            selectedColor = CD.Color
            SampleButton.BackColor = selectedColor
        End If
    End Sub

    Private Sub FontButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontButton.Click
        Dim FD As New FontDialog()
        ' With ShowColor on, the font dialog also picks the text colour, which is kept apart in
        ' selectedFontColor.
        FD.ShowColor = True
        FD.Font = selectedFont
        FD.Color = selectedFontColor
        If FD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            selectedFont = FD.Font
            selectedFontColor = FD.Color
            SampleButton.Font = selectedFont
            SampleButton.ForeColor = selectedFontColor
        End If
    End Sub

End Class
