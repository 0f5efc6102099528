<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInpBoxEx
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInpBoxEx))
        Me.pnlMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.lblPrompt = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.txtInput = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.cbCheckbox = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.AutoSize = True
        Me.pnlMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlMain.Controls.Add(Me.cbCheckbox)
        Me.pnlMain.Controls.Add(Me.picInfo)
        Me.pnlMain.Controls.Add(Me.lblPrompt)
        Me.pnlMain.Controls.Add(Me.txtInput)
        Me.pnlMain.Controls.Add(Me.btnOK)
        Me.pnlMain.Controls.Add(Me.picIcon)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlMain.Size = New System.Drawing.Size(404, 137)
        Me.pnlMain.StateNormal.Color2 = System.Drawing.Color.White
        Me.pnlMain.StateNormal.ColorAngle = -90
        Me.pnlMain.StateNormal.ColorStyle = CType(13, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.pnlMain.TabIndex = 0
        '
        'picInfo
        '
        Me.picInfo.BackColor = System.Drawing.Color.Transparent
        Me.picInfo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picInfo.ErrorImage = Nothing
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.InitialImage = Nothing
        Me.picInfo.Location = New System.Drawing.Point(12, 93)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(32, 32)
        Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picInfo.TabIndex = 11
        Me.picInfo.TabStop = False
        '
        'lblPrompt
        '
        Me.lblPrompt.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblPrompt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblPrompt.Location = New System.Drawing.Point(62, 28)
        Me.lblPrompt.MaximumSize = New System.Drawing.Size(500, 0)
        Me.lblPrompt.MinimumSize = New System.Drawing.Size(300, 0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(300, 15)
        Me.lblPrompt.Text = "lblPrompt"
        '
        'txtInput
        '
        Me.txtInput.Location = New System.Drawing.Point(62, 57)
        Me.txtInput.Margin = New System.Windows.Forms.Padding(16)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(300, 20)
        Me.txtInput.TabIndex = 0
        Me.txtInput.UseMnemonic = False
        Me.txtInput.WordWrap = False
        '
        'btnOK
        '
        Me.btnOK.AutoSize = True
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(239, 96)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 30)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Values.Text = "OK"
        '
        'picIcon
        '
        Me.picIcon.BackColor = System.Drawing.Color.Transparent
        Me.picIcon.ErrorImage = Nothing
        Me.picIcon.InitialImage = Nothing
        Me.picIcon.Location = New System.Drawing.Point(11, 12)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(32, 32)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabIndex = 2
        Me.picIcon.TabStop = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(313, 96)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Values.Text = " Abbrechen"
        '
        'KryptonManager
        '
        Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Blue
        '
        'ilIcons
        '
        Me.ilIcons.ImageStream = CType(resources.GetObject("ilIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ilIcons.Images.SetKeyName(0, "Info")
        Me.ilIcons.Images.SetKeyName(1, "Question")
        Me.ilIcons.Images.SetKeyName(2, "Exclamation")
        Me.ilIcons.Images.SetKeyName(3, "Critical")
        '
        'cbCheckbox
        '
        Me.cbCheckbox.Location = New System.Drawing.Point(62, 96)
        Me.cbCheckbox.Name = "cbCheckbox"
        Me.cbCheckbox.Size = New System.Drawing.Size(99, 20)
        Me.cbCheckbox.TabIndex = 13
        Me.cbCheckbox.Values.Text = "CheckboxText"
        Me.cbCheckbox.Visible = False
        '
        'frmInpBoxEx
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(404, 137)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 28)
        Me.Name = "frmInpBoxEx"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Eingabe:"
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlMain As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents txtInput As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents lblPrompt As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents cbCheckbox As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
