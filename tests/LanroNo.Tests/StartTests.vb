' The add-in's start in the Word stand-in: licence dialog, ribbon after OnRibbonBeforeLoad, menu, Insert-tab group.
Imports System.Xml.Linq
Imports Microsoft.Office.Core
Imports Xunit

Public Class StartTests
    Private Const InsTabGroup As String = "obdelixRibbonGroup_cfbe5229f154434aa03a2bbea856ee31"

    <Fact>
    Public Sub StartWithoutLicenceFileShowsLicenceDialogAndShutdownClosesIt()
        TestHost.ResetSettings()
        TestHost.Start()
        Try
            ' Only licence status -1 (no licence file) shows the dialog at start.
            Assert.IsType(Of LanroNo.frmLicense)(TestHost.LicenseDialog)
            Assert.False(TestHost.LicenseDialog.Visible)
        Finally
            TestHost.Shutdown()
        End Try
        Assert.True(TestHost.LicenseDialog.IsDisposed)
    End Sub

    <Fact>
    Public Sub RibbonIdsMoveToOBVATOPrefixAndShowTabGroupAndButtons()
        TestHost.ResetSettings()
        Dim host = TestHost.Start()
        Try
            Dim root = XElement.Parse(host.Addins(0).CustomUI)
            Assert.Equal("DranoNiaAddIns", root.GetNamespaceOfPrefix("OBVATO")?.NamespaceName)
            Assert.Null(root.GetNamespaceOfPrefix("shared"))
            Assert.Equal({"OBVATO:DranoNia", "OBVATO:obdelixRibbonGroupFLAss"}, root.Descendants().Select(Function(e) CStr(e.Attribute("idQ"))).Where(Function(q) q IsNot Nothing))

            Dim ribbon = host.Addins(0).Ribbon
            Assert.Equal("DranoNia", ribbon.Find("DranoNia").Label)
            Dim group = ribbon.Find("obdelixRibbonGroupFLAss")
            Assert.Equal("Falz && Lochmarken-Assistent", group.Label)
            Assert.True(group.Visible)
            Assert.Equal({"Marke(n) bearbeiten", "Alle Marken entfernen", "Falz-/Lochmarke einfügen...", "Info", "Hilfe", "Optionen"},
                         group.All.Where(Function(i) i.Kind = "button").Select(Function(i) i.Label))
            Dim insert = ribbon.Tabs.Single(Function(t) t.IdMso = "TabInsert")
            Assert.Equal("F&&L-Assistent", insert.Items.Single().Label)
            Assert.Equal(InsTabGroup, insert.Items.Single().Id)
        Finally
            TestHost.Shutdown()
        End Try
    End Sub

    <Theory>
    <InlineData(11, True)>
    <InlineData(14, False)>
    Public Sub MenuShowsDranoNiaPopupUpToVersion12(version As Integer, visible As Boolean)
        TestHost.ResetSettings()
        Dim host = TestHost.Start(version)
        Try
            Assert.Equal(version >= 12, host.Addins(0).Ribbon IsNot Nothing)
            Dim popup = host.Application.CommandBars("Menu Bar").Controls.OfType(Of CommandBarPopup)().Single(Function(c) c.Caption = "DranoNia")
            Assert.Equal(visible, popup.Visible)
            Dim flAss = Assert.IsType(Of CommandBarPopup)(Assert.Single(popup.Controls))
            Assert.Equal("Falz && Lochmarken-Assistent", flAss.Caption)
            Assert.Equal({"Marke(n) bearbeiten", "Alle Marken löschen", "Falz-/Lochmarke einfügen..."},
                         flAss.Controls.OfType(Of CommandBarButton)().Select(Function(b) b.Caption))
        Finally
            TestHost.Shutdown()
        End Try
    End Sub

    <Theory>
    <InlineData("0", False)>
    <InlineData(Nothing, True)>
    Public Sub ShowInInsTabSettingDecidesInsertTabGroup(setting As String, visible As Boolean)
        TestHost.ResetSettings()
        If setting IsNot Nothing Then SaveSetting("DranoNia", "WdFLAss", "ShowInInsTab", setting)
        Dim host = TestHost.Start()
        Try
            Assert.Equal(visible, host.Addins(0).Ribbon.Find(InsTabGroup).Visible)
            Assert.True(host.Addins(0).Ribbon.Find("obdelixRibbonGroupFLAss").Visible)
        Finally
            TestHost.Shutdown()
            TestHost.ResetSettings()
        End Try
    End Sub
End Class
