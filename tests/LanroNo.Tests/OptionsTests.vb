' The options (ribbon "Optionen"): the options-only dialog, its saved choices, the protocol log's buttons, the Insert-tab group and the optics read back by SetFormOptics.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Navigator
Imports ComponentFactory.Krypton.Toolkit
Imports Xunit

Public Class OptionsTests
    Private Const InsTabGroup As String = "obdelixRibbonGroup_cfbe5229f154434aa03a2bbea856ee31"

    Private Shared Function Setting(key As String) As String
        Return GetSetting("DranoNia", "WdFLAss", key, "")
    End Function

    ''' <summary>Clicks the arrow button (ArrowLeft/ArrowRight) beside an options combo box.</summary>
    Private Shared Sub Arrow(f As Form, combo As String, type As PaletteButtonSpecStyle)
        Dim c = Ctl(Of KryptonComboBox)(f, combo)
        c.Controls.OfType(Of Button)().ElementAt(c.ButtonSpecs.ToList().FindIndex(Function(s) s.Type = type)).PerformClick()
    End Sub

    <Fact>
    Public Sub OptionsFromRibbonShowOnlyTheirPageSaveChoicesAndSetInsertTabGroupOnClose()
        Dim host = PresetTests.StartClean()
        Try
            Dim pages As String() = Nothing, groupWhileOpen = False
            TestHost.WhenLoaded(Sub(f)
                                       pages = Ctl(Of KryptonNavigator)(f, "regMain").Pages.Where(Function(p) p.Visible).Select(Function(p) p.Name).ToArray()
                                       Ctl(Of CheckBox)(f, "cbDoProto").Checked = True
                                       Arrow(f, "clPaletteMode", PaletteButtonSpecStyle.ArrowRight)
                                       Arrow(f, "clTaskPal", PaletteButtonSpecStyle.ArrowLeft)
                                       Ctl(Of KryptonComboBox)(f, "clGradients").SelectedIndex = 2
                                       Arrow(f, "clGradients", PaletteButtonSpecStyle.ArrowRight)
                                       Ctl(Of KryptonColorButton)(f, "clrbtnTextboxes").SelectedColor = Drawing.Color.LightGreen
                                       Ctl(Of CheckBox)(f, "cbShowQuickInfos").Checked = False
                                       Ctl(Of CheckBox)(f, "cbShowInInsTab").Checked = False
                                       groupWhileOpen = host.Addins(0).Ribbon.Find(InsTabGroup).Visible
                                       TestHost.Click(f, "Schließen")
                                   End Sub)
            TestHost.ClickRibbon("rbtnOptions")

            Assert.Equal({"pgOptions"}, pages)
            ' Office 2010 defaults (palette 5, task panes 6, gradient 4, angle -135) moved by one step each.
            Assert.Equal({"1", "6", "5", "2", "-90", CStr(Drawing.Color.LightGreen.ToArgb()), "0", "0"},
                         {"DoProto", "PaletteMode", "TaskpanesPalette", "Gradient", "GradientAngle", "SelectTextColor", "ShowQuickInfos", "ShowInInsTab"}.Select(AddressOf Setting))
            Assert.True(groupWhileOpen)
            Assert.False(host.Addins(0).Ribbon.Find(InsTabGroup).Visible)
        Finally
            PresetTests.StopClean()
        End Try
    End Sub

    <Fact>
    Public Sub ProtocolLogIsCopiedToClipboardAndDeletedOnlyWhenConfirmed()
        PresetTests.StartClean()
        Try
            ' The start without licence file has written "! No LIC" lines to the log.
            Dim log = Path.Combine(Path.GetDirectoryName(PresetTests.DatFile), "ErrorLOG.txt")
            Dim content = File.ReadAllText(log)
            Dim clip = "", afterNo = False, afterYes = True, seen As New List(Of String)
            TestHost.WhenLoaded(Sub(f)
                                       Answer("OK", seen) : Ctl(Of Button)(f, "btnLOGClipboard").PerformClick()
                                       clip = Clipboard.GetText()
                                       Answer("No", seen) : Ctl(Of Button)(f, "btnLOGDelete").PerformClick()
                                       afterNo = File.Exists(log)
                                       Answer("Yes", seen) : Ctl(Of Button)(f, "btnLOGDelete").PerformClick()
                                       afterYes = File.Exists(log)
                                       Answer("OK", seen) : Ctl(Of Button)(f, "btnLOGClipboard").PerformClick()
                                       TestHost.Click(f, "Schließen")
                                   End Sub)
            TestHost.ClickRibbon("rbtnOptions")

            Assert.Contains("! No LIC", content)
            Assert.Equal(content, clip)
            Assert.True(afterNo)
            Assert.False(afterYes)
            ' Copy, two delete questions, and "LOG-Datei nicht gefunden" once the file is gone.
            Assert.Equal(4, seen.Count)
        Finally
            PresetTests.StopClean()
        End Try
    End Sub

    <Fact>
    Public Sub SavedOpticsAreReadBackBySetFormOptics()
        TestHost.ResetSettings()
        For Each s In {("PaletteMode", "7"), ("Gradient", "1"), ("GradientAngle", "-45"), ("TaskpanesPalette", "3")}
            SaveSetting("DranoNia", "WdFLAss", s.Item1, s.Item2)
        Next
        TestHost.Start()
        Try
            Dim manager As New KryptonManager(New Container())
            Dim pal = PaletteModeManager.ProfessionalSystem, style = PaletteColorStyle.Inherit, angle = 0F, panes = PaletteMode.ProfessionalSystem, optionsIndex = -2
            TestHost.WhenLoaded(Sub(f)
                                       pal = manager.GlobalPaletteMode
                                       style = Ctl(Of KryptonPanel)(f, "pnlMain").StateNormal.ColorStyle
                                       angle = Ctl(Of KryptonPanel)(f, "pnlMain").StateNormal.ColorAngle
                                       panes = Ctl(Of KryptonGroupBox)(f, "grpFalzmarke").PaletteMode
                                       optionsIndex = Ctl(Of KryptonComboBox)(f, "clPaletteMode").SelectedIndex
                                       TestHost.Click(f, "Abbrechen")
                                   End Sub)
            manager.GlobalPaletteMode = PaletteModeManager.ProfessionalSystem
            TestHost.ClickRibbon("rbtnRunAddIn")

            ' The options page was never loaded (its palette list has no selection), so SetFormOptics alone set these.
            Assert.Equal(-1, optionsIndex)
            Assert.Equal(PaletteModeManager.Office2010Black, pal)
            Assert.Equal(PaletteColorStyle.GlassBottom, style)
            Assert.Equal(-45, angle)
            Assert.Equal(PaletteMode.Office2007Silver, panes)
        Finally
            PresetTests.StopClean()
        End Try
    End Sub
End Class
