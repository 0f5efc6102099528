' Declares, as one part of a Krypton-styled form, the Dispose override that frees designer
' components and the WithEvents fields for its text boxes, combo boxes, radio buttons, group
' boxes, buttons and menu items, so handlers in the class can bind through Handles clauses. A few
' private fields keep form state beside the controls.
Imports ComponentFactory.Krypton.Toolkit
Imports ComponentFactory.Krypton.Navigator

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFLAss
  Inherits KryptonForm

  'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Components is Nothing when the designer created no container components, and it is only
    ' touched when disposing is True, since the finalizer path must not reach other managed
    ' objects.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    ' Runs in every case so the base form still releases its window handle and child controls.
    MyBase.Dispose(disposing)
  End Sub

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' WithEvents lets methods of this class attach to each control's events with Handles.
  ''' </summary>
  Friend WithEvents txtLMLen As KryptonTextBox
  Friend WithEvents lblLMLen As KryptonLabel
  Friend WithEvents clLMDicke As KryptonComboBox
  Friend WithEvents ButtonSpecAny2 As ButtonSpecAny
  Friend WithEvents lblLMDicke As KryptonLabel
  Friend WithEvents grpDefaults As KryptonGroupBox
  Friend WithEvents lblCMHint As KryptonLabel
  Friend WithEvents clUmschlag As KryptonComboBox
  Friend WithEvents obActDoc As KryptonRadioButton
  Friend WithEvents clPapersize As KryptonComboBox
  Friend WithEvents clPrinters As KryptonComboBox
  Friend WithEvents obPrinterPaperSize As KryptonRadioButton
  Friend WithEvents lblInCover As KryptonLabel
  Friend WithEvents lblActDocInfos As KryptonWrapLabel
  Friend WithEvents btnSetDefaultValues As KryptonButton
  Friend WithEvents grpMisc As KryptonGroupBox
  Friend WithEvents cbShowInInsTab As KryptonCheckBox
  Friend WithEvents cmsAddNewDef As ContextMenuStrip
  Friend WithEvents cmsAddNewDefEmpty As ToolStripMenuItem
  Friend WithEvents cmsAddNewDefCopy As ToolStripMenuItem
  Friend WithEvents btnSwitchAddIn_1 As ToolStripMenuItem
  Friend WithEvents btnSwitchAddIn_2 As ToolStripMenuItem
  Friend WithEvents dbtnDoIt As KryptonDropButton
  Friend WithEvents cmsDoItAndClose As ToolStripMenuItem
  Friend WithEvents btnAddDefinition As ButtonSpecAny
  Friend WithEvents btnRenDefinition As ButtonSpecAny
  Friend WithEvents btnSaveDefinition As ButtonSpecAny
  Friend WithEvents btnDelDefinition As ButtonSpecAny

  Private Startup, Changed As Boolean
  Private CurrArrIdx As Integer
  Private strDec As String
  Private cmsParent As Object
End Class
