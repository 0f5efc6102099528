<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInfo))
        Me.lblProdukt = New System.Windows.Forms.Label()
        Me.lblCR = New System.Windows.Forms.Label()
        Me.lblProg1 = New System.Windows.Forms.Label()
        Me.lblProg2 = New System.Windows.Forms.Label()
        Me.lblKatAnforderung = New System.Windows.Forms.Label()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.lblAdr1 = New System.Windows.Forms.Label()
        Me.lblAdr2 = New System.Windows.Forms.Label()
        Me.lblAdr3 = New System.Windows.Forms.Label()
        Me.lblAdr4 = New System.Windows.Forms.Label()
        Me.ttToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.llInfoMail = New System.Windows.Forms.LinkLabel()
        Me.lblTTD = New System.Windows.Forms.Label()
        Me.lblAddInWorld = New System.Windows.Forms.LinkLabel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnShowOrder = New System.Windows.Forms.Button()
        Me.imgWeekly0 = New System.Windows.Forms.PictureBox()
        Me.lblWerbung = New System.Windows.Forms.Label()
        Me.urlAbo = New System.Windows.Forms.LinkLabel()
        Me.lblTools = New System.Windows.Forms.Label()
        Me.urlToolsKatalog = New System.Windows.Forms.LinkLabel()
        Me.llServiceMail = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.imgWeekly4 = New System.Windows.Forms.PictureBox()
        Me.imgWeekly1 = New System.Windows.Forms.PictureBox()
        Me.imgWeekly2 = New System.Windows.Forms.PictureBox()
        Me.imgWeekly3 = New System.Windows.Forms.PictureBox()
        Me.imgWeekly5 = New System.Windows.Forms.PictureBox()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWeekly0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWeekly4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWeekly1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWeekly2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWeekly3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgWeekly5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProdukt
        '
        Me.lblProdukt.Font = New System.Drawing.Font("Tahoma", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProdukt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblProdukt.Location = New System.Drawing.Point(12, 16)
        Me.lblProdukt.Name = "lblProdukt"
        Me.lblProdukt.Size = New System.Drawing.Size(321, 48)
        Me.lblProdukt.TabIndex = 0
        Me.lblProdukt.Text = "DranoNia Mailverteiler v1.00"
        Me.lblProdukt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblProdukt.UseMnemonic = False
        '
        'lblCR
        '
        Me.lblCR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCR.ForeColor = System.Drawing.Color.Gray
        Me.lblCR.Location = New System.Drawing.Point(16, 64)
        Me.lblCR.Name = "lblCR"
        Me.lblCR.Size = New System.Drawing.Size(317, 19)
        Me.lblCR.TabIndex = 1
        Me.lblCR.Text = "2005 (c) by DranoNia Publishing, Max Mustermann"
        Me.lblCR.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCR.UseMnemonic = False
        '
        'lblProg1
        '
        Me.lblProg1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProg1.ForeColor = System.Drawing.Color.Gray
        Me.lblProg1.Location = New System.Drawing.Point(16, 83)
        Me.lblProg1.Name = "lblProg1"
        Me.lblProg1.Size = New System.Drawing.Size(317, 19)
        Me.lblProg1.TabIndex = 2
        Me.lblProg1.Text = "Programmierung & Dokumentation"
        Me.lblProg1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblProg1.UseMnemonic = False
        '
        'lblProg2
        '
        Me.lblProg2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProg2.ForeColor = System.Drawing.Color.Gray
        Me.lblProg2.Location = New System.Drawing.Point(16, 102)
        Me.lblProg2.Name = "lblProg2"
        Me.lblProg2.Size = New System.Drawing.Size(317, 19)
        Me.lblProg2.TabIndex = 3
        Me.lblProg2.Text = "Erika Beispiel & Hans Muster"
        Me.lblProg2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblProg2.UseMnemonic = False
        '
        'lblKatAnforderung
        '
        Me.lblKatAnforderung.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKatAnforderung.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKatAnforderung.Location = New System.Drawing.Point(16, 144)
        Me.lblKatAnforderung.Name = "lblKatAnforderung"
        Me.lblKatAnforderung.Size = New System.Drawing.Size(317, 19)
        Me.lblKatAnforderung.TabIndex = 4
        Me.lblKatAnforderung.Text = "Fordern Sie unseren kostenlosen Katalog an:"
        Me.lblKatAnforderung.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblKatAnforderung.UseMnemonic = False
        '
        'picLogo
        '
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.picLogo.Location = New System.Drawing.Point(113, 177)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(122, 32)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 13
        Me.picLogo.TabStop = False
        Me.picLogo.Tag = "|Besuchen Sie uns im Internet...||Visit our homepage..."
        '
        'lblAdr1
        '
        Me.lblAdr1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdr1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdr1.Location = New System.Drawing.Point(16, 212)
        Me.lblAdr1.Name = "lblAdr1"
        Me.lblAdr1.Size = New System.Drawing.Size(317, 18)
        Me.lblAdr1.TabIndex = 14
        Me.lblAdr1.Text = "DranoNia Publishing, Max Mustermann"
        Me.lblAdr1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAdr1.UseMnemonic = False
        '
        'lblAdr2
        '
        Me.lblAdr2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdr2.Location = New System.Drawing.Point(16, 230)
        Me.lblAdr2.Name = "lblAdr2"
        Me.lblAdr2.Size = New System.Drawing.Size(317, 18)
        Me.lblAdr2.TabIndex = 15
        Me.lblAdr2.Text = "Musterstraße 1"
        Me.lblAdr2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAdr2.UseMnemonic = False
        '
        'lblAdr3
        '
        Me.lblAdr3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdr3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdr3.Location = New System.Drawing.Point(16, 248)
        Me.lblAdr3.Name = "lblAdr3"
        Me.lblAdr3.Size = New System.Drawing.Size(317, 18)
        Me.lblAdr3.TabIndex = 16
        Me.lblAdr3.Text = "12345 Musterstadt"
        Me.lblAdr3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAdr3.UseMnemonic = False
        '
        'lblAdr4
        '
        Me.lblAdr4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdr4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAdr4.Location = New System.Drawing.Point(16, 266)
        Me.lblAdr4.Name = "lblAdr4"
        Me.lblAdr4.Size = New System.Drawing.Size(317, 18)
        Me.lblAdr4.TabIndex = 17
        Me.lblAdr4.Text = "Fax: 01234-5678"
        Me.lblAdr4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAdr4.UseMnemonic = False
        '
        'ilIcons
        '
        Me.ilIcons.ImageStream = CType(resources.GetObject("ilIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ilIcons.Images.SetKeyName(0, "Mail")
        Me.ilIcons.Images.SetKeyName(1, "Help")
        Me.ilIcons.Images.SetKeyName(2, "Info")
        '
        'llInfoMail
        '
        Me.llInfoMail.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llInfoMail.ImageKey = "Mail"
        Me.llInfoMail.ImageList = Me.ilIcons
        Me.llInfoMail.Location = New System.Drawing.Point(110, 284)
        Me.llInfoMail.Name = "llInfoMail"
        Me.llInfoMail.Size = New System.Drawing.Size(154, 20)
        Me.llInfoMail.TabIndex = 18
        Me.llInfoMail.TabStop = True
        Me.llInfoMail.Tag = "info@publisher.example|Katalog anfordern...|info@publisher.example|Get catalog..."
        Me.llInfoMail.Text = "info@publisher.example"
        Me.llInfoMail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.llInfoMail.UseMnemonic = False
        '
        'lblTTD
        '
        Me.lblTTD.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTTD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTTD.Location = New System.Drawing.Point(16, 324)
        Me.lblTTD.Name = "lblTTD"
        Me.lblTTD.Size = New System.Drawing.Size(317, 19)
        Me.lblTTD.TabIndex = 19
        Me.lblTTD.Text = "Tipps, Tools & Downloads:"
        Me.lblTTD.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTTD.UseMnemonic = False
        '
        'lblAddInWorld
        '
        Me.lblAddInWorld.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddInWorld.Location = New System.Drawing.Point(16, 343)
        Me.lblAddInWorld.Name = "lblAddInWorld"
        Me.lblAddInWorld.Size = New System.Drawing.Size(317, 25)
        Me.lblAddInWorld.TabIndex = 20
        Me.lblAddInWorld.TabStop = True
        Me.lblAddInWorld.Tag = "Add-In-World-Gesamtkatalog|Katalog aufrufen...|Add-In-World Catalog|Show catalog..." & _
            ""
        Me.lblAddInWorld.Text = "Add-In-World-Gesamtkatalog"
        Me.lblAddInWorld.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHelp
        '
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.ImageKey = "Help"
        Me.btnHelp.ImageList = Me.ilIcons
        Me.btnHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnHelp.Location = New System.Drawing.Point(597, 384)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Padding = New System.Windows.Forms.Padding(3, 1, 1, 1)
        Me.btnHelp.Size = New System.Drawing.Size(70, 26)
        Me.btnHelp.TabIndex = 21
        Me.btnHelp.Tag = " Hilfe|Hilfe zum Add-In anzeigen...| Help|Show documentation of add in..."
        Me.btnHelp.Text = " Hilfe"
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(673, 384)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(62, 26)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "OK"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnShowOrder
        '
        Me.btnShowOrder.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnShowOrder.Location = New System.Drawing.Point(12, 384)
        Me.btnShowOrder.Name = "btnShowOrder"
        Me.btnShowOrder.Size = New System.Drawing.Size(127, 30)
        Me.btnShowOrder.TabIndex = 23
        Me.btnShowOrder.Tag = "Vollversion bestellen||Order full version|"
        Me.btnShowOrder.Text = "Vollversion bestellen"
        Me.btnShowOrder.UseMnemonic = False
        Me.btnShowOrder.UseVisualStyleBackColor = True
        Me.btnShowOrder.Visible = False
        '
        'imgWeekly0
        '
        Me.imgWeekly0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgWeekly0.Image = CType(resources.GetObject("imgWeekly0.Image"), System.Drawing.Image)
        Me.imgWeekly0.Location = New System.Drawing.Point(445, 16)
        Me.imgWeekly0.Name = "imgWeekly0"
        Me.imgWeekly0.Size = New System.Drawing.Size(100, 33)
        Me.imgWeekly0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWeekly0.TabIndex = 24
        Me.imgWeekly0.TabStop = False
        '
        'lblWerbung
        '
        Me.lblWerbung.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWerbung.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWerbung.Location = New System.Drawing.Point(451, 52)
        Me.lblWerbung.Name = "lblWerbung"
        Me.lblWerbung.Size = New System.Drawing.Size(283, 95)
        Me.lblWerbung.TabIndex = 25
        Me.lblWerbung.Text = "lblWerbung"
        Me.lblWerbung.UseMnemonic = False
        '
        'urlAbo
        '
        Me.urlAbo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.urlAbo.Location = New System.Drawing.Point(451, 163)
        Me.urlAbo.Name = "urlAbo"
        Me.urlAbo.Size = New System.Drawing.Size(283, 25)
        Me.urlAbo.TabIndex = 26
        Me.urlAbo.TabStop = True
        Me.urlAbo.Text = "Kostenloses Abo anfordern"
        Me.urlAbo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTools
        '
        Me.lblTools.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTools.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTools.Location = New System.Drawing.Point(491, 220)
        Me.lblTools.Name = "lblTools"
        Me.lblTools.Size = New System.Drawing.Size(244, 38)
        Me.lblTools.TabIndex = 27
        Me.lblTools.Text = "Weitere Outlook-Tools von DranoNia Publishing:"
        Me.lblTools.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTools.UseMnemonic = False
        '
        'urlToolsKatalog
        '
        Me.urlToolsKatalog.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.urlToolsKatalog.Location = New System.Drawing.Point(494, 258)
        Me.urlToolsKatalog.Name = "urlToolsKatalog"
        Me.urlToolsKatalog.Size = New System.Drawing.Size(240, 25)
        Me.urlToolsKatalog.TabIndex = 28
        Me.urlToolsKatalog.TabStop = True
        Me.urlToolsKatalog.Text = "Outlook-Katalog"
        Me.urlToolsKatalog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llServiceMail
        '
        Me.llServiceMail.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llServiceMail.ImageKey = "Mail"
        Me.llServiceMail.ImageList = Me.ilIcons
        Me.llServiceMail.Location = New System.Drawing.Point(495, 348)
        Me.llServiceMail.Name = "llServiceMail"
        Me.llServiceMail.Size = New System.Drawing.Size(201, 20)
        Me.llServiceMail.TabIndex = 29
        Me.llServiceMail.TabStop = True
        Me.llServiceMail.Tag = "kundenservice@publisher.example|Klicken Sie hier, um eine E-Mail an den Kundenservice" & _
            " zu schreiben...|kundenservice@publisher.example|Click to write a mail to service..." & _
            "."
        Me.llServiceMail.Text = "kundenservice@publisher.example"
        Me.llServiceMail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.llServiceMail.UseMnemonic = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(452, 321)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 22)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Fragen, Probleme?"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label1.UseMnemonic = False
        '
        'imgWeekly4
        '
        Me.imgWeekly4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgWeekly4.Image = CType(resources.GetObject("imgWeekly4.Image"), System.Drawing.Image)
        Me.imgWeekly4.Location = New System.Drawing.Point(338, 475)
        Me.imgWeekly4.Name = "imgWeekly4"
        Me.imgWeekly4.Size = New System.Drawing.Size(100, 33)
        Me.imgWeekly4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWeekly4.TabIndex = 31
        Me.imgWeekly4.TabStop = False
        Me.imgWeekly4.Visible = False
        '
        'imgWeekly1
        '
        Me.imgWeekly1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgWeekly1.Image = CType(resources.GetObject("imgWeekly1.Image"), System.Drawing.Image)
        Me.imgWeekly1.Location = New System.Drawing.Point(12, 474)
        Me.imgWeekly1.Name = "imgWeekly1"
        Me.imgWeekly1.Size = New System.Drawing.Size(104, 34)
        Me.imgWeekly1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWeekly1.TabIndex = 32
        Me.imgWeekly1.TabStop = False
        Me.imgWeekly1.Visible = False
        '
        'imgWeekly2
        '
        Me.imgWeekly2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgWeekly2.Image = CType(resources.GetObject("imgWeekly2.Image"), System.Drawing.Image)
        Me.imgWeekly2.Location = New System.Drawing.Point(122, 474)
        Me.imgWeekly2.Name = "imgWeekly2"
        Me.imgWeekly2.Size = New System.Drawing.Size(100, 44)
        Me.imgWeekly2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWeekly2.TabIndex = 33
        Me.imgWeekly2.TabStop = False
        Me.imgWeekly2.Visible = False
        '
        'imgWeekly3
        '
        Me.imgWeekly3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgWeekly3.Image = CType(resources.GetObject("imgWeekly3.Image"), System.Drawing.Image)
        Me.imgWeekly3.Location = New System.Drawing.Point(228, 475)
        Me.imgWeekly3.Name = "imgWeekly3"
        Me.imgWeekly3.Size = New System.Drawing.Size(104, 47)
        Me.imgWeekly3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWeekly3.TabIndex = 34
        Me.imgWeekly3.TabStop = False
        Me.imgWeekly3.Visible = False
        '
        'imgWeekly5
        '
        Me.imgWeekly5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgWeekly5.Image = CType(resources.GetObject("imgWeekly5.Image"), System.Drawing.Image)
        Me.imgWeekly5.Location = New System.Drawing.Point(444, 474)
        Me.imgWeekly5.Name = "imgWeekly5"
        Me.imgWeekly5.Size = New System.Drawing.Size(104, 42)
        Me.imgWeekly5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgWeekly5.TabIndex = 35
        Me.imgWeekly5.TabStop = False
        Me.imgWeekly5.Visible = False
        '
        'frmInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(747, 421)
        Me.Controls.Add(Me.imgWeekly5)
        Me.Controls.Add(Me.imgWeekly3)
        Me.Controls.Add(Me.imgWeekly2)
        Me.Controls.Add(Me.imgWeekly1)
        Me.Controls.Add(Me.imgWeekly4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.llServiceMail)
        Me.Controls.Add(Me.urlToolsKatalog)
        Me.Controls.Add(Me.lblTools)
        Me.Controls.Add(Me.urlAbo)
        Me.Controls.Add(Me.lblWerbung)
        Me.Controls.Add(Me.imgWeekly0)
        Me.Controls.Add(Me.btnShowOrder)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblAddInWorld)
        Me.Controls.Add(Me.lblTTD)
        Me.Controls.Add(Me.llInfoMail)
        Me.Controls.Add(Me.lblAdr4)
        Me.Controls.Add(Me.lblAdr3)
        Me.Controls.Add(Me.lblAdr2)
        Me.Controls.Add(Me.lblAdr1)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.lblKatAnforderung)
        Me.Controls.Add(Me.lblProg2)
        Me.Controls.Add(Me.lblProg1)
        Me.Controls.Add(Me.lblCR)
        Me.Controls.Add(Me.lblProdukt)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DranoNia"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWeekly0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWeekly4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWeekly1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWeekly2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWeekly3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgWeekly5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProdukt As System.Windows.Forms.Label
    Friend WithEvents lblCR As System.Windows.Forms.Label
    Friend WithEvents lblProg1 As System.Windows.Forms.Label
    Friend WithEvents lblProg2 As System.Windows.Forms.Label
    Friend WithEvents lblKatAnforderung As System.Windows.Forms.Label
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblAdr1 As System.Windows.Forms.Label
    Friend WithEvents lblAdr2 As System.Windows.Forms.Label
    Friend WithEvents lblAdr3 As System.Windows.Forms.Label
    Friend WithEvents lblAdr4 As System.Windows.Forms.Label
    Friend WithEvents ttToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents llInfoMail As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTTD As System.Windows.Forms.Label
    Friend WithEvents lblAddInWorld As System.Windows.Forms.LinkLabel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnShowOrder As System.Windows.Forms.Button
    Friend WithEvents imgWeekly0 As System.Windows.Forms.PictureBox
    Friend WithEvents lblWerbung As System.Windows.Forms.Label
    Friend WithEvents urlAbo As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTools As System.Windows.Forms.Label
    Friend WithEvents urlToolsKatalog As System.Windows.Forms.LinkLabel
    Friend WithEvents llServiceMail As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents imgWeekly4 As System.Windows.Forms.PictureBox
    Friend WithEvents imgWeekly1 As System.Windows.Forms.PictureBox
    Friend WithEvents imgWeekly2 As System.Windows.Forms.PictureBox
    Friend WithEvents imgWeekly3 As System.Windows.Forms.PictureBox
    Friend WithEvents imgWeekly5 As System.Windows.Forms.PictureBox
End Class
