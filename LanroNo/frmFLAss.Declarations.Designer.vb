Imports Microsoft.Office.Core
Imports ComponentFactory.Krypton.Toolkit
Imports ComponentFactory.Krypton.Navigator


Partial Public Class frmFLAss
    Inherits KryptonForm

    Friend WithEvents pnlMain As KryptonPanel
    Friend WithEvents KryptonManager As KryptonManager
    Public Sub New()
        Startup = True
        Changed = False
        CurrArrIdx = -1
        strDec = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub
    Friend WithEvents btnInfo As KryptonButton
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btnHelp As KryptonButton
    Friend WithEvents btnLicense As KryptonButton
    Friend WithEvents btnDone As KryptonButton
    Friend WithEvents picLogo As PictureBox
    Friend WithEvents regMain As KryptonNavigator
    Friend WithEvents pgMain As KryptonPage
    Friend WithEvents pgHint As KryptonPage
    Friend WithEvents pgOptions As KryptonPage
    Friend WithEvents ucCommOptions As LanroNo.ucCommonOptions
    Friend WithEvents clDefinitions As KryptonComboBox
    Friend WithEvents lblDefinitionTXT As KryptonLabel
    Friend WithEvents lblFMLinks As KryptonLabel
    Friend WithEvents lblFMOben As KryptonLabel
    Friend WithEvents txtFMOben As KryptonTextBox
    Friend WithEvents txtFMLinks As KryptonTextBox
    Friend WithEvents txtFMLen As KryptonTextBox
    Friend WithEvents lblFMLen As KryptonLabel
    Friend WithEvents ilIcons As ImageList
    Friend WithEvents clFMDicke As KryptonComboBox
    Friend WithEvents lblFMDicke As KryptonLabel
    Friend WithEvents btnAFDicke As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents clFMArt As KryptonComboBox
    Friend WithEvents btnAZArt As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents lblFMArt As KryptonLabel
    Friend WithEvents lblHintHeader As KryptonLabel
    Friend WithEvents picHint As PictureBox
    Friend WithEvents lblHint As KryptonWrapLabel
    Friend WithEvents btnPageSetup As KryptonButton
    Friend WithEvents btnRemove As KryptonButton
    Friend WithEvents KryptonContextMenuHeading1 As KryptonContextMenuHeading
    Friend WithEvents KryptonContextMenuItems1 As KryptonContextMenuItems
    Friend WithEvents btnSwitchAddIn As ComponentFactory.Krypton.Navigator.ButtonSpecNavigator
    Friend WithEvents cmsSwitchAddIn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents grpFalzmarke As KryptonGroupBox
    Friend WithEvents cbFM As KryptonCheckBox
    Friend WithEvents cbFMVert As KryptonCheckBox
    Friend WithEvents grpLochmarke As KryptonGroupBox
    Friend WithEvents cbLMVert As KryptonCheckBox
    Friend WithEvents cbLM As KryptonCheckBox
    Friend WithEvents txtLMLinks As KryptonTextBox
    Friend WithEvents txtLMOben As KryptonTextBox
    Friend WithEvents lblLMLinks As KryptonLabel
    Friend WithEvents lblLMOben As KryptonLabel
    Friend WithEvents clLMArt As KryptonComboBox
    Friend WithEvents ButtonSpecAny1 As ButtonSpecAny
    Friend WithEvents lblLMArt As KryptonLabel
End Class
