<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigDialog))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonWidth = New System.Windows.Forms.TextBox()
        Me.ButtonHeight = New System.Windows.Forms.TextBox()
        Me.MacroPath = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.LockDialog = New System.Windows.Forms.CheckBox()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.KeepOnTop = New System.Windows.Forms.CheckBox()
        Me.ReturnFocus = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MatchBackColor = New System.Windows.Forms.CheckBox()
        Me.OFDButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Button Width:"
        Me.ToolTip1.SetToolTip(Me.Label3, "Width of each button in the button palette")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(131, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Button Height:"
        Me.ToolTip1.SetToolTip(Me.Label2, "Height of each button in the button palette")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Macro File:"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ButtonWidth
        '
        Me.ButtonWidth.Location = New System.Drawing.Point(77, 46)
        Me.ButtonWidth.Name = "ButtonWidth"
        Me.ButtonWidth.Size = New System.Drawing.Size(35, 20)
        Me.ButtonWidth.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.ButtonWidth, "Width of each button in the button palette")
        '
        'ButtonHeight
        '
        Me.ButtonHeight.Location = New System.Drawing.Point(208, 46)
        Me.ButtonHeight.Name = "ButtonHeight"
        Me.ButtonHeight.Size = New System.Drawing.Size(35, 20)
        Me.ButtonHeight.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.ButtonHeight, "Height of each button in the button palette")
        '
        'MacroPath
        '
        Me.MacroPath.Location = New System.Drawing.Point(77, 12)
        Me.MacroPath.Name = "MacroPath"
        Me.MacroPath.Size = New System.Drawing.Size(166, 20)
        Me.MacroPath.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.MacroPath, resources.GetString("MacroPath.ToolTip"))
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(120, 184)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 15
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'LockDialog
        '
        Me.LockDialog.AutoSize = True
        Me.LockDialog.Location = New System.Drawing.Point(5, 85)
        Me.LockDialog.Name = "LockDialog"
        Me.LockDialog.Size = New System.Drawing.Size(140, 17)
        Me.LockDialog.TabIndex = 19
        Me.LockDialog.Text = "Lock palette dimensions"
        Me.LockDialog.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(193, 184)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 16
        Me.Cancel_Button.Text = "Cancel"
        '
        'KeepOnTop
        '
        Me.KeepOnTop.AutoSize = True
        Me.KeepOnTop.Checked = True
        Me.KeepOnTop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.KeepOnTop.Location = New System.Drawing.Point(5, 135)
        Me.KeepOnTop.Name = "KeepOnTop"
        Me.KeepOnTop.Size = New System.Drawing.Size(92, 17)
        Me.KeepOnTop.TabIndex = 18
        Me.KeepOnTop.Text = "Always on top"
        Me.KeepOnTop.UseVisualStyleBackColor = True
        '
        'ReturnFocus
        '
        Me.ReturnFocus.AutoSize = True
        Me.ReturnFocus.Checked = True
        Me.ReturnFocus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ReturnFocus.Location = New System.Drawing.Point(5, 111)
        Me.ReturnFocus.Name = "ReturnFocus"
        Me.ReturnFocus.Size = New System.Drawing.Size(218, 17)
        Me.ReturnFocus.TabIndex = 17
        Me.ReturnFocus.Text = "Return focus to MixW from MixWButtons"
        Me.ReturnFocus.UseVisualStyleBackColor = True
        '
        'MatchBackColor
        '
        Me.MatchBackColor.AutoSize = True
        Me.MatchBackColor.Location = New System.Drawing.Point(5, 158)
        Me.MatchBackColor.Name = "MatchBackColor"
        Me.MatchBackColor.Size = New System.Drawing.Size(157, 17)
        Me.MatchBackColor.TabIndex = 26
        Me.MatchBackColor.Text = "Match desktop background"
        Me.MatchBackColor.UseVisualStyleBackColor = True
        '
        'OFDButton
        '
        Me.OFDButton.Location = New System.Drawing.Point(249, 10)
        Me.OFDButton.Name = "OFDButton"
        Me.OFDButton.Size = New System.Drawing.Size(29, 23)
        Me.OFDButton.TabIndex = 27
        Me.OFDButton.Text = "..."
        Me.OFDButton.UseVisualStyleBackColor = True
        '
        'ConfigDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 222)
        Me.Controls.Add(Me.OFDButton)
        Me.Controls.Add(Me.MatchBackColor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonWidth)
        Me.Controls.Add(Me.ButtonHeight)
        Me.Controls.Add(Me.MacroPath)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.LockDialog)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.KeepOnTop)
        Me.Controls.Add(Me.ReturnFocus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure MixWButtons"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonWidth As System.Windows.Forms.TextBox
    Friend WithEvents ButtonHeight As System.Windows.Forms.TextBox
    Friend WithEvents MacroPath As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents LockDialog As System.Windows.Forms.CheckBox
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents KeepOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents ReturnFocus As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MatchBackColor As System.Windows.Forms.CheckBox
    Friend WithEvents OFDButton As System.Windows.Forms.Button

End Class
