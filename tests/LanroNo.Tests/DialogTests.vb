' Info, Help, licence dialog (from the main dialog), page setup, printer and paper size, "<< Eintragen" and the switch to another add-in.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

Public Class DialogTests
    Private Const Manual As String = "Dokumentation DranoNia Falz & Lochmarken-Assistent für Word.pdf"
    Private Const Hint As String = "Sie finden eine Kurz-Anleitung zu diesem Add-In im Start-Menü unter 'Programme-DranoNia'..."
    Private Shared ReadOnly failures As New List(Of String)

#Region "Jobs"

    <Fact>
    Public Sub InfoFromRibbonAndFromDialogShowsInfoForm()
        Dim titles As New List(Of String)
        Run(Sub()
                TestHost.WhenShown(Of LanroNo.frmKTKInfo)(Sub(i)
                                                              titles.Add(i.Text)
                                                              TestHost.Click(i, "Schließen")
                                                          End Sub)
                ClickRibbon("rbtnInfo")
                InDialog(Sub(m)
                             TestHost.WhenShown(Of LanroNo.frmKTKInfo)(Sub(i)
                                                                           titles.Add(i.Text)
                                                                           TestHost.Click(i, "Schließen")
                                                                       End Sub)
                             TestHost.Click(m, "Info")
                         End Sub)
            End Sub)
        Assert.Equal(2, titles.Count)
        Assert.All(titles, Sub(t) Assert.StartsWith("DranoNia Falz & Lochmarken-Assistent v6.00", t))
    End Sub

    <Fact>
    Public Sub HelpFromRibbonAndFromDialogWithoutManualShowsHint()
        Dim messages As New List(Of String)
        Run(Sub()
                Answer("OK", messages)
                ClickRibbon("rbtnHelp")
                InDialog(Sub(m)
                             Answer("OK", messages)
                             TestHost.Click(m, "Hilfe")
                         End Sub)
            End Sub)
        Assert.Equal({Hint, Hint}, messages)
    End Sub

    <Fact>
    Public Sub LicenceButtonOfDialogShowsLicenceDialog()
        Dim shown As Form = Nothing, state As String = ""
        Run(Sub()
                InDialog(Sub(m)
                             TestHost.WhenShown(Of LanroNo.frmLicense)(Sub(l)
                                                                           shown = l
                                                                           state = Find(l, "lblLicense").Text
                                                                           TestHost.Click(l, "Abbrechen")
                                                                       End Sub)
                             TestHost.Click(m, "Lizenz")
                         End Sub)
            End Sub)
        ' The session's licence form (the one of the start) in its state without licence.
        Assert.Same(TestHost.LicenseDialog, shown)
        Assert.Equal("Installation", state)
    End Sub

    <Fact>
    Public Sub PageSetupOnHintPageOpensHostsPageSetupDialog()
        Dim title As String = Nothing
        Run(Sub()
                InDialog(Sub(m)
                             Find(m, "regMain").SelectedPage = Find(m, "pgHint")
                             TestHost.WhenShown(Of Form)(Sub(d)
                                                             title = d.Text
                                                             TestHost.Click(d, "Abbrechen")
                                                         End Sub, Function(f) f.Text.StartsWith("wdDialogFilePageSetup"))
                             TestHost.Click(m, "Seite einrichten")
                         End Sub)
            End Sub)
        Assert.Equal("wdDialogFilePageSetup (Tab 3)", title)
    End Sub

    <Fact>
    Public Sub PrinterAndPaperSizeShowsDocumentSizeOnActivePrinter()
        Dim label As String = "", selected As String = "", enabled As New List(Of Boolean)
        Run(Sub()
                TestHost.Host.Application.ActivePrinter = "Testdrucker on Ne01:"
                InDialog(Sub(m)
                             ' No printer is installed here, so the paper list is laid as clPrinters lists a printer's sizes.
                             Papers(m, "Letter (21.6*27.9)", "A4 (21.0*29.7)", "A5 (14.8*21.0)")
                             CType(Find(m, "obPrinterPaperSize"), RadioButton).PerformClick()
                             label = Find(m, "lblActDocInfos").Text
                             selected = Find(m, "clPapersize").Text
                             enabled.Add(Find(m, "clPrinters").Enabled)
                             CType(Find(m, "obActDoc"), RadioButton).PerformClick()
                             enabled.Add(Find(m, "clPapersize").Enabled)
                             ' A printer without paper sizes: the lists are enabled all the same, so another printer can be chosen.
                             Papers(m)
                             CType(Find(m, "obPrinterPaperSize"), RadioButton).PerformClick()
                             enabled.Add(Find(m, "clPrinters").Enabled)
                         End Sub)
            End Sub)
        Assert.Equal(InCulture("A4 (21.0*29.7)") & " " & vbCrLf & "auf Drucker: Testdrucker", label)
        Assert.Equal(InCulture("A4 (21.0*29.7)"), selected)
        Assert.Equal({True, False, True}, enabled)
    End Sub

    <Fact>
    Public Sub EintragenFillsValuesFromEnvelopeAndPage()
        Dim values As String() = Nothing
        Run(Sub()
                InDialog(Sub(m)
                             Find(m, "clUmschlag").SelectedIndex = 1
                             TestHost.Click(m, "<< Eintragen")
                             values = {Find(m, "txtFMOben").Text, Find(m, "txtLMOben").Text}
                             Answer("Verwerfen", New List(Of String))
                         End Sub)
            End Sub)
        ' A5 envelope: fold at 11 cm; punch mark at half the A4 page's height.
        Assert.Equal({Format(11, "0.00"), Format(14.85, "0.00")}, values)
    End Sub

    <Fact>
    Public Sub SwitchToAddInThatIsNotLoadedShowsNotFound()
        Dim messages As New List(Of String)
        Run(Sub()
                InDialog(Sub(m)
                             Answer("Zurück zu Word", messages)
                             SwitchMenu(m, 0)
                         End Sub, close:=False)
            End Sub)
        Assert.Equal({"Das Add-In 'DranoNia Publishing · Adressfenster-Assistent' wurde nicht gefunden - möchten Sie weitere Informationen dazu anzeigen und es ggf. herunterladen und installieren?"}, messages)
    End Sub

#End Region

#Region "Rules"

    <Fact>
    Public Sub HelpOpensManualOfDokuSettingElseHklmElseBesideAddInElseHint()
        ' With no program here to open documents, runURL reports the path it was given: that is the manual it opens.
        ' The add-in looks beside My.Application.Info.DirectoryPath: the entry program's folder, or the add-in's own where there is none (Word).
        Dim folder As String = Path.GetDirectoryName(If(Assembly.GetEntryAssembly(), GetType(LanroNo.AddinModule).Assembly).Location)
        Dim doku As String = Path.GetTempFileName()
        Dim hklm As String = Path.GetTempFileName()
        Dim hadHklm As Boolean = Registry.LocalMachine.OpenSubKey("Software\DranoNia") IsNot Nothing
        Dim messages As New List(Of String)
        Try
            Run(Sub()
                    Dim help = Sub()
                                   Answer("OK", messages)
                                   ClickRibbon("rbtnHelp")
                               End Sub
                    help()                                                ' nothing: hint
                    File.WriteAllText(Path.Combine(folder, Manual), "")
                    help()                                                ' beside the add-in
                    Registry.SetValue("HKEY_LOCAL_MACHINE\Software\DranoNia\WdFLAss", "Doku", hklm)
                    help()                                                ' HKLM before beside
                    SaveSetting("DranoNia", "WdFLAss", "Doku", doku)
                    help()                                                ' HKCU setting first
                    SaveSetting("DranoNia", "WdFLAss", "Doku", doku & ".fehlt")
                    help()                                                ' a missing file: beside the add-in
                End Sub)
        Finally
            File.Delete(Path.Combine(folder, Manual))
            If Not hadHklm Then Registry.LocalMachine.DeleteSubKeyTree("Software\DranoNia", False)
            File.Delete(doku)
            File.Delete(hklm)
        End Try
        Dim opened = Function(p As String) "Fehler beim Aufruf von '" & p & "':"
        Assert.Equal(5, messages.Count)
        Assert.Equal(Hint, messages(0))
        Assert.StartsWith(opened(folder & "\" & Manual), messages(1))
        Assert.StartsWith(opened(hklm), messages(2))
        Assert.StartsWith(opened(doku), messages(3))
        Assert.StartsWith(opened(folder & "\" & Manual), messages(4))
    End Sub

    <Fact>
    Public Sub ReadingLicenceFileWithoutLicenceEngineIsRefused()
        Dim lic As String = Path.GetTempFileName() & ".lic"
        Dim installed As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DranoNia", "Word Falz & Lochmarken-Assistent", "obvato word-flass.lic")
        Dim state As String = "", stillShown As Boolean = True
        File.WriteAllText(lic, "keine Lizenz")
        Try
            Run(Sub()
                    InDialog(Sub(m)
                                 TestHost.WhenShown(Of LanroNo.frmLicense)(Sub(l)
                                                                               TestHost.WhenShown(Of Form)(Sub(d)
                                                                                            All(d).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = lic
                                                                                            TestHost.Click(d, "Open")
                                                                                        End Sub, Function(f) f.Text = "Speicherort der Lizenzdatei lokalisieren:")
                                                                               TestHost.Click(l, "Lizenz-Datei einlesen")
                                                                               stillShown = l.Visible
                                                                               state = Find(l, "lblLicense").Text
                                                                               If l.Visible Then TestHost.Click(l, "Abbrechen")
                                                                           End Sub)
                                 TestHost.Click(m, "Lizenz")
                             End Sub)
                End Sub)
        Finally
            ' The refused file stays where the import copied it, and the import counted the seats against no licence.
            File.Delete(installed)
            File.Delete(lic)
            LanroNo.frmLicense.m_TooFewLICs = False
        End Try
        Assert.False(stillShown)
        Assert.Equal("Installation", state)
    End Sub

    <Fact>
    Public Sub LicenceDialogFlagsSwitchLanguage()
        Dim texts As New List(Of String)
        Run(Sub()
                InDialog(Sub(m)
                             TestHost.WhenShown(Of LanroNo.frmLicense)(Sub(l)
                                                                           For Each flag In {"imgFlag_1", "imgFlag_0"}
                                                                               Dim pic As Control = Find(l, flag)
                                                                               Assert.True(pic.Visible, flag)
                                                                               GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pic, {EventArgs.Empty})
                                                                               texts.Add(Find(l, "lblRegTxt").Text & "|" & Find(l, "btnDone").Text & "|" & GetSetting("DranoNia", "WdFLAss", "CurrLang"))
                                                                           Next
                                                                           TestHost.Click(l, "Abbrechen")
                                                                       End Sub)
                             TestHost.Click(m, "Lizenz")
                         End Sub)
            End Sub)
        Assert.Equal({"Notes on further steps:|Cancel|1", "Hinweis zum weiteren Vorgehen:|Abbrechen|0"}, texts)
    End Sub

    <Fact>
    Public Sub LicenceDialogOffersOrderOnlyWithOrderSettingAndOpensOrderDocument()
        Dim offered As New List(Of Boolean), messages As New List(Of String)
        Run(Sub()
                InDialog(Sub(m)
                             Dim licence = Sub(act As Action(Of Form))
                                               TestHost.WhenShown(Of LanroNo.frmLicense)(Sub(l)
                                                                                             offered.Add(Find(l, "btnOrder").Visible)
                                                                                             act(l)
                                                                                             TestHost.Click(l, "Abbrechen")
                                                                                         End Sub)
                                               TestHost.Click(m, "Lizenz")
                                           End Sub
                             licence(Sub(l)
                                     End Sub)
                             SaveSetting("DranoNia", "WdFLAss", "BestellURL", "http://www.shop.example/bestellung")
                             licence(Sub(l)
                                     End Sub)
                             DeleteSetting("DranoNia", "WdFLAss", "BestellURL")
                             SaveSetting("DranoNia", "WdFLAss", "BestellDOC", "/fehlt/Bestellformular.pdf")
                             licence(Sub(l)
                                         ' No program here opens the order form: the code offers the online shop, which the test declines.
                                         Answer("Cancel", messages)
                                         TestHost.Click(l, "Vollversion bestellen")
                                     End Sub)
                         End Sub)
            End Sub)
        Assert.Equal({False, True, True}, offered)
        Assert.Single(messages)
        Assert.StartsWith("Das Bestellformular (PDF) kann auf diesem System nicht angezeigt werden", messages(0))
    End Sub

    <Fact>
    Public Sub EintragenTakesFoldFromEnvelopeAndPunchFromDocumentOrPaperHeight()
        Dim values As New List(Of String)
        Run(Sub()
                TestHost.Host.Application.ActiveDocument.PageSetup.PageHeight = TestHost.Host.Application.CentimetersToPoints(21)
                InDialog(Sub(m)
                             Dim eintragen = Sub(envelope As Integer)
                                                 Find(m, "clUmschlag").SelectedIndex = envelope
                                                 TestHost.Click(m, "<< Eintragen")
                                                 values.Add(Find(m, "txtFMOben").Text & "|" & Find(m, "txtLMOben").Text)
                                             End Sub
                             eintragen(0)                                  ' C6, document 21 cm high
                             eintragen(1)                                  ' A5
                             eintragen(2)                                  ' A6
                             Papers(m, "A4 (21.0*29.7)", "A3 (29.7*42.0)")
                             CType(Find(m, "obPrinterPaperSize"), RadioButton).PerformClick()
                             Find(m, "clPapersize").SelectedIndex = 1
                             eintragen(0)                                  ' C6, A3 paper
                             Answer("Verwerfen", New List(Of String))
                         End Sub)
            End Sub)
        Dim v = Function(fm As Double, lm As Double) Format(fm, "0.00") & "|" & Format(lm, "0.00")
        Assert.Equal({v(10.5, 10.5), v(11, 10.5), v(10.5, 10.5), v(10.5, 21)}, values)
    End Sub

    <Fact>
    Public Sub SwitchCallsTheConnectedAddInOfThatNameElseShowsNotFound()
        Dim addins As String = "Software\Microsoft\Office\Word\Addins\"
        Dim messages As New List(Of String)
        OtherAddin.Runs = 0
        ' Another DranoNia add-in as Word lists it: one connected, one registered whose class is not there.
        Registry.SetValue("HKEY_CURRENT_USER\" & addins & "LanroNo.Tests.OtherAddin", "FriendlyName", "DranoNia Publishing · Adressfenster-Assistent")
        Registry.SetValue("HKEY_CURRENT_USER\" & addins & "LanroNo.Tests.OtherAddin", "LoadBehavior", 3)
        Registry.SetValue("HKEY_CURRENT_USER\" & addins & "DranoNia.Musterbrief", "FriendlyName", "DranoNia Publishing · Musterbrief-Assistent")
        Registry.SetValue("HKEY_CURRENT_USER\" & addins & "DranoNia.Musterbrief", "LoadBehavior", 3)
        Try
            Run(Sub()
                    InDialog(Sub(m) SwitchMenu(m, 0), close:=False)
                    InDialog(Sub(m)
                                 Answer("Zurück zu Word", messages)
                                 SwitchMenu(m, 1)
                             End Sub, close:=False)
                End Sub)
        Finally
            Registry.CurrentUser.DeleteSubKey(addins & "LanroNo.Tests.OtherAddin", False)
            Registry.CurrentUser.DeleteSubKey(addins & "DranoNia.Musterbrief", False)
        End Try
        Assert.Equal(1, OtherAddin.Runs)
        Assert.Single(messages)
        Assert.StartsWith("Das Add-In 'DranoNia Publishing · Musterbrief-Assistent' wurde nicht gefunden", messages(0))
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>Starts the add-in with no settings, runs the test's steps and shuts down; fails on any form the steps could not answer.</summary>
    Private Shared Sub Run(steps As Action)
        failures.Clear()
        TestHost.ResetSettings()
        TestHost.Start()
        Try
            steps()
        Finally
            TestHost.Shutdown()
        End Try
        Assert.Empty(failures)
    End Sub

    ''' <summary>Opens the main dialog by the ribbon's Insert button, acts in it and (close) leaves it with its own button.</summary>
    Private Shared Sub InDialog(act As Action(Of Form), Optional close As Boolean = True)
        TestHost.WhenShown(Of LanroNo.frmFLAss)(Sub(m)
                                                    act(m)
                                                    If close AndAlso m.Visible Then TestHost.Click(m, Find(m, "btnDone").Text)
                                                    If m.Visible Then
                                                        failures.Add("The main dialog stayed open.")
                                                        m.Hide()
                                                    End If
                                                End Sub)
        ClickRibbon("rbtnRunAddIn")
    End Sub

    ''' <summary>"Weitere Brieffunktionen", then the menu item with that index.</summary>
    Private Shared Sub SwitchMenu(m As Form, index As Integer)
        CType(All(m).First(Function(c) TypeOf c Is Button AndAlso c.Visible AndAlso c.Text.StartsWith("Weitere Brieffunktionen")), Button).PerformClick()
        Dim menu As ContextMenuStrip = m.GetType().GetProperty("cmsSwitchAddIn", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m)
        ' A click on an item raises the menu's ItemClicked (PerformClick raises only the item's Click).
        menu.GetType().GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu, {New ToolStripItemClickedEventArgs(menu.Items(index))})
    End Sub

    ''' <summary>Lays a printer's paper list into clPapersize in the form clPrinters gives it ("A4 (21,0*29,7)" in the current culture).</summary>
    Private Shared Sub Papers(m As Form, ParamArray sizes As String())
        Dim list As Object = Find(m, "clPapersize")
        list.Items.Clear()
        For Each s In sizes
            list.Items.Add(InCulture(s))
        Next
    End Sub

    Private Shared Function InCulture(size As String) As String
        Return size.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    End Function

    Private Shared Function Find(f As Control, name As String) As Object
        Return f.Controls.Find(name, True).First()
    End Function

#End Region
End Class

''' <summary>Another DranoNia add-in as Word connects it: switching to it calls its OBVATORunAddIn, which is counted.</summary>
<ComVisible(True), ProgId("LanroNo.Tests.OtherAddin")>
Public Class OtherAddin
    Implements Extensibility.IDTExtensibility2
    Public Shared Runs As Integer

    Public Sub OBVATORunAddIn()
        Runs += 1
    End Sub

    Public Sub OnConnection(Application As Object, ConnectMode As Extensibility.ext_ConnectMode, AddInInst As Object, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnConnection
        CType(AddInInst, Microsoft.Office.Core.COMAddIn).Object = Me
    End Sub

    Public Sub OnDisconnection(RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub
End Class
