Partial Class frmFLAss
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFLAss))
        Me.pnlMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.dbtnDoIt = New ComponentFactory.Krypton.Toolkit.KryptonDropButton
        Me.cmsSwitchAddIn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnSwitchAddIn_1 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnSwitchAddIn_2 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsDoItAndClose = New System.Windows.Forms.ToolStripMenuItem
        Me.btnRemove = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.regMain = New ComponentFactory.Krypton.Navigator.KryptonNavigator
        Me.btnSwitchAddIn = New ComponentFactory.Krypton.Navigator.ButtonSpecNavigator
        Me.pgMain = New ComponentFactory.Krypton.Navigator.KryptonPage
        Me.cmsAddNewDef = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsAddNewDefEmpty = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsAddNewDefCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.lblCMHint = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.grpDefaults = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox
        Me.btnSetDefaultValues = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblActDocInfos = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.clPapersize = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.clPrinters = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.obPrinterPaperSize = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.lblInCover = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.obActDoc = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.clUmschlag = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.grpLochmarke = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox
        Me.cbLMVert = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.cbLM = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.txtLMLinks = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.txtLMOben = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.lblLMLinks = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblLMOben = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.clLMArt = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.ButtonSpecAny1 = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.lblLMArt = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.txtLMLen = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.lblLMLen = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.clLMDicke = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.ButtonSpecAny2 = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.lblLMDicke = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.grpFalzmarke = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox
        Me.cbFMVert = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.cbFM = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.txtFMLinks = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.txtFMOben = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.lblFMLinks = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblFMOben = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.clFMArt = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.btnAZArt = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.lblFMArt = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.txtFMLen = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.lblFMLen = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.clFMDicke = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.btnAFDicke = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.lblFMDicke = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.clDefinitions = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.btnAddDefinition = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnRenDefinition = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnSaveDefinition = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnDelDefinition = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.lblDefinitionTXT = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.pgHint = New ComponentFactory.Krypton.Navigator.KryptonPage
        Me.btnPageSetup = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblHint = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.picHint = New System.Windows.Forms.PictureBox
        Me.lblHintHeader = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.pgOptions = New ComponentFactory.Krypton.Navigator.KryptonPage
        Me.grpMisc = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox
        Me.cbShowInInsTab = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ucCommOptions = New ucCommonOptions
        Me.btnInfo = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnHelp = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnLicense = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnDone = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.KryptonContextMenuHeading1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading
        Me.KryptonContextMenuItems1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.cmsSwitchAddIn.SuspendLayout()
        CType(Me.regMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.regMain.SuspendLayout()
        CType(Me.pgMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgMain.SuspendLayout()
        Me.cmsAddNewDef.SuspendLayout()
        CType(Me.grpDefaults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpDefaults.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDefaults.Panel.SuspendLayout()
        Me.grpDefaults.SuspendLayout()
        CType(Me.clPapersize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clPrinters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clUmschlag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpLochmarke, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpLochmarke.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLochmarke.Panel.SuspendLayout()
        Me.grpLochmarke.SuspendLayout()
        CType(Me.clLMArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clLMDicke, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFalzmarke, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFalzmarke.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFalzmarke.Panel.SuspendLayout()
        Me.grpFalzmarke.SuspendLayout()
        CType(Me.clFMArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clFMDicke, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clDefinitions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pgHint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgHint.SuspendLayout()
        CType(Me.picHint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pgOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgOptions.SuspendLayout()
        CType(Me.grpMisc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMisc.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMisc.Panel.SuspendLayout()
        Me.grpMisc.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.dbtnDoIt)
        Me.pnlMain.Controls.Add(Me.btnRemove)
        Me.pnlMain.Controls.Add(Me.regMain)
        Me.pnlMain.Controls.Add(Me.btnInfo)
        Me.pnlMain.Controls.Add(Me.btnHelp)
        Me.pnlMain.Controls.Add(Me.btnLicense)
        Me.pnlMain.Controls.Add(Me.btnDone)
        Me.pnlMain.Controls.Add(Me.picLogo)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(774, 522)
        Me.pnlMain.StateNormal.Color2 = System.Drawing.Color.White
        Me.pnlMain.StateNormal.ColorAngle = -135.0!
        Me.pnlMain.StateNormal.ColorStyle = CType(26, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.pnlMain.TabIndex = 0
        '
        'dbtnDoIt
        '
        Me.dbtnDoIt.ContextMenuStrip = Me.cmsSwitchAddIn
        Me.dbtnDoIt.Location = New System.Drawing.Point(547, 480)
        Me.dbtnDoIt.Name = "dbtnDoIt"
        Me.dbtnDoIt.Size = New System.Drawing.Size(110, 30)
        Me.dbtnDoIt.TabIndex = 124
        Me.ttForm.SetToolTip(Me.dbtnDoIt, "Marken wie oben eingestellt einfügen und optional anderen Assistenten aufrufen")
        Me.dbtnDoIt.Values.Image = CType(resources.GetObject("dbtnDoIt.Values.Image"), System.Drawing.Image)
        Me.dbtnDoIt.Values.Text = " Einfügen"
        '
        'cmsSwitchAddIn
        '
        Me.cmsSwitchAddIn.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmsSwitchAddIn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSwitchAddIn_1, Me.btnSwitchAddIn_2, Me.cmsDoItAndClose})
        Me.cmsSwitchAddIn.Name = "cmsSwitchAddIn"
        Me.cmsSwitchAddIn.Size = New System.Drawing.Size(198, 70)
        '
        'btnSwitchAddIn_1
        '
        Me.btnSwitchAddIn_1.Image = CType(resources.GetObject("btnSwitchAddIn_1.Image"), System.Drawing.Image)
        Me.btnSwitchAddIn_1.Name = "btnSwitchAddIn_1"
        Me.btnSwitchAddIn_1.Size = New System.Drawing.Size(197, 22)
        Me.btnSwitchAddIn_1.Tag = "DranoNia Publishing · Adressfenster-Assistent|wd-adrfenster"
        Me.btnSwitchAddIn_1.Text = "Adressfenster-Assistent"
        '
        'btnSwitchAddIn_2
        '
        Me.btnSwitchAddIn_2.Image = CType(resources.GetObject("btnSwitchAddIn_2.Image"), System.Drawing.Image)
        Me.btnSwitchAddIn_2.Name = "btnSwitchAddIn_2"
        Me.btnSwitchAddIn_2.Size = New System.Drawing.Size(197, 22)
        Me.btnSwitchAddIn_2.Tag = "DranoNia Publishing · Musterbrief-Assistent|word-musterbrief"
        Me.btnSwitchAddIn_2.Text = "Musterbrief-Assistent"
        '
        'cmsDoItAndClose
        '
        Me.cmsDoItAndClose.Name = "cmsDoItAndClose"
        Me.cmsDoItAndClose.Size = New System.Drawing.Size(197, 22)
        Me.cmsDoItAndClose.Text = "...und Dialog schließen"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(442, 480)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(100, 30)
        Me.btnRemove.TabIndex = 3
        Me.ttForm.SetToolTip(Me.btnRemove, "Alle Marken aus Dokument entfernen")
        Me.btnRemove.Values.Image = CType(resources.GetObject("btnRemove.Values.Image"), System.Drawing.Image)
        Me.btnRemove.Values.Text = " Entfernen"
        '
        'regMain
        '
        Me.regMain.AllowPageReorder = False
        Me.regMain.AllowTabFocus = False
        Me.regMain.Bar.ItemMaximumSize = New System.Drawing.Size(1000, 200)
        Me.regMain.Bar.TabBorderStyle = ComponentFactory.Krypton.Toolkit.TabBorderStyle.OneNote
        Me.regMain.Button.ButtonDisplayLogic = ComponentFactory.Krypton.Navigator.ButtonDisplayLogic.None
        Me.regMain.Button.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Navigator.ButtonSpecNavigator() {Me.btnSwitchAddIn})
        Me.regMain.Button.CloseButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Hide
        Me.regMain.Location = New System.Drawing.Point(12, 12)
        Me.regMain.Name = "regMain"
        Me.regMain.Pages.AddRange(New ComponentFactory.Krypton.Navigator.KryptonPage() {Me.pgMain, Me.pgHint, Me.pgOptions})
        Me.regMain.Panel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.regMain.SelectedIndex = 0
        Me.regMain.Size = New System.Drawing.Size(750, 460)
        Me.regMain.TabIndex = 123
        Me.regMain.Text = "KryptonNavigator1"
        '
        'btnSwitchAddIn
        '
        Me.btnSwitchAddIn.ContextMenuStrip = Me.cmsSwitchAddIn
        Me.btnSwitchAddIn.Image = CType(resources.GetObject("btnSwitchAddIn.Image"), System.Drawing.Image)
        Me.btnSwitchAddIn.Style = CType(6, ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)
        Me.btnSwitchAddIn.Text = " Weitere Brieffunktionen"
        Me.btnSwitchAddIn.ToolTipBody = "Anderes Add-In mit Brieffunktionen aufrufen"
        Me.btnSwitchAddIn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.DropDown
        Me.btnSwitchAddIn.TypeRestricted = ComponentFactory.Krypton.Navigator.PaletteNavButtonSpecStyle.DropDown
        Me.btnSwitchAddIn.UniqueName = "3B017BBCA48041EF0AB7E5E2C7DE399A"
        '
        'pgMain
        '
        Me.pgMain.AutoHiddenSlideSize = New System.Drawing.Size(200, 200)
        Me.pgMain.Controls.Add(Me.lblCMHint)
        Me.pgMain.Controls.Add(Me.grpDefaults)
        Me.pgMain.Controls.Add(Me.grpLochmarke)
        Me.pgMain.Controls.Add(Me.grpFalzmarke)
        Me.pgMain.Controls.Add(Me.clDefinitions)
        Me.pgMain.Controls.Add(Me.lblDefinitionTXT)
        Me.pgMain.Flags = 65534
        Me.pgMain.LastVisibleSet = True
        Me.pgMain.MinimumSize = New System.Drawing.Size(50, 50)
        Me.pgMain.Name = "pgMain"
        Me.pgMain.Size = New System.Drawing.Size(748, 428)
        Me.pgMain.Text = "Falz && Lochmarken einfügen"
        Me.pgMain.ToolTipTitle = "Page ToolTip"
        Me.pgMain.UniqueName = "25C43C45E109442BEDAC0F019831F32D"
        '
        'cmsAddNewDef
        '
        Me.cmsAddNewDef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmsAddNewDef.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsAddNewDefEmpty, Me.cmsAddNewDefCopy})
        Me.cmsAddNewDef.Name = "cmsAddNewDef"
        Me.cmsAddNewDef.Size = New System.Drawing.Size(189, 48)
        '
        'cmsAddNewDefEmpty
        '
        Me.cmsAddNewDefEmpty.Image = CType(resources.GetObject("cmsAddNewDefEmpty.Image"), System.Drawing.Image)
        Me.cmsAddNewDefEmpty.Name = "cmsAddNewDefEmpty"
        Me.cmsAddNewDefEmpty.Size = New System.Drawing.Size(188, 22)
        Me.cmsAddNewDefEmpty.Text = "Neue, leere Definition"
        '
        'cmsAddNewDefCopy
        '
        Me.cmsAddNewDefCopy.Image = CType(resources.GetObject("cmsAddNewDefCopy.Image"), System.Drawing.Image)
        Me.cmsAddNewDefCopy.Name = "cmsAddNewDefCopy"
        Me.cmsAddNewDefCopy.Size = New System.Drawing.Size(188, 22)
        Me.cmsAddNewDefCopy.Text = "Kopie von 'Beispiel 1'"
        '
        'lblCMHint
        '
        Me.lblCMHint.AutoSize = False
        Me.lblCMHint.Location = New System.Drawing.Point(21, 402)
        Me.lblCMHint.Name = "lblCMHint"
        Me.lblCMHint.Size = New System.Drawing.Size(426, 24)
        Me.lblCMHint.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
        Me.lblCMHint.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.lblCMHint.TabIndex = 25
        Me.lblCMHint.Values.Text = "Alle Abstände/Längen bitte in 'cm' angeben!"
        '
        'grpDefaults
        '
        Me.grpDefaults.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.grpDefaults.Location = New System.Drawing.Point(466, 87)
        Me.grpDefaults.Name = "grpDefaults"
        '
        'grpDefaults.Panel
        '
        Me.grpDefaults.Panel.Controls.Add(Me.btnSetDefaultValues)
        Me.grpDefaults.Panel.Controls.Add(Me.lblActDocInfos)
        Me.grpDefaults.Panel.Controls.Add(Me.clPapersize)
        Me.grpDefaults.Panel.Controls.Add(Me.clPrinters)
        Me.grpDefaults.Panel.Controls.Add(Me.obPrinterPaperSize)
        Me.grpDefaults.Panel.Controls.Add(Me.lblInCover)
        Me.grpDefaults.Panel.Controls.Add(Me.obActDoc)
        Me.grpDefaults.Panel.Controls.Add(Me.clUmschlag)
        Me.grpDefaults.Panel.Padding = New System.Windows.Forms.Padding(5)
        Me.grpDefaults.Size = New System.Drawing.Size(263, 309)
        Me.grpDefaults.StateCommon.Back.Color2 = System.Drawing.Color.White
        Me.grpDefaults.StateCommon.Back.ColorAngle = -90.0!
        Me.grpDefaults.StateCommon.Back.ColorStyle = CType(1, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.grpDefaults.StateCommon.Content.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.grpDefaults.TabIndex = 24
        Me.grpDefaults.Values.Heading = "Standardwerte setzen für..."
        Me.grpDefaults.Values.Image = CType(resources.GetObject("grpDefaults.Values.Image"), System.Drawing.Image)
        '
        'btnSetDefaultValues
        '
        Me.btnSetDefaultValues.AutoSize = True
        Me.btnSetDefaultValues.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSetDefaultValues.Location = New System.Drawing.Point(8, 239)
        Me.btnSetDefaultValues.Name = "btnSetDefaultValues"
        Me.btnSetDefaultValues.Size = New System.Drawing.Size(87, 28)
        Me.btnSetDefaultValues.StateCommon.Content.Padding = New System.Windows.Forms.Padding(3)
        Me.btnSetDefaultValues.TabIndex = 30
        Me.btnSetDefaultValues.Values.Text = "<< Eintragen"
        '
        'lblActDocInfos
        '
        Me.lblActDocInfos.AutoSize = False
        Me.lblActDocInfos.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblActDocInfos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblActDocInfos.Location = New System.Drawing.Point(46, 26)
        Me.lblActDocInfos.Name = "lblActDocInfos"
        Me.lblActDocInfos.Size = New System.Drawing.Size(201, 54)
        Me.lblActDocInfos.Text = "21,0 * 29,7 cm" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Xerox DocuPrint 850 XL"
        '
        'clPapersize
        '
        Me.clPapersize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clPapersize.DropDownWidth = 159
        Me.clPapersize.Location = New System.Drawing.Point(46, 139)
        Me.clPapersize.Name = "clPapersize"
        Me.clPapersize.Size = New System.Drawing.Size(205, 21)
        Me.clPapersize.TabIndex = 28
        '
        'clPrinters
        '
        Me.clPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clPrinters.DropDownWidth = 159
        Me.clPrinters.Location = New System.Drawing.Point(46, 112)
        Me.clPrinters.Name = "clPrinters"
        Me.clPrinters.Size = New System.Drawing.Size(205, 21)
        Me.clPrinters.TabIndex = 27
        '
        'obPrinterPaperSize
        '
        Me.obPrinterPaperSize.Location = New System.Drawing.Point(16, 86)
        Me.obPrinterPaperSize.Name = "obPrinterPaperSize"
        Me.obPrinterPaperSize.Size = New System.Drawing.Size(170, 20)
        Me.obPrinterPaperSize.TabIndex = 26
        Me.obPrinterPaperSize.Values.Text = "...Drucker und Papiergröße:"
        '
        'lblInCover
        '
        Me.lblInCover.Location = New System.Drawing.Point(16, 177)
        Me.lblInCover.Name = "lblInCover"
        Me.lblInCover.Size = New System.Drawing.Size(88, 20)
        Me.lblInCover.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblInCover.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblInCover.TabIndex = 25
        Me.lblInCover.TabStop = False
        Me.lblInCover.Values.Text = "...in Umschlag:"
        '
        'obActDoc
        '
        Me.obActDoc.Checked = True
        Me.obActDoc.Location = New System.Drawing.Point(16, 3)
        Me.obActDoc.Name = "obActDoc"
        Me.obActDoc.Size = New System.Drawing.Size(139, 20)
        Me.obActDoc.TabIndex = 6
        Me.obActDoc.Values.Text = "...aktuelles Dokument"
        '
        'clUmschlag
        '
        Me.clUmschlag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clUmschlag.DropDownWidth = 159
        Me.clUmschlag.Items.AddRange(New Object() {"C6-Umschlag", "A5-Umschlag", "A6-Umschlag"})
        Me.clUmschlag.Location = New System.Drawing.Point(46, 203)
        Me.clUmschlag.Name = "clUmschlag"
        Me.clUmschlag.Size = New System.Drawing.Size(159, 21)
        Me.clUmschlag.TabIndex = 5
        Me.clUmschlag.Text = "C6-Umschlag"
        '
        'grpLochmarke
        '
        Me.grpLochmarke.AutoSize = True
        Me.grpLochmarke.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.grpLochmarke.Location = New System.Drawing.Point(19, 246)
        Me.grpLochmarke.Name = "grpLochmarke"
        '
        'grpLochmarke.Panel
        '
        Me.grpLochmarke.Panel.Controls.Add(Me.cbLMVert)
        Me.grpLochmarke.Panel.Controls.Add(Me.cbLM)
        Me.grpLochmarke.Panel.Controls.Add(Me.txtLMLinks)
        Me.grpLochmarke.Panel.Controls.Add(Me.txtLMOben)
        Me.grpLochmarke.Panel.Controls.Add(Me.lblLMLinks)
        Me.grpLochmarke.Panel.Controls.Add(Me.lblLMOben)
        Me.grpLochmarke.Panel.Controls.Add(Me.clLMArt)
        Me.grpLochmarke.Panel.Controls.Add(Me.lblLMArt)
        Me.grpLochmarke.Panel.Controls.Add(Me.txtLMLen)
        Me.grpLochmarke.Panel.Controls.Add(Me.lblLMLen)
        Me.grpLochmarke.Panel.Controls.Add(Me.clLMDicke)
        Me.grpLochmarke.Panel.Controls.Add(Me.lblLMDicke)
        Me.grpLochmarke.Size = New System.Drawing.Size(428, 150)
        Me.grpLochmarke.StateCommon.Back.Color2 = System.Drawing.Color.White
        Me.grpLochmarke.StateCommon.Back.ColorAngle = -90.0!
        Me.grpLochmarke.StateCommon.Back.ColorStyle = CType(1, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.grpLochmarke.StateCommon.Content.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.grpLochmarke.TabIndex = 23
        Me.grpLochmarke.Values.Heading = "Lochmarke"
        Me.grpLochmarke.Values.Image = CType(resources.GetObject("grpLochmarke.Values.Image"), System.Drawing.Image)
        '
        'cbLMVert
        '
        Me.cbLMVert.Location = New System.Drawing.Point(157, 3)
        Me.cbLMVert.Name = "cbLMVert"
        Me.cbLMVert.Size = New System.Drawing.Size(116, 20)
        Me.cbLMVert.TabIndex = 26
        Me.ttForm.SetToolTip(Me.cbLMVert, "Lochmarke vertikal (Oben statt links) positionieren")
        Me.cbLMVert.Values.Text = "Vertikal einfügen"
        '
        'cbLM
        '
        Me.cbLM.Location = New System.Drawing.Point(16, 3)
        Me.cbLM.Name = "cbLM"
        Me.cbLM.Size = New System.Drawing.Size(135, 20)
        Me.cbLM.TabIndex = 25
        Me.ttForm.SetToolTip(Me.cbLM, "Wenn aktiviert, wird eine Lochmarke wie unten definiert eingefügt")
        Me.cbLM.Values.Text = "Lochmarke einfügen"
        '
        'txtLMLinks
        '
        Me.txtLMLinks.Location = New System.Drawing.Point(157, 60)
        Me.txtLMLinks.Name = "txtLMLinks"
        Me.txtLMLinks.Size = New System.Drawing.Size(65, 20)
        Me.txtLMLinks.TabIndex = 2
        Me.txtLMLinks.Text = "0,5"
        '
        'txtLMOben
        '
        Me.txtLMOben.Location = New System.Drawing.Point(157, 34)
        Me.txtLMOben.Name = "txtLMOben"
        Me.txtLMOben.Size = New System.Drawing.Size(65, 20)
        Me.txtLMOben.TabIndex = 1
        Me.txtLMOben.Text = "14,8"
        '
        'lblLMLinks
        '
        Me.lblLMLinks.AutoSize = False
        Me.lblLMLinks.Location = New System.Drawing.Point(39, 60)
        Me.lblLMLinks.Name = "lblLMLinks"
        Me.lblLMLinks.Size = New System.Drawing.Size(112, 22)
        Me.lblLMLinks.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMLinks.TabIndex = 2
        Me.lblLMLinks.TabStop = False
        Me.lblLMLinks.Values.Image = CType(resources.GetObject("lblLMLinks.Values.Image"), System.Drawing.Image)
        Me.lblLMLinks.Values.Text = "Abstand links:"
        '
        'lblLMOben
        '
        Me.lblLMOben.AutoSize = False
        Me.lblLMOben.Location = New System.Drawing.Point(39, 34)
        Me.lblLMOben.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.lblLMOben.Name = "lblLMOben"
        Me.lblLMOben.Size = New System.Drawing.Size(112, 22)
        Me.lblLMOben.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMOben.TabIndex = 1
        Me.lblLMOben.TabStop = False
        Me.lblLMOben.Values.Image = CType(resources.GetObject("lblLMOben.Values.Image"), System.Drawing.Image)
        Me.lblLMOben.Values.Text = " Abstand oben:"
        '
        'clLMArt
        '
        Me.clLMArt.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.ButtonSpecAny1})
        Me.clLMArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clLMArt.DropDownWidth = 65
        Me.clLMArt.Location = New System.Drawing.Point(319, 33)
        Me.clLMArt.Margin = New System.Windows.Forms.Padding(3, 3, 16, 3)
        Me.clLMArt.Name = "clLMArt"
        Me.clLMArt.Size = New System.Drawing.Size(89, 21)
        Me.clLMArt.TabIndex = 13
        Me.ttForm.SetToolTip(Me.clLMArt, "Linie unter Absenderzeile")
        '
        'ButtonSpecAny1
        '
        Me.ButtonSpecAny1.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.ButtonSpecAny1.Image = CType(resources.GetObject("ButtonSpecAny1.Image"), System.Drawing.Image)
        Me.ButtonSpecAny1.Style = CType(10, ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)
        Me.ButtonSpecAny1.UniqueName = "0267B0F6F96044CC96B61B16D19567BA"
        '
        'lblLMArt
        '
        Me.lblLMArt.AutoSize = False
        Me.lblLMArt.Location = New System.Drawing.Point(228, 34)
        Me.lblLMArt.Name = "lblLMArt"
        Me.lblLMArt.Size = New System.Drawing.Size(85, 22)
        Me.lblLMArt.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMArt.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMArt.TabIndex = 24
        Me.lblLMArt.TabStop = False
        Me.lblLMArt.Values.Text = "Linienart:"
        '
        'txtLMLen
        '
        Me.txtLMLen.Location = New System.Drawing.Point(157, 86)
        Me.txtLMLen.Margin = New System.Windows.Forms.Padding(3, 3, 3, 8)
        Me.txtLMLen.Name = "txtLMLen"
        Me.txtLMLen.Size = New System.Drawing.Size(65, 20)
        Me.txtLMLen.TabIndex = 4
        Me.txtLMLen.Text = "1,0"
        '
        'lblLMLen
        '
        Me.lblLMLen.AutoSize = False
        Me.lblLMLen.Location = New System.Drawing.Point(39, 86)
        Me.lblLMLen.Name = "lblLMLen"
        Me.lblLMLen.Size = New System.Drawing.Size(112, 22)
        Me.lblLMLen.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMLen.TabIndex = 6
        Me.lblLMLen.TabStop = False
        Me.lblLMLen.Values.Image = CType(resources.GetObject("lblLMLen.Values.Image"), System.Drawing.Image)
        Me.lblLMLen.Values.Text = "Länge:"
        '
        'clLMDicke
        '
        Me.clLMDicke.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.ButtonSpecAny2})
        Me.clLMDicke.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clLMDicke.DropDownWidth = 65
        Me.clLMDicke.Location = New System.Drawing.Point(318, 59)
        Me.clLMDicke.Margin = New System.Windows.Forms.Padding(3, 3, 16, 3)
        Me.clLMDicke.Name = "clLMDicke"
        Me.clLMDicke.Size = New System.Drawing.Size(90, 21)
        Me.clLMDicke.TabIndex = 8
        Me.ttForm.SetToolTip(Me.clLMDicke, "Rahmen um Adressfenster")
        '
        'ButtonSpecAny2
        '
        Me.ButtonSpecAny2.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.ButtonSpecAny2.Image = CType(resources.GetObject("ButtonSpecAny2.Image"), System.Drawing.Image)
        Me.ButtonSpecAny2.Style = CType(10, ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)
        Me.ButtonSpecAny2.UniqueName = "B747C8F2F4CA454454AEBFFA3C92C41A"
        '
        'lblLMDicke
        '
        Me.lblLMDicke.AutoSize = False
        Me.lblLMDicke.Location = New System.Drawing.Point(228, 60)
        Me.lblLMDicke.Name = "lblLMDicke"
        Me.lblLMDicke.Size = New System.Drawing.Size(85, 22)
        Me.lblLMDicke.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMDicke.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblLMDicke.TabIndex = 16
        Me.lblLMDicke.TabStop = False
        Me.lblLMDicke.Values.Text = "Liniendicke:"
        '
        'grpFalzmarke
        '
        Me.grpFalzmarke.AutoSize = True
        Me.grpFalzmarke.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.grpFalzmarke.Location = New System.Drawing.Point(19, 87)
        Me.grpFalzmarke.Name = "grpFalzmarke"
        '
        'grpFalzmarke.Panel
        '
        Me.grpFalzmarke.Panel.Controls.Add(Me.cbFMVert)
        Me.grpFalzmarke.Panel.Controls.Add(Me.cbFM)
        Me.grpFalzmarke.Panel.Controls.Add(Me.txtFMLinks)
        Me.grpFalzmarke.Panel.Controls.Add(Me.txtFMOben)
        Me.grpFalzmarke.Panel.Controls.Add(Me.lblFMLinks)
        Me.grpFalzmarke.Panel.Controls.Add(Me.lblFMOben)
        Me.grpFalzmarke.Panel.Controls.Add(Me.clFMArt)
        Me.grpFalzmarke.Panel.Controls.Add(Me.lblFMArt)
        Me.grpFalzmarke.Panel.Controls.Add(Me.txtFMLen)
        Me.grpFalzmarke.Panel.Controls.Add(Me.lblFMLen)
        Me.grpFalzmarke.Panel.Controls.Add(Me.clFMDicke)
        Me.grpFalzmarke.Panel.Controls.Add(Me.lblFMDicke)
        Me.grpFalzmarke.Size = New System.Drawing.Size(428, 150)
        Me.grpFalzmarke.StateCommon.Back.Color2 = System.Drawing.Color.White
        Me.grpFalzmarke.StateCommon.Back.ColorAngle = -90.0!
        Me.grpFalzmarke.StateCommon.Back.ColorStyle = CType(1, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.grpFalzmarke.StateCommon.Content.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.grpFalzmarke.TabIndex = 22
        Me.grpFalzmarke.Values.Heading = "Falzmarke"
        Me.grpFalzmarke.Values.Image = CType(resources.GetObject("grpFalzmarke.Values.Image"), System.Drawing.Image)
        '
        'cbFMVert
        '
        Me.cbFMVert.Location = New System.Drawing.Point(157, 3)
        Me.cbFMVert.Name = "cbFMVert"
        Me.cbFMVert.Size = New System.Drawing.Size(116, 20)
        Me.cbFMVert.TabIndex = 26
        Me.ttForm.SetToolTip(Me.cbFMVert, "Falzmarke vertikal (oben statt links) positioniere")
        Me.cbFMVert.Values.Text = "Vertikal einfügen"
        '
        'cbFM
        '
        Me.cbFM.Location = New System.Drawing.Point(16, 3)
        Me.cbFM.Name = "cbFM"
        Me.cbFM.Size = New System.Drawing.Size(130, 20)
        Me.cbFM.TabIndex = 25
        Me.ttForm.SetToolTip(Me.cbFM, "Wenn aktiviert, wird eine Falzmarke wie unten definiert eingefügt")
        Me.cbFM.Values.Text = "Falzmarke einfügen"
        '
        'txtFMLinks
        '
        Me.txtFMLinks.Location = New System.Drawing.Point(157, 60)
        Me.txtFMLinks.Name = "txtFMLinks"
        Me.txtFMLinks.Size = New System.Drawing.Size(65, 20)
        Me.txtFMLinks.TabIndex = 2
        Me.txtFMLinks.Text = "0,5"
        '
        'txtFMOben
        '
        Me.txtFMOben.Location = New System.Drawing.Point(157, 34)
        Me.txtFMOben.Name = "txtFMOben"
        Me.txtFMOben.Size = New System.Drawing.Size(65, 20)
        Me.txtFMOben.TabIndex = 1
        Me.txtFMOben.Text = "14,8"
        '
        'lblFMLinks
        '
        Me.lblFMLinks.AutoSize = False
        Me.lblFMLinks.Location = New System.Drawing.Point(39, 60)
        Me.lblFMLinks.Name = "lblFMLinks"
        Me.lblFMLinks.Size = New System.Drawing.Size(112, 22)
        Me.lblFMLinks.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMLinks.TabIndex = 2
        Me.lblFMLinks.TabStop = False
        Me.lblFMLinks.Values.Image = CType(resources.GetObject("lblFMLinks.Values.Image"), System.Drawing.Image)
        Me.lblFMLinks.Values.Text = "Abstand links:"
        '
        'lblFMOben
        '
        Me.lblFMOben.AutoSize = False
        Me.lblFMOben.Location = New System.Drawing.Point(39, 34)
        Me.lblFMOben.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.lblFMOben.Name = "lblFMOben"
        Me.lblFMOben.Size = New System.Drawing.Size(112, 22)
        Me.lblFMOben.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMOben.TabIndex = 1
        Me.lblFMOben.TabStop = False
        Me.lblFMOben.Values.Image = CType(resources.GetObject("lblFMOben.Values.Image"), System.Drawing.Image)
        Me.lblFMOben.Values.Text = " Abstand oben:"
        '
        'clFMArt
        '
        Me.clFMArt.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnAZArt})
        Me.clFMArt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clFMArt.DropDownWidth = 65
        Me.clFMArt.Location = New System.Drawing.Point(319, 33)
        Me.clFMArt.Margin = New System.Windows.Forms.Padding(3, 3, 16, 3)
        Me.clFMArt.Name = "clFMArt"
        Me.clFMArt.Size = New System.Drawing.Size(89, 21)
        Me.clFMArt.TabIndex = 13
        Me.ttForm.SetToolTip(Me.clFMArt, "Linie unter Absenderzeile")
        '
        'btnAZArt
        '
        Me.btnAZArt.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnAZArt.Image = CType(resources.GetObject("btnAZArt.Image"), System.Drawing.Image)
        Me.btnAZArt.Style = CType(10, ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)
        Me.btnAZArt.UniqueName = "0267B0F6F96044CC96B61B16D19567BA"
        '
        'lblFMArt
        '
        Me.lblFMArt.AutoSize = False
        Me.lblFMArt.Location = New System.Drawing.Point(248, 34)
        Me.lblFMArt.Name = "lblFMArt"
        Me.lblFMArt.Size = New System.Drawing.Size(65, 22)
        Me.lblFMArt.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMArt.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMArt.TabIndex = 24
        Me.lblFMArt.TabStop = False
        Me.lblFMArt.Values.Text = "Linienart:"
        '
        'txtFMLen
        '
        Me.txtFMLen.Location = New System.Drawing.Point(157, 86)
        Me.txtFMLen.Margin = New System.Windows.Forms.Padding(3, 3, 3, 8)
        Me.txtFMLen.Name = "txtFMLen"
        Me.txtFMLen.Size = New System.Drawing.Size(65, 20)
        Me.txtFMLen.TabIndex = 4
        Me.txtFMLen.Text = "1,0"
        '
        'lblFMLen
        '
        Me.lblFMLen.AutoSize = False
        Me.lblFMLen.Location = New System.Drawing.Point(39, 86)
        Me.lblFMLen.Name = "lblFMLen"
        Me.lblFMLen.Size = New System.Drawing.Size(112, 22)
        Me.lblFMLen.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMLen.TabIndex = 6
        Me.lblFMLen.TabStop = False
        Me.lblFMLen.Values.Image = CType(resources.GetObject("lblFMLen.Values.Image"), System.Drawing.Image)
        Me.lblFMLen.Values.Text = "Länge:"
        '
        'clFMDicke
        '
        Me.clFMDicke.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnAFDicke})
        Me.clFMDicke.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clFMDicke.DropDownWidth = 65
        Me.clFMDicke.Location = New System.Drawing.Point(318, 59)
        Me.clFMDicke.Margin = New System.Windows.Forms.Padding(3, 3, 16, 3)
        Me.clFMDicke.Name = "clFMDicke"
        Me.clFMDicke.Size = New System.Drawing.Size(90, 21)
        Me.clFMDicke.TabIndex = 8
        Me.ttForm.SetToolTip(Me.clFMDicke, "Rahmen um Adressfenster")
        '
        'btnAFDicke
        '
        Me.btnAFDicke.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnAFDicke.Image = CType(resources.GetObject("btnAFDicke.Image"), System.Drawing.Image)
        Me.btnAFDicke.Style = CType(10, ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)
        Me.btnAFDicke.UniqueName = "B747C8F2F4CA454454AEBFFA3C92C41A"
        '
        'lblFMDicke
        '
        Me.lblFMDicke.AutoSize = False
        Me.lblFMDicke.Location = New System.Drawing.Point(232, 60)
        Me.lblFMDicke.Name = "lblFMDicke"
        Me.lblFMDicke.Size = New System.Drawing.Size(81, 22)
        Me.lblFMDicke.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMDicke.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblFMDicke.TabIndex = 16
        Me.lblFMDicke.TabStop = False
        Me.lblFMDicke.Values.Text = "Liniendicke:"
        '
        'clDefinitions
        '
        Me.clDefinitions.AllowButtonSpecToolTips = True
        Me.clDefinitions.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnAddDefinition, Me.btnRenDefinition, Me.btnSaveDefinition, Me.btnDelDefinition})
        Me.clDefinitions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clDefinitions.DropDownWidth = 167
        Me.clDefinitions.Location = New System.Drawing.Point(92, 18)
        Me.clDefinitions.Name = "clDefinitions"
        Me.clDefinitions.Size = New System.Drawing.Size(355, 24)
        Me.clDefinitions.TabIndex = 0
        '
        'btnAddDefinition
        '
        Me.btnAddDefinition.ContextMenuStrip = Me.cmsAddNewDef
        Me.btnAddDefinition.Image = CType(resources.GetObject("btnAddDefinition.Image"), System.Drawing.Image)
        Me.btnAddDefinition.ToolTipBody = "Neue Definition anlegen oder in Kopie erstellen"
        Me.btnAddDefinition.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.DropDown
        Me.btnAddDefinition.UniqueName = "194898F67E09470E5AACE73D0AF9AC7A"
        '
        'btnRenDefinition
        '
        Me.btnRenDefinition.Image = CType(resources.GetObject("btnRenDefinition.Image"), System.Drawing.Image)
        Me.btnRenDefinition.ToolTipBody = "Aktuelle Definition umbenennen"
        Me.btnRenDefinition.UniqueName = "CE5707D3F35B4983BC99ABBA492275E9"
        '
        'btnSaveDefinition
        '
        Me.btnSaveDefinition.Image = CType(resources.GetObject("btnSaveDefinition.Image"), System.Drawing.Image)
        Me.btnSaveDefinition.ToolTipBody = "Aktuelle Definition speichern"
        Me.btnSaveDefinition.UniqueName = "52F91C98424F4ECAEEB3F4B415D9E105"
        '
        'btnDelDefinition
        '
        Me.btnDelDefinition.Image = CType(resources.GetObject("btnDelDefinition.Image"), System.Drawing.Image)
        Me.btnDelDefinition.ToolTipBody = "Markierte Definition löschen"
        Me.btnDelDefinition.UniqueName = "64113B2EFCAA47CA5086F2D7147FCF12"
        '
        'lblDefinitionTXT
        '
        Me.lblDefinitionTXT.Location = New System.Drawing.Point(19, 19)
        Me.lblDefinitionTXT.Name = "lblDefinitionTXT"
        Me.lblDefinitionTXT.Size = New System.Drawing.Size(67, 20)
        Me.lblDefinitionTXT.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblDefinitionTXT.TabIndex = 0
        Me.lblDefinitionTXT.TabStop = False
        Me.lblDefinitionTXT.Values.Text = "Definition:"
        '
        'pgHint
        '
        Me.pgHint.AutoHiddenSlideSize = New System.Drawing.Size(200, 200)
        Me.pgHint.Controls.Add(Me.btnPageSetup)
        Me.pgHint.Controls.Add(Me.lblHint)
        Me.pgHint.Controls.Add(Me.picHint)
        Me.pgHint.Controls.Add(Me.lblHintHeader)
        Me.pgHint.Flags = 65534
        Me.pgHint.LastVisibleSet = True
        Me.pgHint.MinimumSize = New System.Drawing.Size(50, 50)
        Me.pgHint.Name = "pgHint"
        Me.pgHint.Padding = New System.Windows.Forms.Padding(16)
        Me.pgHint.Size = New System.Drawing.Size(748, 428)
        Me.pgHint.Text = "Wichtiger Hinweis"
        Me.pgHint.ToolTipTitle = "Page ToolTip"
        Me.pgHint.UniqueName = "9A92701C06E84DAB07A1003BCE5A42CC"
        '
        'btnPageSetup
        '
        Me.btnPageSetup.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnPageSetup.Location = New System.Drawing.Point(602, 384)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(127, 26)
        Me.btnPageSetup.StateNormal.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnPageSetup.StateNormal.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnPageSetup.StatePressed.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnPageSetup.StatePressed.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnPageSetup.StateTracking.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnPageSetup.StateTracking.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnPageSetup.TabIndex = 7
        Me.ttForm.SetToolTip(Me.btnPageSetup, "Dialog 'Seite einrichten' anzeigen")
        Me.btnPageSetup.Values.Image = CType(resources.GetObject("btnPageSetup.Values.Image"), System.Drawing.Image)
        Me.btnPageSetup.Values.Text = "Seite einrichten"
        '
        'lblHint
        '
        Me.lblHint.AutoSize = False
        Me.lblHint.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblHint.Location = New System.Drawing.Point(92, 74)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(544, 231)
        Me.lblHint.Text = "lblHint"
        '
        'picHint
        '
        Me.picHint.BackColor = System.Drawing.Color.Transparent
        Me.picHint.Image = CType(resources.GetObject("picHint.Image"), System.Drawing.Image)
        Me.picHint.Location = New System.Drawing.Point(19, 18)
        Me.picHint.Name = "picHint"
        Me.picHint.Size = New System.Drawing.Size(55, 57)
        Me.picHint.TabIndex = 1
        Me.picHint.TabStop = False
        '
        'lblHintHeader
        '
        Me.lblHintHeader.Location = New System.Drawing.Point(86, 52)
        Me.lblHintHeader.Name = "lblHintHeader"
        Me.lblHintHeader.Size = New System.Drawing.Size(305, 19)
        Me.lblHintHeader.StateNormal.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHintHeader.StateNormal.ShortText.Hint = ComponentFactory.Krypton.Toolkit.PaletteTextHint.AntiAlias
        Me.lblHintHeader.TabIndex = 0
        Me.lblHintHeader.Values.Text = "Änderung der Optionen für Kopf- und Fußzeilen"
        '
        'pgOptions
        '
        Me.pgOptions.AutoHiddenSlideSize = New System.Drawing.Size(200, 200)
        Me.pgOptions.Controls.Add(Me.grpMisc)
        Me.pgOptions.Controls.Add(Me.ucCommOptions)
        Me.pgOptions.Flags = 65534
        Me.pgOptions.LastVisibleSet = True
        Me.pgOptions.MinimumSize = New System.Drawing.Size(50, 50)
        Me.pgOptions.Name = "pgOptions"
        Me.pgOptions.Padding = New System.Windows.Forms.Padding(16)
        Me.pgOptions.Size = New System.Drawing.Size(748, 428)
        Me.pgOptions.Text = "Optionen"
        Me.pgOptions.ToolTipTitle = "Page ToolTip"
        Me.pgOptions.UniqueName = "3192B3DB620E4C835E8D4D6A0D3222D1"
        '
        'grpMisc
        '
        Me.grpMisc.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.grpMisc.Location = New System.Drawing.Point(16, 272)
        Me.grpMisc.Name = "grpMisc"
        '
        'grpMisc.Panel
        '
        Me.grpMisc.Panel.Controls.Add(Me.cbShowInInsTab)
        Me.grpMisc.Size = New System.Drawing.Size(540, 62)
        Me.grpMisc.StateCommon.Back.Color2 = System.Drawing.Color.White
        Me.grpMisc.StateCommon.Back.ColorAngle = -90.0!
        Me.grpMisc.StateCommon.Back.ColorStyle = CType(1, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.grpMisc.TabIndex = 1
        Me.grpMisc.Values.Heading = "Sonstiges"
        '
        'cbShowInInsTab
        '
        Me.cbShowInInsTab.Location = New System.Drawing.Point(11, 3)
        Me.cbShowInInsTab.Name = "cbShowInInsTab"
        Me.cbShowInInsTab.Size = New System.Drawing.Size(238, 20)
        Me.cbShowInInsTab.TabIndex = 0
        Me.ttForm.SetToolTip(Me.cbShowInInsTab, "Wenn aktiviert, wird im Register 'Einfügen' ein Symbol für den Aufruf des Assiste" & _
                "nten angezeigt")
        Me.cbShowInInsTab.Values.Text = "Symbol im Register 'Einfügen' anzeigen"
        '
        'ucCommOptions
        '
        Me.ucCommOptions.AutoSize = True
        Me.ucCommOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ucCommOptions.BackColor = System.Drawing.Color.Transparent
        Me.ucCommOptions.Location = New System.Drawing.Point(16, 16)
        Me.ucCommOptions.Margin = New System.Windows.Forms.Padding(0)
        Me.ucCommOptions.Name = "ucCommOptions"
        Me.ucCommOptions.Size = New System.Drawing.Size(540, 248)
        Me.ucCommOptions.TabIndex = 0
        Me.ucCommOptions.theTaskpanes = Nothing
        '
        'btnInfo
        '
        Me.btnInfo.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnInfo.Location = New System.Drawing.Point(209, 484)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(60, 26)
        Me.btnInfo.StateNormal.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnInfo.StateNormal.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnInfo.StatePressed.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnInfo.StatePressed.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnInfo.StateTracking.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnInfo.StateTracking.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnInfo.TabIndex = 1
        Me.ttForm.SetToolTip(Me.btnInfo, "Klicken Sie hier, um Infos zum Add-In anzuzeigen...")
        Me.btnInfo.Values.Image = CType(resources.GetObject("btnInfo.Values.Image"), System.Drawing.Image)
        Me.btnInfo.Values.Text = "Info"
        '
        'btnHelp
        '
        Me.btnHelp.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnHelp.Location = New System.Drawing.Point(143, 484)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(60, 26)
        Me.btnHelp.TabIndex = 0
        Me.ttForm.SetToolTip(Me.btnHelp, "Klicken Sie hier, um Hilfe zum Add-In anzuzeigen...")
        Me.btnHelp.Values.Image = CType(resources.GetObject("btnHelp.Values.Image"), System.Drawing.Image)
        Me.btnHelp.Values.Text = "Hilfe"
        '
        'btnLicense
        '
        Me.btnLicense.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.LowProfile
        Me.btnLicense.Location = New System.Drawing.Point(275, 484)
        Me.btnLicense.Name = "btnLicense"
        Me.btnLicense.Size = New System.Drawing.Size(73, 26)
        Me.btnLicense.StateNormal.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnLicense.StateNormal.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnLicense.StatePressed.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnLicense.StatePressed.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnLicense.StateTracking.Content.Image.ImageColorMap = System.Drawing.Color.Magenta
        Me.btnLicense.StateTracking.Content.Image.ImageColorTo = System.Drawing.Color.Transparent
        Me.btnLicense.TabIndex = 2
        Me.ttForm.SetToolTip(Me.btnLicense, "Lizenzen verwalten...")
        Me.btnLicense.Values.Image = CType(resources.GetObject("btnLicense.Values.Image"), System.Drawing.Image)
        Me.btnLicense.Values.Text = "Lizenz"
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Location = New System.Drawing.Point(662, 480)
        Me.btnDone.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(100, 30)
        Me.btnDone.TabIndex = 5
        Me.ttForm.SetToolTip(Me.btnDone, "Dialog schließen, zurück zu Word")
        Me.btnDone.Values.Text = "Abbrechen"
        '
        'picLogo
        '
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.picLogo.Location = New System.Drawing.Point(11, 478)
        Me.picLogo.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(122, 32)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 119
        Me.picLogo.TabStop = False
        Me.picLogo.Tag = ""
        Me.ttForm.SetToolTip(Me.picLogo, "Klicken Sie hier, um uns im Internet zu besuchen...")
        '
        'KryptonManager
        '
        Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Blue
        '
        'ilIcons
        '
        Me.ilIcons.ImageStream = CType(resources.GetObject("ilIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilIcons.Images.SetKeyName(0, "Art1")
        Me.ilIcons.Images.SetKeyName(1, "Art2")
        Me.ilIcons.Images.SetKeyName(2, "Art3")
        Me.ilIcons.Images.SetKeyName(3, "Art4")
        Me.ilIcons.Images.SetKeyName(4, "Art5")
        Me.ilIcons.Images.SetKeyName(5, "Art6")
        Me.ilIcons.Images.SetKeyName(6, "Art7")
        Me.ilIcons.Images.SetKeyName(7, "Dicke025")
        Me.ilIcons.Images.SetKeyName(8, "Dicke050")
        Me.ilIcons.Images.SetKeyName(9, "Dicke075")
        Me.ilIcons.Images.SetKeyName(10, "Dicke100")
        Me.ilIcons.Images.SetKeyName(11, "Dicke150")
        Me.ilIcons.Images.SetKeyName(12, "Dicke225")
        Me.ilIcons.Images.SetKeyName(13, "Dicke300")
        Me.ilIcons.Images.SetKeyName(14, "Dicke450")
        Me.ilIcons.Images.SetKeyName(15, "Dicke600")
        '
        'KryptonContextMenuHeading1
        '
        Me.KryptonContextMenuHeading1.ExtraText = ""
        Me.KryptonContextMenuHeading1.Text = "Trennzeichen einfügen"
        '
        'frmFLAss
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnDone : Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.None
        Me.ClientSize = New System.Drawing.Size(774, 522)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFLAss"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DranoNia Adressfenster-Assistent"
        Me.TextExtra = "vX.xx"
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.cmsSwitchAddIn.ResumeLayout(False)
        CType(Me.regMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.regMain.ResumeLayout(False)
        CType(Me.pgMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgMain.ResumeLayout(False)
        Me.pgMain.PerformLayout()
        Me.cmsAddNewDef.ResumeLayout(False)
        CType(Me.grpDefaults.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDefaults.Panel.ResumeLayout(False)
        Me.grpDefaults.Panel.PerformLayout()
        CType(Me.grpDefaults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDefaults.ResumeLayout(False)
        CType(Me.clPapersize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clPrinters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clUmschlag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpLochmarke.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLochmarke.Panel.ResumeLayout(False)
        Me.grpLochmarke.Panel.PerformLayout()
        CType(Me.grpLochmarke, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLochmarke.ResumeLayout(False)
        CType(Me.clLMArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clLMDicke, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpFalzmarke.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFalzmarke.Panel.ResumeLayout(False)
        Me.grpFalzmarke.Panel.PerformLayout()
        CType(Me.grpFalzmarke, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFalzmarke.ResumeLayout(False)
        CType(Me.clFMArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clFMDicke, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clDefinitions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pgHint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgHint.ResumeLayout(False)
        Me.pgHint.PerformLayout()
        CType(Me.picHint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pgOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgOptions.ResumeLayout(False)
        Me.pgOptions.PerformLayout()
        CType(Me.grpMisc.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMisc.Panel.ResumeLayout(False)
        Me.grpMisc.Panel.PerformLayout()
        CType(Me.grpMisc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMisc.ResumeLayout(False)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
