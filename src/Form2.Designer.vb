<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelText = New System.Windows.Forms.TextBox()
        Me.MacroTextBox = New System.Windows.Forms.TextBox()
        Me.HideCheck = New System.Windows.Forms.CheckBox()
        Me.CloseSubRxCheck = New System.Windows.Forms.CheckBox()
        Me.ColorButton = New System.Windows.Forms.Button()
        Me.FontButton = New System.Windows.Forms.Button()
        Me.SampleButton = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Macro:"
        '
        'LabelText
        '
        Me.LabelText.Location = New System.Drawing.Point(77, 12)
        Me.LabelText.Name = "LabelText"
        Me.LabelText.Size = New System.Drawing.Size(201, 20)
        Me.LabelText.TabIndex = 1
        '
        'MacroTextBox
        '
        Me.MacroTextBox.Location = New System.Drawing.Point(77, 38)
        Me.MacroTextBox.Name = "MacroTextBox"
        Me.MacroTextBox.Size = New System.Drawing.Size(201, 20)
        Me.MacroTextBox.TabIndex = 3
        '
        'HideCheck
        '
        Me.HideCheck.AutoSize = True
        Me.HideCheck.Location = New System.Drawing.Point(5, 68)
        Me.HideCheck.Name = "HideCheck"
        Me.HideCheck.Size = New System.Drawing.Size(82, 17)
        Me.HideCheck.TabIndex = 4
        Me.HideCheck.Text = "Hide button"
        Me.HideCheck.UseVisualStyleBackColor = True
        '
        'CloseSubRxCheck
        '
        Me.CloseSubRxCheck.AutoSize = True
        Me.CloseSubRxCheck.Location = New System.Drawing.Point(5, 91)
        Me.CloseSubRxCheck.Name = "CloseSubRxCheck"
        Me.CloseSubRxCheck.Size = New System.Drawing.Size(220, 17)
        Me.CloseSubRxCheck.TabIndex = 5
        Me.CloseSubRxCheck.Text = "Close sub-receive windows after macro"
        Me.CloseSubRxCheck.UseVisualStyleBackColor = True
        '
        'ColorButton
        '
        Me.ColorButton.Location = New System.Drawing.Point(5, 118)
        Me.ColorButton.Name = "ColorButton"
        Me.ColorButton.Size = New System.Drawing.Size(67, 23)
        Me.ColorButton.TabIndex = 6
        Me.ColorButton.Text = "Color..."
        Me.ColorButton.UseVisualStyleBackColor = True
        '
        'FontButton
        '
        Me.FontButton.Location = New System.Drawing.Point(78, 118)
        Me.FontButton.Name = "FontButton"
        Me.FontButton.Size = New System.Drawing.Size(67, 23)
        Me.FontButton.TabIndex = 7
        Me.FontButton.Text = "Font..."
        Me.FontButton.UseVisualStyleBackColor = True
        '
        'SampleButton
        '
        Me.SampleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SampleButton.Location = New System.Drawing.Point(151, 118)
        Me.SampleButton.Name = "SampleButton"
        Me.SampleButton.TabStop = False
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(120, 184)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(193, 184)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 222)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelText)
        Me.Controls.Add(Me.MacroTextBox)
        Me.Controls.Add(Me.HideCheck)
        Me.Controls.Add(Me.CloseSubRxCheck)
        Me.Controls.Add(Me.ColorButton)
        Me.Controls.Add(Me.FontButton)
        Me.Controls.Add(Me.SampleButton)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Macro Button"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelText As System.Windows.Forms.TextBox
    Friend WithEvents MacroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HideCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CloseSubRxCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ColorButton As System.Windows.Forms.Button
    Friend WithEvents FontButton As System.Windows.Forms.Button
    Friend WithEvents SampleButton As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
