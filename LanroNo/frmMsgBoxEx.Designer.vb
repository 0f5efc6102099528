<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgBoxEx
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
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgBoxEx))
    Me.pnlMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel
    Me.picInfo = New System.Windows.Forms.PictureBox
    Me.picIcon = New System.Windows.Forms.PictureBox
    Me.btn3 = New ComponentFactory.Krypton.Toolkit.KryptonButton
    Me.cbDontShow = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Me.btn4 = New ComponentFactory.Krypton.Toolkit.KryptonButton
    Me.btn1 = New ComponentFactory.Krypton.Toolkit.KryptonButton
    Me.lblPrompt = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Me.btn2 = New ComponentFactory.Krypton.Toolkit.KryptonButton
    Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
    Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
    Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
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
    Me.pnlMain.Controls.Add(Me.picInfo)
    Me.pnlMain.Controls.Add(Me.picIcon)
    Me.pnlMain.Controls.Add(Me.btn3)
    Me.pnlMain.Controls.Add(Me.cbDontShow)
    Me.pnlMain.Controls.Add(Me.btn4)
    Me.pnlMain.Controls.Add(Me.btn1)
    Me.pnlMain.Controls.Add(Me.lblPrompt)
    Me.pnlMain.Controls.Add(Me.btn2)
    Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlMain.Location = New System.Drawing.Point(0, 0)
    Me.pnlMain.Name = "pnlMain"
    Me.pnlMain.Size = New System.Drawing.Size(544, 182)
    Me.pnlMain.StateNormal.Color2 = System.Drawing.Color.White
    Me.pnlMain.StateNormal.ColorAngle = -90.0!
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
    Me.picInfo.Location = New System.Drawing.Point(17, 133)
    Me.picInfo.Margin = New System.Windows.Forms.Padding(8)
    Me.picInfo.Name = "picInfo"
    Me.picInfo.Size = New System.Drawing.Size(32, 32)
    Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.picInfo.TabIndex = 10
    Me.picInfo.TabStop = False
    Me.ttForm.SetToolTip(Me.picInfo, "Zusatzinfos anzeigen...")
    '
    'picIcon
    '
    Me.picIcon.BackColor = System.Drawing.Color.Transparent
    Me.picIcon.ErrorImage = Nothing
    Me.picIcon.InitialImage = Nothing
    Me.picIcon.Location = New System.Drawing.Point(12, 12)
    Me.picIcon.Name = "picIcon"
    Me.picIcon.Size = New System.Drawing.Size(32, 32)
    Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.picIcon.TabIndex = 15
    Me.picIcon.TabStop = False
    '
    'btn3
    '
    Me.btn3.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btn3.Location = New System.Drawing.Point(449, 133)
    Me.btn3.Margin = New System.Windows.Forms.Padding(8)
    Me.btn3.Name = "btn3"
    Me.btn3.Size = New System.Drawing.Size(36, 32)
    Me.btn3.StateCommon.Content.ShortText.Prefix = ComponentFactory.Krypton.Toolkit.PaletteTextHotkeyPrefix.None
    Me.btn3.TabIndex = 2
    Me.btn3.Values.Text = "btn3"
    Me.btn3.Visible = False
    '
    'cbDontShow
    '
    Me.cbDontShow.Location = New System.Drawing.Point(65, 70)
    Me.cbDontShow.Margin = New System.Windows.Forms.Padding(16)
    Me.cbDontShow.Name = "cbDontShow"
    Me.cbDontShow.Size = New System.Drawing.Size(220, 20)
    Me.cbDontShow.TabIndex = 14
    Me.cbDontShow.Values.Text = "Diese Meldung nicht mehr anzeigen"
    '
    'btn4
    '
    Me.btn4.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btn4.Location = New System.Drawing.Point(491, 133)
    Me.btn4.Margin = New System.Windows.Forms.Padding(8)
    Me.btn4.Name = "btn4"
    Me.btn4.Size = New System.Drawing.Size(36, 32)
    Me.btn4.StateCommon.Content.ShortText.Prefix = ComponentFactory.Krypton.Toolkit.PaletteTextHotkeyPrefix.None
    Me.btn4.TabIndex = 3
    Me.btn4.Values.Text = "btn4"
    Me.btn4.Visible = False
    '
    'btn1
    '
    Me.btn1.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btn1.Location = New System.Drawing.Point(365, 133)
    Me.btn1.Margin = New System.Windows.Forms.Padding(8)
    Me.btn1.Name = "btn1"
    Me.btn1.Size = New System.Drawing.Size(36, 32)
    Me.btn1.StateCommon.Content.ShortText.Prefix = ComponentFactory.Krypton.Toolkit.PaletteTextHotkeyPrefix.None
    Me.btn1.TabIndex = 0
    Me.btn1.Values.Text = "btn1"
    Me.btn1.Visible = False
    '
    'lblPrompt
    '
    Me.lblPrompt.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.lblPrompt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
    Me.lblPrompt.Location = New System.Drawing.Point(65, 30)
    Me.lblPrompt.MaximumSize = New System.Drawing.Size(500, 0)
    Me.lblPrompt.MinimumSize = New System.Drawing.Size(450, 0)
    Me.lblPrompt.Name = "lblPrompt"
    Me.lblPrompt.Size = New System.Drawing.Size(450, 15)
    Me.lblPrompt.Text = "lblPrompt"
    Me.lblPrompt.UseMnemonic = False
    '
    'btn2
    '
    Me.btn2.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btn2.Location = New System.Drawing.Point(407, 133)
    Me.btn2.Margin = New System.Windows.Forms.Padding(8)
    Me.btn2.Name = "btn2"
    Me.btn2.Size = New System.Drawing.Size(36, 32)
    Me.btn2.StateCommon.Content.ShortText.Prefix = ComponentFactory.Krypton.Toolkit.PaletteTextHotkeyPrefix.None
    Me.btn2.TabIndex = 1
    Me.btn2.Values.Text = "btn2"
    Me.btn2.Visible = False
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
    'frmMsgBoxEx
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSize = True
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.CancelButton = Me.btn4
    Me.ClientSize = New System.Drawing.Size(544, 182)
    Me.ControlBox = False
    Me.Controls.Add(Me.pnlMain)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(300, 28)
    Me.Name = "frmMsgBoxEx"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Hinweis:"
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
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btn3 As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents btn2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btn4 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btn1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cbDontShow As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents lblPrompt As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
  End Class
