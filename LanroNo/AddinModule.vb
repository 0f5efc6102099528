Imports System.Runtime.InteropServices
Imports ObroVik.MSO

''' <summary>
''' The ProgId and GUID identify the add-in in COM registration. Changing either registers it as
''' a different add-in.
''' </summary>
<ProgIdAttribute("LanroNo.AddinModule"), GuidAttribute("0C8EE82E-A958-4E00-BC74-0AB54908B85B")> _
Public Class AddinModule
    Inherits OBDELIXAddinModule

#Region "Bindings"

    ''' <summary>
    ''' The mbtn buttons form the command-bar menu tree and the rbtn buttons form the ribbon. Both
    ''' are declared WithEvents so the Handles clauses below can bind them. The ribbon handlers
    ''' forward to the mbtn handlers, so both sets run the same code.
    ''' </summary>
    Friend WithEvents obdelixOBVATOMenu As ObroVik.MSO.OBDELIXMainMenu
    Friend WithEvents obdelixPopupOBVATO As ObroVik.MSO.OBDELIXCommandBarPopup
    Friend WithEvents obdelixPopupFLAss As ObroVik.MSO.OBDELIXCommandBarPopup
    Friend WithEvents mbtnEdit As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents mbtnRemove As ObroVik.MSO.OBDELIXCommandBarButton
    Friend WithEvents mbtnRunAddIn As ObroVik.MSO.OBDELIXCommandBarButton
    ''' <summary>
    ''' This tab holds one group containing the three action buttons, a separator and a vertical box
    ''' with Info, Help and Options.
    ''' </summary>
    Friend WithEvents obdelixOBVATORibbonTab As ObroVik.MSO.OBDELIXRibbonTab
    Friend WithEvents obdelixOBVATORibbonGroup As ObroVik.MSO.OBDELIXRibbonGroup
    Friend WithEvents rbtnEdit As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents rbtnRemove As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents rbtnRunAddIn As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents obdelixRibbonBox As ObroVik.MSO.OBDELIXRibbonBox
    Friend WithEvents rbtnInfo As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents rbtnHelp As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents rbtnOptions As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents ObdelixRibbonSeparator1 As ObroVik.MSO.OBDELIXRibbonSeparator
    ''' <summary>
    ''' IdMso "TabInsert" places this tab's group on Word's built-in Insert tab instead of creating
    ''' a new tab.
    ''' </summary>
    Friend WithEvents obdelixRibbonInsert As ObroVik.MSO.OBDELIXRibbonTab
    Friend WithEvents obdelixInsTabGroup As ObroVik.MSO.OBDELIXRibbonGroup
    Friend WithEvents rbtnSplitInsert As ObroVik.MSO.OBDELIXRibbonSplitButton
    Friend WithEvents obdelixSplitMenu As ObroVik.MSO.OBDELIXRibbonMenu
    Friend WithEvents rbtnSplitEdit As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents rbtnSplitRemove As ObroVik.MSO.OBDELIXRibbonButton
    Friend WithEvents rbtnSplitRunAddIn As ObroVik.MSO.OBDELIXRibbonButton

#End Region

#Region " OBDELIX generated code "

    ''' <summary>
    ''' Every control in InitializeComponent is constructed with this container, so the container
    ''' owns them all. GetContainer hands it to the base class.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.obdelixOBVATOMenu = New ObroVik.MSO.OBDELIXMainMenu(Me.components)
        Me.obdelixPopupOBVATO = New ObroVik.MSO.OBDELIXCommandBarPopup(Me.components)
        Me.obdelixPopupFLAss = New ObroVik.MSO.OBDELIXCommandBarPopup(Me.components)
        Me.mbtnEdit = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.mbtnRemove = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.mbtnRunAddIn = New ObroVik.MSO.OBDELIXCommandBarButton(Me.components)
        Me.obdelixOBVATORibbonTab = New ObroVik.MSO.OBDELIXRibbonTab(Me.components)
        Me.obdelixOBVATORibbonGroup = New ObroVik.MSO.OBDELIXRibbonGroup(Me.components)
        Me.rbtnEdit = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.rbtnRemove = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.rbtnRunAddIn = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.ObdelixRibbonSeparator1 = New ObroVik.MSO.OBDELIXRibbonSeparator(Me.components)
        Me.obdelixRibbonBox = New ObroVik.MSO.OBDELIXRibbonBox(Me.components)
        Me.rbtnInfo = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.rbtnHelp = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.rbtnOptions = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.obdelixRibbonInsert = New ObroVik.MSO.OBDELIXRibbonTab(Me.components)
        Me.obdelixInsTabGroup = New ObroVik.MSO.OBDELIXRibbonGroup(Me.components)
        Me.rbtnSplitInsert = New ObroVik.MSO.OBDELIXRibbonSplitButton(Me.components)
        Me.obdelixSplitMenu = New ObroVik.MSO.OBDELIXRibbonMenu(Me.components)
        Me.rbtnSplitEdit = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.rbtnSplitRemove = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        Me.rbtnSplitRunAddIn = New ObroVik.MSO.OBDELIXRibbonButton(Me.components)
        '
        'obdelixOBVATOMenu
        '
        Me.obdelixOBVATOMenu.CommandBarName = "Menu Bar"
        Me.obdelixOBVATOMenu.CommandBarTag = "91968e80-cddb-4315-bc5a-90a50c5dafda"
        Me.obdelixOBVATOMenu.Controls.Add(Me.obdelixPopupOBVATO)
        Me.obdelixOBVATOMenu.SupportedApp = ObroVik.MSO.OBDELIXOfficeHostApp.ohaWord
        Me.obdelixOBVATOMenu.SupportedApps = ObroVik.MSO.OBDELIXOfficeHostApp.ohaWord
        Me.obdelixOBVATOMenu.Temporary = True
        Me.obdelixOBVATOMenu.UpdateCounter = 14
        '
        'obdelixPopupOBVATO
        '
        Me.obdelixPopupOBVATO.BeforeID = 30010
        Me.obdelixPopupOBVATO.Caption = "DranoNia"
        Me.obdelixPopupOBVATO.Controls.Add(Me.obdelixPopupFLAss)
        Me.obdelixPopupOBVATO.ControlTag = "aaaaaaaa-bbbb-cccc-dddd-eeeeeeeeeeee"
        Me.obdelixPopupOBVATO.Temporary = True
        Me.obdelixPopupOBVATO.TooltipText = "DranoNia Add-Ins aufrufen..."
        Me.obdelixPopupOBVATO.UpdateCounter = 11
        '
        'obdelixPopupFLAss
        '
        Me.obdelixPopupFLAss.Caption = "Falz && Lochmarken-Assistent"
        Me.obdelixPopupFLAss.Controls.Add(Me.mbtnEdit)
        Me.obdelixPopupFLAss.Controls.Add(Me.mbtnRemove)
        Me.obdelixPopupFLAss.Controls.Add(Me.mbtnRunAddIn)
        Me.obdelixPopupFLAss.ControlTag = "d09ead58-6464-487f-a022-a8fe1249b182"
        Me.obdelixPopupFLAss.OlExplorerItemTypes = ObroVik.MSO.OBDELIXOlExplorerItemTypes.olNone
        Me.obdelixPopupFLAss.OlInspectorItemTypes = ObroVik.MSO.OBDELIXOlInspectorItemTypes.olNone
        Me.obdelixPopupFLAss.Temporary = True
        Me.obdelixPopupFLAss.UpdateCounter = 11
        '
        'mbtnEdit
        '
        Me.mbtnEdit.Caption = "Marke(n) bearbeiten"
        Me.mbtnEdit.ControlTag = "467ed8ff-631c-4051-bdf5-75d03d2f7228"
        Me.mbtnEdit.FaceID = 6938
        Me.mbtnEdit.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.mbtnEdit.OlExplorerItemTypes = ObroVik.MSO.OBDELIXOlExplorerItemTypes.olNone
        Me.mbtnEdit.OlInspectorItemTypes = ObroVik.MSO.OBDELIXOlInspectorItemTypes.olNone
        Me.mbtnEdit.Style = ObroVik.MSO.OBDELIXMsoButtonStyle.obdelixMsoButtonIconAndCaption
        Me.mbtnEdit.Temporary = True
        Me.mbtnEdit.TooltipText = "Adressfenster bearbeiten"
        Me.mbtnEdit.UpdateCounter = 16
        '
        'mbtnRemove
        '
        Me.mbtnRemove.Caption = "Alle Marken löschen"
        Me.mbtnRemove.ControlTag = "802f80cd-02e3-4af2-a0b6-e1b7faa3083e"
        Me.mbtnRemove.FaceID = 6939
        Me.mbtnRemove.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.mbtnRemove.OlExplorerItemTypes = ObroVik.MSO.OBDELIXOlExplorerItemTypes.olNone
        Me.mbtnRemove.OlInspectorItemTypes = ObroVik.MSO.OBDELIXOlInspectorItemTypes.olNone
        Me.mbtnRemove.Style = ObroVik.MSO.OBDELIXMsoButtonStyle.obdelixMsoButtonIconAndCaption
        Me.mbtnRemove.Temporary = True
        Me.mbtnRemove.TooltipText = "Adressfenster löschen"
        Me.mbtnRemove.UpdateCounter = 18
        '
        'mbtnRunAddIn
        '
        Me.mbtnRunAddIn.Caption = "Falz-/Lochmarke einfügen..."
        Me.mbtnRunAddIn.ControlTag = "9dafb27d-d7c5-4cb5-908a-8c678854fc95"
        Me.mbtnRunAddIn.FaceID = 2899
        Me.mbtnRunAddIn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.mbtnRunAddIn.OlExplorerItemTypes = ObroVik.MSO.OBDELIXOlExplorerItemTypes.olNone
        Me.mbtnRunAddIn.OlInspectorItemTypes = ObroVik.MSO.OBDELIXOlInspectorItemTypes.olNone
        Me.mbtnRunAddIn.Style = ObroVik.MSO.OBDELIXMsoButtonStyle.obdelixMsoButtonIconAndCaption
        Me.mbtnRunAddIn.Temporary = True
        Me.mbtnRunAddIn.TooltipText = "Marken festlegen und in Dokument einfügen..."
        Me.mbtnRunAddIn.UpdateCounter = 36
        '
        'obdelixOBVATORibbonTab
        '
        Me.obdelixOBVATORibbonTab.Caption = "DranoNia"
        Me.obdelixOBVATORibbonTab.Controls.Add(Me.obdelixOBVATORibbonGroup)
        Me.obdelixOBVATORibbonTab.Id = "DranoNia"
        Me.obdelixOBVATORibbonTab.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.obdelixOBVATORibbonTab.Shared = True
        '
        'obdelixOBVATORibbonGroup
        '
        Me.obdelixOBVATORibbonGroup.Caption = "Falz && Lochmarken-Assistent"
        Me.obdelixOBVATORibbonGroup.Controls.Add(Me.rbtnEdit)
        Me.obdelixOBVATORibbonGroup.Controls.Add(Me.rbtnRemove)
        Me.obdelixOBVATORibbonGroup.Controls.Add(Me.rbtnRunAddIn)
        Me.obdelixOBVATORibbonGroup.Controls.Add(Me.ObdelixRibbonSeparator1)
        Me.obdelixOBVATORibbonGroup.Controls.Add(Me.obdelixRibbonBox)
        Me.obdelixOBVATORibbonGroup.Id = "obdelixRibbonGroupFLAss"
        Me.obdelixOBVATORibbonGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.obdelixOBVATORibbonGroup.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.obdelixOBVATORibbonGroup.Shared = True
        '
        'rbtnEdit
        '
        Me.rbtnEdit.Caption = "Marke(n) bearbeiten"
        Me.rbtnEdit.Id = "obdelixRibbonButton_4b7ce7a85cc4420aa244834d71cb9e4d"
        Me.rbtnEdit.ImageMso = "GoToNewRecord"
        Me.rbtnEdit.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnEdit.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnEdit.ScreenTip = "Marken bearbeiten"
        Me.rbtnEdit.SuperTip = "Ändert die Ansicht, damit die Marken bearbeitet werden können..."
        '
        'rbtnRemove
        '
        Me.rbtnRemove.Caption = "Alle Marken entfernen"
        Me.rbtnRemove.Id = "obdelixRibbonButton_595fb5e544ad4ffe87561b1f6bc9d5a2"
        Me.rbtnRemove.ImageMso = "RecordsDeleteRecord"
        Me.rbtnRemove.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnRemove.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnRemove.ScreenTip = "Marken entfernen"
        Me.rbtnRemove.SuperTip = "Entfernt alle Marken aus dem Dokument..."
        '
        'rbtnRunAddIn
        '
        Me.rbtnRunAddIn.Caption = "Falz-/Lochmarke einfügen..."
        Me.rbtnRunAddIn.Id = "rbtnRunAddIn"
        Me.rbtnRunAddIn.ImageMso = "GetExternalDataFromText"
        Me.rbtnRunAddIn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnRunAddIn.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnRunAddIn.ScreenTip = "Marken festlegen und ins Dokument einfügen"
        Me.rbtnRunAddIn.SuperTip = "Es wird ein Dialog angezeigt, über den Sie Position und Format von Falz und Loch" & _
            "marke festlegen und diese ins Dokument einfügen können"
        '
        'ObdelixRibbonSeparator1
        '
        Me.ObdelixRibbonSeparator1.Id = "obdelixRibbonSeparator_499b22e3d55048ec8c03e63323a95360"
        Me.ObdelixRibbonSeparator1.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        '
        'obdelixRibbonBox
        '
        Me.obdelixRibbonBox.BoxStyle = ObroVik.MSO.OBDELIXRibbonXBoxStyle.obdelixXBoxStyleVertical
        Me.obdelixRibbonBox.Controls.Add(Me.rbtnInfo)
        Me.obdelixRibbonBox.Controls.Add(Me.rbtnHelp)
        Me.obdelixRibbonBox.Controls.Add(Me.rbtnOptions)
        Me.obdelixRibbonBox.Id = "obdelixRibbonBox_8392fecd451041fc9809d8e0e38f5ed8"
        Me.obdelixRibbonBox.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        '
        'rbtnInfo
        '
        Me.rbtnInfo.Caption = "Info"
        Me.rbtnInfo.Id = "rbtnInfo"
        Me.rbtnInfo.ImageMso = "Info"
        Me.rbtnInfo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnInfo.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnInfo.ScreenTip = "Infos zum Add-In anzeigen"
        '
        'rbtnHelp
        '
        Me.rbtnHelp.Caption = "Hilfe"
        Me.rbtnHelp.Id = "rbtnHelp"
        Me.rbtnHelp.ImageMso = "WorkflowPending"
        Me.rbtnHelp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnHelp.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnHelp.ScreenTip = "Hilfe zum Add-In anzeigen"
        '
        'rbtnOptions
        '
        Me.rbtnOptions.Caption = "Optionen"
        Me.rbtnOptions.Id = "rbtnOptions"
        Me.rbtnOptions.ImageMso = "PropertySheet"
        Me.rbtnOptions.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnOptions.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnOptions.ScreenTip = "Einstellungen des Add-Ins ändern"
        '
        'obdelixRibbonInsert
        '
        Me.obdelixRibbonInsert.Caption = "Einfügen"
        Me.obdelixRibbonInsert.Controls.Add(Me.obdelixInsTabGroup)
        Me.obdelixRibbonInsert.Id = "obdelixRibbonTab_9d4328797ac34724bbc1e737cecbe7fb"
        Me.obdelixRibbonInsert.IdMso = "TabInsert"
        Me.obdelixRibbonInsert.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        '
        'obdelixInsTabGroup
        '
        Me.obdelixInsTabGroup.Caption = "F&&L-Assistent"
        Me.obdelixInsTabGroup.Controls.Add(Me.rbtnSplitInsert)
        Me.obdelixInsTabGroup.Id = "obdelixRibbonGroup_cfbe5229f154434aa03a2bbea856ee31"
        Me.obdelixInsTabGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.obdelixInsTabGroup.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        '
        'rbtnSplitInsert
        '
        Me.rbtnSplitInsert.Caption = "Falz-/Lochmarke einfügen"
        Me.rbtnSplitInsert.Controls.Add(Me.obdelixSplitMenu)
        Me.rbtnSplitInsert.Id = "obdelixRibbonSplitButton_14456497d3354c4cbc146d81e8ec153c"
        Me.rbtnSplitInsert.ImageMso = "GetExternalDataFromText"
        Me.rbtnSplitInsert.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnSplitInsert.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnSplitInsert.ScreenTip = "Marken festlegen und ins Dokument einfügen"
        Me.rbtnSplitInsert.Size = ObroVik.MSO.OBDELIXRibbonXControlSize.obdelixXControlSizeLarge
        Me.rbtnSplitInsert.SuperTip = "Es wird ein Dialog angezeigt, über den Sie Position und Format von Falz und Loch" & _
            "marke festlegen und diese ins Dokument einfügen können"
        '
        'obdelixSplitMenu
        '
        Me.obdelixSplitMenu.Caption = "obdelixSplitMenu"
        Me.obdelixSplitMenu.Controls.Add(Me.rbtnSplitEdit)
        Me.obdelixSplitMenu.Controls.Add(Me.rbtnSplitRemove)
        Me.obdelixSplitMenu.Controls.Add(Me.rbtnSplitRunAddIn)
        Me.obdelixSplitMenu.Id = "obdelixRibbonMenu_a9f273a57bdd4174be47ff56892756a4"
        Me.obdelixSplitMenu.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.obdelixSplitMenu.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.obdelixSplitMenu.ScreenTip = "Klicken Sie hier für weitere Funktionen"
        Me.obdelixSplitMenu.SuperTip = "Rufen Sie Funktionen zum Bearbeiten oder Entfernen vorhandener Marken auf"
        '
        'rbtnSplitEdit
        '
        Me.rbtnSplitEdit.Caption = "Marke(n) bearbeiten"
        Me.rbtnSplitEdit.Id = "obdelixRibbonButton_6312c5a0981c40208363378ace8d49e4"
        Me.rbtnSplitEdit.ImageMso = "GoToNewRecord"
        Me.rbtnSplitEdit.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnSplitEdit.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnSplitEdit.ScreenTip = "Marken bearbeiten"
        Me.rbtnSplitEdit.SuperTip = "Ändert die Ansicht, damit die Marken bearbeitet werden können..."
        '
        'rbtnSplitRemove
        '
        Me.rbtnSplitRemove.Caption = "Alle Marken entfernen"
        Me.rbtnSplitRemove.Id = "obdelixRibbonButton_225d3dafe8d5403dabc7e13501feb1f6"
        Me.rbtnSplitRemove.ImageMso = "RecordsDeleteRecord"
        Me.rbtnSplitRemove.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnSplitRemove.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnSplitRemove.ScreenTip = "Marken entfernen"
        Me.rbtnSplitRemove.SuperTip = "Entfernt alle Marken aus dem Dokument..."
        '
        'rbtnSplitRunAddIn
        '
        Me.rbtnSplitRunAddIn.Caption = "Falz-/Lochmarke einfügen..."
        Me.rbtnSplitRunAddIn.Id = "obdelixRibbonButton_515152b539bf4bb78275e4230f911af5"
        Me.rbtnSplitRunAddIn.ImageMso = "GetExternalDataFromText"
        Me.rbtnSplitRunAddIn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnSplitRunAddIn.Ribbons = CType(1048576, ObroVik.MSO.OBDELIXRibbons)
        Me.rbtnSplitRunAddIn.ScreenTip = "Marken festlegen und ins Dokument einfügen"
        Me.rbtnSplitRunAddIn.SuperTip = "Es wird ein Dialog angezeigt, über den Sie Position und Format von Falz und Loch" & _
            "marke festlegen und diese ins Dokument einfügen können"
        '
        'AddinModule
        '
        Me.AddinName = "DranoNia Publishing · Falz & Lochmarken-Assistent"
        Me.Namespace = "DranoNiaAddIns"
        Me.SupportedApps = ObroVik.MSO.OBDELIXOfficeHostApp.ohaWord
    End Sub
    ''' <summary>
    ''' The container is created lazily if InitializeComponent has not run yet.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Return components
    End Function
    ''' <summary>
    ''' Called during COM registration of the assembly.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        ' Registration is delegated entirely to the base class's shared helper, which receives the
        ' type being registered.
        OBDELIXAddinModule.OBDELIXRegister(t)
    End Sub

    ''' <summary>
    ''' This is the counterpart of AddinRegister and runs when the assembly is unregistered from
    ''' COM.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        OBDELIXAddinModule.OBDELIXUnregister(t)
    End Sub

    ''' <summary>
    ''' The override only calls the base implementation and adds no behaviour of its own.
    ''' </summary>
    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub
#End Region

    ''' <summary>
    ''' It is public so other code can read it; the constructor sets it to the add-in's base
    ''' directory followed by Logo.ico.
    ''' </summary>
    Public OBVATOAddInLogo As String

    Public Sub New()
        MyBase.New()
        ' BaseDirectory is joined to "Logo.ico" without a separator, so the path is valid only if
        ' BaseDirectory ends in one.
        OBVATOAddInLogo = OBDELIXAppDomain.BaseDirectory & "Logo.ico"
        'This method is required for Win Forms Designer support
        InitializeComponent()

        ' Visual styles are enabled before any form is created.
        System.Windows.Forms.Application.EnableVisualStyles()

    End Sub


    ''' <summary>
    ''' This casts the host application supplied by the base class to Word's interface.
    ''' AddinInitialize copies it into gobjWord, and the other handlers reach Word through that
    ''' global.
    ''' </summary>
    Public ReadOnly Property WordApp() As Word._Application
        Get
            Return CType(Me.HostApplication, Word._Application)
        End Get
    End Property

    ''' <summary>
    ''' This runs first in the lifecycle. It fills the global Word, ProgID and assembly references
    ''' the other handlers use, creates the licence form that lives until AddinBeginShutdown, and
    ''' then evaluates the licence status.
    ''' </summary>
    Private Sub AddinModule_AddinInitialize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.AddinInitialize

        ' Errors do not abort initialization; execution continues with the next statement.
        On Error Resume Next

        ' It holds the code returned by InitLICInfos; the Select Case below branches on 1, 0, -1,
        ' -2 and -3.
        Dim iqStatus As Integer   ' License check Status

        ' gobjApplication keeps the _Application interface and gobjWord the Application type; both
        ' refer to the same host object.
        gobjApplication = WordApp
        gobjWord = CType(WordApp, Word.Application)
        gstrProgID = GetProgID() ' - > modFLAss
        gobjAssy = System.Reflection.Assembly.GetExecutingAssembly

        ' GetTitleText is called again at the end of this handler, after the licence status has
        ' been evaluated.
        GetTitleText()

        ' provisorische Instanz des LicCheck-Dialog öffnen
        frmLICCheck = New frmLicense()
        ' This form lives for the whole session and is closed and disposed at shutdown.
        frmLICCheck.InitDialog()

        iqStatus = InitLICInfos(True)
        ' Err is not cleared beforehand, so it holds the last error raised anywhere above in
        ' this handler, not only one from InitLICInfos.
        If Err.Number <> 0 Then
            ' The message joins the status and the error text with a slash, for example -1
            ' followed by the description.
            MsgBox(CStr(iqStatus) & "/" & Err.Description)
        End If
        Select Case iqStatus
            Case 1

            Case 0


            ' Only status -1 shows the licence dialog and runs the check again.
            Case -1
                ' ShowDialog is modal, so the re-check on the next line runs only after the user
                ' closes the licence form.
                frmLICCheck.ShowDialog()
                If InitLICInfos(True) = 0 Then
                Else
                End If
            Case -2

            Case -3
        End Select

        GetTitleText()

    End Sub


    ''' <summary>
    ''' This runs after initialization. It reads the language, protocol and Insert-tab settings
    ''' stored by GetSetting under DranoNia, section WdFLAss, and sets control visibility by Word
    ''' version.
    ''' </summary>
    Private Sub AddinModule_AddinStartupComplete(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.AddinStartupComplete

        On Error Resume Next

        Dim strReg As String


        strReg = AppDataPath()

        ' A missing value returns the default "0", so CurrLang becomes 0.
        strReg = GetSetting("DranoNia", "WdFLAss", "CurrLang", "0")
        ' Val gives 0 for non-numeric text. A value above 255 makes CByte fail; under Resume
        ' Next that error is skipped and CurrLang keeps its previous value.
        CurrLang = CByte(Val(strReg))


        strReg = GetSetting("DranoNia", "WdFLAss", "DoProto", "0")
        ' Only the exact string "1" turns DoProto on.
        DoProto = (strReg = "1")

        ' The check is strictly greater than 12, so version 12 keeps the command-bar popup and
        ' later versions show only the ribbon entries.
        If GetApplicationVersion() > 12 Then
            obdelixPopupOBVATO.Visible = False
        End If

        ' The Insert-tab setting is applied only above version 11. In version 11 or earlier the
        ' group keeps the visibility set in InitializeComponent.
        If GetApplicationVersion() > 11 Then
            ' The Insert-tab group is shown by default when no setting is stored.
            strReg = GetSetting("DranoNia", "WdFLAss", "ShowInInsTab", "1")
            obdelixInsTabGroup.Visible = (strReg = "1")
        End If

        ' This is the third GetTitleText call, made after the settings above have been read.
        GetTitleText()

        ' Normal is marked saved so temporary UI changes do not make Word prompt to save the
        ' template at exit.
        gobjWord.NormalTemplate.Saved = True
    End Sub

    ''' <summary>
    ''' The order is: turn off timer checks, drain queued messages, tear down the licence form, then
    ''' release the global Word references. The references are released last because the Normal
    ''' template is still reached through gobjWord just before.
    ''' </summary>
    Private Sub AddinModule_AddinBeginShutdown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.AddinBeginShutdown

        On Error Resume Next

        NoTimerCheck = True

        ' Queued messages are processed with NoTimerCheck already set, before the licence form
        ' is closed.
        DoEvents()

        ' tmpLicUI schließen wir, ohne den Alarm zu stoppen
        frmLICCheck.Close()
        ' Dispose follows Close, and the global is then set to Nothing so no later code reaches a
        ' disposed form through it.
        frmLICCheck.Dispose()
        frmLICCheck = Nothing

        ' Normal is marked saved again at shutdown, which covers any template changes made during
        ' the session.
        gobjWord.NormalTemplate.Saved = True
        ' The globals are cleared after their last use here, so any code that reads them
        ' afterwards gets Nothing.
        gobjWord = Nothing
        gobjApplication = Nothing
        gobjAssy = Nothing


    End Sub

#Region "Ribbonx"

    ''' <summary>
    ''' This runs before the ribbon XML is loaded, so the XML the host receives is whatever this
    ''' handler leaves in e.Xml.
    ''' </summary>
    Private Sub AddinModule_OnRibbonBeforeLoad(ByVal sender As System.Object, _
        ByVal e As ObroVik.MSO.OBDELIXRibbonBeforeLoadEventArgs) Handles Me.OnRibbonBeforeLoad

        ' Shared: Namespace korrigieren
        ' ----------------------------------------------------------
        On Error Resume Next
        ' ----------------------------------------------------------
        e.Xml = Replace(e.Xml, "shared:", "OBVATO:", , , CompareMethod.Binary)
        ' Ribbon XML is rewritten before loading so the shared-namespace prefix becomes "OBVATO".
        ' The first replacement covers prefixed ids, the second the declaration such as
        ' xmlns:shared. Both must change together, or the XML would use an undeclared prefix.
        ' The comparison is binary, so the match is case-sensitive.
        e.Xml = Replace(e.Xml, ":shared", ":OBVATO", , , CompareMethod.Binary)

    End Sub

    ''' <summary>
    ''' All three insert buttons forward to the menu handler, so there is one insert code path.
    ''' </summary>
    Private Sub rbtnRunAddIn_OnClick(ByVal sender As Object, ByVal control As ObroVik.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtnRunAddIn.OnClick, rbtnSplitInsert.OnClick, rbtnSplitRunAddIn.OnClick
        ' The menu button is passed as sender, and the menu handler never reads sender, so ribbon
        ' and menu clicks behave the same.
        mbtnRunAddIn_Click(mbtnRunAddIn)

    End Sub

    ''' <summary>
    ''' Both Remove ribbon buttons forward to the menu handler, which runs the licence check and
    ''' then DelMarks.
    ''' </summary>
    Private Sub rbtnRemove_OnClick(ByVal sender As Object, ByVal control As ObroVik.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtnRemove.OnClick, rbtnSplitRemove.OnClick
        mbtnRemove_Click(mbtnRemove)

    End Sub

    ''' <summary>
    ''' Both Edit ribbon buttons forward to the menu Edit handler.
    ''' </summary>
    Private Sub rbtnEdit_OnClick(ByVal sender As Object, ByVal control As ObroVik.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtnEdit.OnClick, rbtnSplitEdit.OnClick
        mbtnEdit_Click(mbtnEdit)

    End Sub

    Private Sub rbtnHelp_OnClick(ByVal sender As Object, ByVal control As ObroVik.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtnHelp.OnClick
        ShowHelp()
    End Sub

    Private Sub rbtnInfo_OnClick(ByVal sender As Object, ByVal control As ObroVik.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtnInfo.OnClick
        ShowInfo()

    End Sub

    ''' <summary>
    ''' This opens the same frmFLAss dialog used for inserting, reduced to its options page.
    ''' Afterwards it applies the Insert-tab setting and an optional switch named in the dialog's
    ''' Tag. Unlike the menu handlers it has no On Error Resume Next, so an exception here reaches
    ''' the caller.
    ''' </summary>
    Private Sub rbtnOptions_OnClick(ByVal sender As Object, ByVal control As ObroVik.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtnOptions.OnClick
        Dim objDlg As frmFLAss
        Dim myPage As ComponentFactory.Krypton.Navigator.KryptonPage
        Dim frmTag As String
        Dim strShowInInsTab As String

        ' DoEvents on each side of the cursor change lets the wait cursor appear before the dialog
        ' is built.
        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        DoEvents()

        objDlg = New frmFLAss

        With objDlg

            ' All pages except Options are hidden, so the shared dialog opens as an
            ' options-only window.
            For Each myPage In .regMain.Pages
                ' IsNot compares references, so only the pgOptions instance stays visible.
                If myPage IsNot .pgOptions Then myPage.Visible = False
            Next
            ' The selection is set explicitly because the previously selected page may now be
            ' hidden.
            .regMain.SelectedPage = .pgOptions
            .ShowDialog()
            ' Tag is read before Close and Dispose.
            frmTag = CStr(.Tag)
            ' CStr of an empty Tag yields Nothing, which would break StartsWith below.
            If frmTag Is Nothing Then frmTag = ""
            .Close()
            .Dispose()
        End With

        objDlg = Nothing
        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        DoEvents()

        ' The setting is applied only when RibbonUpdate is set. An empty value means none is
        ' stored, and visibility stays unchanged.
        If RibbonUpdate Then
            ' The default here is "", unlike the "1" used at startup, so a missing value can be
            ' told apart from a stored one.
            strShowInInsTab = GetSetting("DranoNia", "WdFLAss", "ShowInInsTab", "")
            If strShowInInsTab <> "" Then
                ' Einfügen-Tab
                obdelixInsTabGroup.Visible = (strShowInInsTab = "1")
            End If
        End If

        ' The Tag protocol is "STAI|" followed by a target passed to SwitchToAddIn. Any other Tag,
        ' including an empty one, ends the handler here.
        If frmTag.StartsWith("STAI|") Then
            ' Only the second field is taken: "STAI|A|B" gives "A".
            frmTag = Split(frmTag, "|")(1)

            SwitchToAddIn(frmTag)

        End If

    End Sub

#End Region

#Region "MenuBar"

    ''' <summary>
    ''' This is the single insert path for the menu, the three ribbon buttons and OBVATORunAddIn. It
    ''' requires an open document without form protection, shows the full dialog, then applies the
    ''' Insert-tab setting and the Tag switch.
    ''' </summary>
    Private Sub mbtnRunAddIn_Click(ByVal sender As Object) Handles mbtnRunAddIn.Click
        ' Öffnet den Dialog Falz-/Lochmarke einfügen

        On Error Resume Next
        CheckLicenses()

        Dim objDlg As frmFLAss
        Dim frmTag As String
        Dim strShowInInsTab As String
        ' This local copy of the global is set to Nothing before the Tag handling.
        Dim objWord As Word.Application = gobjWord

        ' ElseIf ensures ActiveDocument is read only when at least one window is open.
        If objWord.Windows.Count < 1 Then
            Beep()
            MsgBoxEx("Sie können Falz-/Lochmarken nur einfügen, wenn ein Dokument geöffnet ist!", Nothing, modMsgBoxExInpBoxEx.eIcons.vbInfo, 0, 0, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
            Exit Sub
        ElseIf objWord.ActiveDocument.ProtectionType <> Word.WdProtectionType.wdNoProtection Then
            Beep()
            MsgBoxEx("Der Falz & Lochmarken-Assistent kann nur bei deaktiviertem Formularschutz angezeigt werden.", Nothing, modMsgBoxExInpBoxEx.eIcons.vbInfo, 0, 0, False, txtTitel, "", "Diese Meldung nicht mehr anzeigen")
            Exit Sub
        End If

        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        DoEvents()

        objDlg = New frmFLAss

        With objDlg
            .ShowDialog()
            ' As in the options handler, Tag is read while the form still exists, and Nothing is
            ' turned into "" before StartsWith.
            frmTag = CStr(.Tag)
            If frmTag Is Nothing Then frmTag = ""
            .Close()        ' Dialog schließen
            .Dispose()
        End With
        objDlg = Nothing

        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        DoEvents()

        If RibbonUpdate Then
            strShowInInsTab = GetSetting("DranoNia", "WdFLAss", "ShowInInsTab", "")
            If strShowInInsTab <> "" Then
                ' Einfügen-Tab
                obdelixInsTabGroup.Visible = (strShowInInsTab = "1")
            End If
        End If

        objWord = Nothing
        If (frmTag.StartsWith("STAI|")) Then
            ' Everything after the first "|" is kept, so "STAI|A|B" gives "A|B". The options
            ' handler uses Split(...)(1) and would give "A" for the same tag.
            frmTag = Mid(frmTag, InStr(frmTag, "|") + 1)

            SwitchToAddIn(frmTag)

        End If

    End Sub

    ''' <summary>
    ''' This puts the active window in print view showing the first-page header and selects the
    ''' shape named Falzmarke there, or Lochmarke if that shape is missing, so the user can edit the
    ''' mark.
    ''' </summary>
    Private Sub mbtnEdit_Click(ByVal sender As Object) Handles mbtnEdit.Click

        On Error Resume Next

        ' A True result stops the action.
        If CheckLicenses() Then Exit Sub

        Dim ViewTypeOld As Integer

        Dim objWord As Word.Application = gobjWord

        Dim objHdr As Word.HeaderFooter

        ' A split window is reduced to one pane so the view changes below apply to the pane
        ' being edited.
        If objWord.ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneNone Then
            ' Split Window when AutoSetMark activated
            objWord.ActiveWindow.Panes(2).Close()
        End If
        ViewTypeOld = CInt(objWord.ActiveWindow.ActivePane.View.Type)
        objWord.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdPrintView
        ' SeekView can move editing into the current page's header only in print view, which is
        ' why the view type is set on the line before.
        objWord.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
        ' Only the first-page header of section 1 is searched for the marks.
        objHdr = objWord.ActiveDocument.Sections.Item(1).Headers.Item(Word.WdHeaderFooterIndex.wdHeaderFooterFirstPage)

        With objHdr
            ' If the header has no shapes, nothing is selected and only the sound plays.
            If .Shapes.Count > 0 Then
                ' Err is cleared so the check below reflects only the "Falzmarke" lookup. If
                ' that shape is missing, "Lochmarke" is selected instead.
                Err.Clear()
                .Shapes.Item("Falzmarke").Select()
                If Err.Number <> 0 Then
                    .Shapes.Item("Lochmarke").Select()
                End If
            End If
        End With

        objWord = Nothing
        ' SND_ASYNC lets the call return without waiting for the sound to finish.
        PlayWave("SystemAsterisk", SND_ASYNC)
    End Sub

    ''' <summary>
    ''' Removal runs only when CheckLicenses returns False; DelMarks does all of the work.
    ''' </summary>
    Private Sub mbtnRemove_Click(ByVal sender As Object) Handles mbtnRemove.Click

        On Error Resume Next

        If CheckLicenses() Then Exit Sub

        ' Marken entfernen
        ' --------------------------------------------------------------------
        ' Falz- und Lochmarke in Fußzeilen löschen
        ' --------------------------------------------------------------------
        DelMarks()

    End Sub


    ''' <summary>
    ''' Public entry point that opens the insert dialog by the same path as the menu button.
    ''' </summary>
    Public Sub OBVATORunAddIn()

        ' The menu button is passed as sender, the same way the ribbon handlers call this handler.
        mbtnRunAddIn_Click(mbtnRunAddIn)

    End Sub

#End Region


End Class
