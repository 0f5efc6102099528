' The presets of frmFLAss (STPFLAss.dat): defaults, select, new, copy, rename, save, delete, the data file's records and the close prompt.
Imports System.IO
Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports Xunit

Public Class PresetTests
    Private Const RecLen As Integer = 198
    Private Shared ReadOnly Defaults As String() = {"Falzmarke A4/C6-Umschlag", "Lochmarke A4/Hochformat"}

    ''' <summary>The add-in's data file in its AppData folder.</summary>
    Friend Shared ReadOnly Property DatFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DranoNia", "Word Falz & Lochmarken-Assistent", "STPFLAss.dat")
        End Get
    End Property

    ''' <summary>The data file's 198-byte records (tFLDefs).</summary>
    Private Shared Function Records() As Byte()()
        Dim b = File.ReadAllBytes(DatFile)
        Return Enumerable.Range(0, b.Length \ RecLen).Select(Function(i) b.Skip(i * RecLen).Take(RecLen).ToArray()).ToArray()
    End Function

    Private Shared Function Name(r As Byte()) As String
        Return Text.Encoding.ASCII.GetString(r, 0, 50).TrimEnd()
    End Function

    ''' <summary>A Single field of a record: FMOben 54, FMLinks 58, FMLen 62, LMOben 78, LMLinks 82, LMLen 86.</summary>
    Private Shared Function Sng(r As Byte(), offset As Integer) As Single
        Return BitConverter.ToSingle(r, offset)
    End Function

    ''' <summary>Settings and data file reset, then Word started with the add-in.</summary>
    Friend Shared Function StartClean() As Word.AddinHost
        TestHost.ResetSettings()
        If File.Exists(DatFile) Then File.Delete(DatFile)
        Return TestHost.Start()
    End Function

    Friend Shared Sub StopClean()
        TestHost.Shutdown()
        TestHost.ResetSettings()
        If File.Exists(DatFile) Then File.Delete(DatFile)
    End Sub

    ''' <summary>Answers the next InpBoxEx with this name (OK), or cancels it for Nothing.</summary>
    Private Shared Sub Enter(text As String)
        TestHost.WhenShown(Of LanroNo.frmInpBoxEx)(Sub(d)
                                                       If text Is Nothing Then Ctl(Of Button)(d, "btnCancel").PerformClick() : Return
                                                       Ctl(Of KryptonTextBox)(d, "txtInput").Text = text
                                                       Ctl(Of Button)(d, "btnOK").PerformClick()
                                                   End Sub)
    End Sub

    Private Shared Function Defs(f As Form) As KryptonComboBox
        Return Ctl(Of KryptonComboBox)(f, "clDefinitions")
    End Function

    Private Shared Function Listed(f As Form) As String()
        Return Defs(f).Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function

    ''' <summary>Clicks a button beside the preset list: 0 add (opens its menu), 1 rename, 2 save, 3 delete.</summary>
    Private Shared Sub Press(f As Form, i As Integer)
        Defs(f).Controls.OfType(Of Button)().ElementAt(i).PerformClick()
    End Sub

    ''' <summary>
    ''' Opens the add button's menu and clicks its item: 0 "Neue, leere Definition", 1 "Kopie von '...'". A click
    ''' raises the menu's ItemClicked (Mono's PerformClick does not), so the click is OnItemClicked.
    ''' </summary>
    Private Shared Sub AddMenu(f As Form, item As Integer)
        Press(f, 0)
        Dim menu = Defs(f).ButtonSpecs(0).ContextMenuStrip
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(menu, {New ToolStripItemClickedEventArgs(menu.Items(item))})
    End Sub

    Private Shared Function Field(f As Form, box As String) As KryptonTextBox
        Return Ctl(Of KryptonTextBox)(f, box)
    End Function

    <Fact>
    Public Sub PresetsAreSelectedCreatedCopiedRenamedSavedAndDeletedInDataFile()
        StartClean()
        Try
            Dim first As String() = Nothing, kept As String() = Nothing, last As String() = Nothing, lmOben = "", fmOn = True, prompts As New List(Of String)
            WhenLoaded(Sub(f)
                           first = Listed(f)
                           Defs(f).SelectedIndex = 1
                           lmOben = Field(f, "txtLMOben").Text
                           fmOn = Ctl(Of CheckBox)(f, "cbFM").Checked
                           Enter("Lochmarke A5") : AddMenu(f, 1)
                           Field(f, "txtLMOben").Text = "10.5"
                           Press(f, 2)
                           Enter("Lochmarke A5 quer") : Press(f, 1)
                           Defs(f).SelectedIndex = 0
                           ' Escape and the window's close keep the preset, as Abbrechen does.
                           WhenShown(Of LanroNo.frmMsgBoxEx)(Sub(d) GetType(Form).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, {Keys.Escape})) : Press(f, 3)
                           WhenShown(Of LanroNo.frmMsgBoxEx)(Sub(d) d.Close()) : Press(f, 3)
                           kept = Listed(f)
                           Answer("Löschen", prompts) : Press(f, 3)
                           Enter("Leer") : AddMenu(f, 0)
                           last = Listed(f)
                           Answer("Speichern", prompts)
                           TestHost.Click(f, "Abbrechen")
                       End Sub)
            ClickRibbon("rbtnRunAddIn")

            Assert.Equal(Defaults, first)
            Assert.Equal("14.85", lmOben)
            Assert.False(fmOn)
            Assert.Equal({Defaults(0), Defaults(1), "Lochmarke A5 quer"}, kept)
            Assert.Equal({"Definition 'Falzmarke A4/C6-Umschlag' wirklich löschen?", "Einstellungen 'Leer' wurden geändert - Änderungen speichern?"}, prompts)
            Assert.Equal({"Lochmarke A4/Hochformat", "Lochmarke A5 quer", "Leer"}, last)
            ' Copy, rename, save and delete rewrite the file; the new, empty preset is written by the close prompt's Speichern.
            Dim recs = Records()
            Assert.Equal({"Lochmarke A4/Hochformat", "Lochmarke A5 quer", "Leer"}, recs.Select(AddressOf Name))
            Assert.Equal({14.85F, 10.5F, 0F}, recs.Select(Function(r) Sng(r, 78)))
        Finally
            StopClean()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutDataFileTheTwoDefaultsAreShownAndNothingIsWritten()
        StartClean()
        Try
            Dim fm As String() = Nothing
            WhenLoaded(Sub(f)
                           fm = {"txtFMOben", "txtFMLinks", "txtFMLen"}.Select(Function(b) Field(f, b).Text).ToArray()
                           TestHost.Click(f, "Abbrechen")
                       End Sub)
            ClickRibbon("rbtnRunAddIn")
            Assert.Equal({"10.50", "0.50", "1.00"}, fm)
            Assert.False(File.Exists(DatFile))
        Finally
            StopClean()
        End Try
    End Sub

    <Fact>
    Public Sub RecordsAreReadUpToTheLastWholeOneAndSavedBackWithoutTheRest()
        StartClean()
        Try
            ' Two records written as tFLDefs (name, flags, Singles, Integers, reserved) plus a stray partial record.
            Dim data As New MemoryStream()
            Using w As New BinaryWriter(data)
                For Each p In {("Eigene Falz", 9.5F), ("Eigene Loch", 13.25F)}
                    w.Write(Text.Encoding.ASCII.GetBytes(p.Item1.PadRight(50)))
                    w.Write(CShort(-1)) : w.Write(CShort(0))
                    w.Write(p.Item2) : w.Write(0.75F) : w.Write(2.0F) : w.Write(2) : w.Write(4)
                    w.Write(CShort(0)) : w.Write(CShort(-1))
                    w.Write(p.Item2 + 1) : w.Write(0.25F) : w.Write(1.5F) : w.Write(3) : w.Write(1)
                    w.Write(New Byte(99) {})
                Next
                w.Write(New Byte(9) {})
            End Using
            Directory.CreateDirectory(Path.GetDirectoryName(DatFile))
            File.WriteAllBytes(DatFile, data.ToArray())
            Dim before = Records()

            Dim names As String() = Nothing, shown As String() = Nothing
            WhenLoaded(Sub(f)
                           names = Listed(f)
                           Defs(f).SelectedIndex = 1
                           shown = {"txtFMOben", "txtFMLinks", "txtFMLen", "txtLMOben", "txtLMLinks", "txtLMLen"}.Select(Function(b) Field(f, b).Text) _
                                   .Concat({"clFMArt", "clFMDicke", "clLMArt", "clLMDicke"}.Select(Function(c) CStr(Ctl(Of KryptonComboBox)(f, c).SelectedIndex))) _
                                   .Concat({"cbFM", "cbLM"}.Select(Function(c) CStr(Ctl(Of CheckBox)(f, c).Checked))).ToArray()
                           Press(f, 2)
                           TestHost.Click(f, "Abbrechen")
                       End Sub)
            ClickRibbon("rbtnRunAddIn")

            Assert.Equal({"Eigene Falz", "Eigene Loch"}, names)
            Assert.Equal({"13.25", "0.75", "2.00", "14.25", "0.25", "1.50", "2", "4", "3", "1", "True", "False"}, shown)
            ' Saving the unchanged preset writes both records back as read, without the stray bytes.
            Assert.Equal(2 * RecLen, CInt(New FileInfo(DatFile).Length))
            Assert.Equal(before, Records())
        Finally
            StopClean()
        End Try
    End Sub

    ''' <summary>Closing with a changed preset asks Speichern (saved, closed), Verwerfen (not saved, closed) or Abbrechen (stays open).</summary>
    <Theory>
    <InlineData("Speichern", 12.5F, False)>
    <InlineData("Verwerfen", 10.5F, False)>
    <InlineData("Abbrechen", 10.5F, True)>
    Public Sub ClosePromptAnswers(answer As String, fmOben As Single, staysOpen As Boolean)
        StartClean()
        Try
            Dim prompts As New List(Of String), openAfter = False
            WhenLoaded(Sub(f)
                           Press(f, 2)
                           Field(f, "txtFMOben").Text = "12.5"
                           TestHost.Answer(answer, prompts)
                           TestHost.Click(f, "Abbrechen")
                           ' Still shown on the dialog's next turn: closed then with Verwerfen.
                           TestHost.WhenShown(Of LanroNo.frmFLAss)(Sub(g)
                                                                       openAfter = True
                                                                       TestHost.Answer("Verwerfen", prompts)
                                                                       TestHost.Click(g, "Abbrechen")
                                                                   End Sub)
                       End Sub)
            ClickRibbon("rbtnRunAddIn")

            Assert.Equal("Einstellungen 'Falzmarke A4/C6-Umschlag' wurden geändert - Änderungen speichern?", prompts(0))
            Assert.Equal(staysOpen, openAfter)
            Assert.Equal(fmOben, Sng(Records()(0), 54))
        Finally
            StopClean()
        End Try
    End Sub
End Class
