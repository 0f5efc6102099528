' The marks' jobs: insert (frmFLAss "Einfügen"), edit and remove, their checks and rules, and the Dicke lists' saved index.
Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports Microsoft.Office.Core
Imports Word
Imports Xunit

Public Class MarkTests
    Private Const Cm As Double = 72 / 2.54

    Private Shared Function Header() As Shapes
        Return TestHost.Host.Application.ActiveDocument.Sections(1).Headers(WdHeaderFooterIndex.wdHeaderFooterFirstPage).Shapes
    End Function

    Private Shared Function Names() As String()
        Return Header().Cast(Of Shape)().Select(Function(s) s.Name).ToArray()
    End Function

    Private Shared Sub AddShape(name As String)
        Header().AddLine(1, 2, 3, 4).Name = name
    End Sub

    Private Shared Function Mark(name As String) As Shape
        Return Header().Cast(Of Shape)().Single(Function(s) s.Name = name)
    End Function

    ''' <summary>The line's begin and end points are these cm values in points.</summary>
    Private Shared Sub AssertCm(s As Shape, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Assert.Equal({x1 * Cm, y1 * Cm, x2 * Cm, y2 * Cm}, {s.BeginX, s.BeginY, s.EndX, s.EndY}.Select(Function(v) CDbl(v)), New Tolerance())
    End Sub

    ''' <summary>Fills a mark's group of the dialog: ticked, cm values as text, Art and Dicke index, vertical.</summary>
    Private Shared Sub SetMark(f As Form, m As String, oben As String, links As String, len As String, art As Integer, dicke As Integer, vert As Boolean)
        Ctl(Of CheckBox)(f, "cb" & m).Checked = True
        Ctl(Of CheckBox)(f, "cb" & m & "Vert").Checked = vert
        Ctl(Of KryptonTextBox)(f, "txt" & m & "Oben").Text = oben
        Ctl(Of KryptonTextBox)(f, "txt" & m & "Links").Text = links
        Ctl(Of KryptonTextBox)(f, "txt" & m & "Len").Text = len
        Ctl(Of KryptonComboBox)(f, "cl" & m & "Art").SelectedIndex = art
        Ctl(Of KryptonComboBox)(f, "cl" & m & "Dicke").SelectedIndex = dicke
    End Sub

    <Fact>
    Public Sub InsertFromRibbonReplacesMarksWithTickedLinesInFirstPageHeader()
        TestHost.ResetSettings()
        Dim host = TestHost.Start()
        Try
            AddShape("Falzmarke") : AddShape("Lochmarke") : AddShape("Logo")
            Dim page = "", counts As Integer() = Nothing, visibleAfter = True
            WhenLoaded(Sub(f)
                                                        page = Ctl(Of ComponentFactory.Krypton.Navigator.KryptonNavigator)(f, "regMain").SelectedPage.Name
                                                        counts = {"clDefinitions", "clPrinters", "clFMArt", "clFMDicke", "clLMArt", "clLMDicke"}.Select(Function(n) Ctl(Of KryptonComboBox)(f, n).Items.Count).ToArray()
                                                        SetMark(f, "FM", CStr(10.5), CStr(0.5), CStr(1.5), 1, 3, False)
                                                        SetMark(f, "LM", CStr(14.85), CStr(0.7), CStr(2), 3, 4, True)
                                                        TestHost.Click(f, " Einfügen")
                                                        visibleAfter = f.Visible
                                                    End Sub)
            host.Addins(0).Ribbon.Click(host.Addins(0).Ribbon.Find("rbtnRunAddIn"))

            Assert.Equal("pgMain", page)
            Assert.True(counts(0) > 0)
            Assert.Equal({Drawing.Printing.PrinterSettings.InstalledPrinters.Count, 7, 9, 7, 9}, counts.Skip(1))
            Assert.False(visibleAfter)
            Assert.Equal({"Logo", "Falzmarke", "Lochmarke"}, Names())
            Dim fm = Mark("Falzmarke"), lm = Mark("Lochmarke")
            AssertCm(fm, 0.5, 10.5, 2, 10.5)
            AssertCm(lm, 0.7, 14.85, 0.7, 16.85)
            Assert.Equal({1.0F, 1.5F}, {fm.Line.Weight, lm.Line.Weight})
            Assert.Equal({MsoLineDashStyle.msoLineRoundDot, MsoLineDashStyle.msoLineLongDash}, {fm.Line.DashStyle, lm.Line.DashStyle})
            For Each s In {fm, lm}
                Assert.Equal(WdRelativeHorizontalPosition.wdRelativeHorizontalPositionPage, s.RelativeHorizontalPosition)
                Assert.Equal(WdRelativeVerticalPosition.wdRelativeVerticalPositionPage, s.RelativeVerticalPosition)
            Next
            Dim doc = host.Application.ActiveDocument
            Assert.Equal(-1, doc.Sections(1).PageSetup.DifferentFirstPageHeaderFooter)
            Assert.Equal(WdSeekView.wdSeekMainDocument, doc.ActiveWindow.ActivePane.View.SeekView)
            Assert.True(host.Application.ScreenUpdating)
        Finally
            TestHost.Shutdown()
            TestHost.ResetSettings()
        End Try
    End Sub

    <Fact>
    Public Sub EditFromRibbonShowsFirstPageHeaderAndSelectsFalzmarkeElseLochmarke()
        TestHost.ResetSettings()
        Dim host = TestHost.Start()
        Try
            Dim ribbon = host.Addins(0).Ribbon, app = host.Application
            AddShape("Logo") : AddShape("Lochmarke") : AddShape("Falzmarke")
            ribbon.Click(ribbon.Find("obdelixRibbonButton_4b7ce7a85cc4420aa244834d71cb9e4d"))
            Assert.Equal("Falzmarke", app.Selection.Shape.Name)
            Assert.Equal(WdSeekView.wdSeekCurrentPageHeader, app.ActiveWindow.ActivePane.View.SeekView)
            Assert.Equal(WdViewType.wdPrintView, app.ActiveWindow.ActivePane.View.Type)

            Mark("Falzmarke").Delete()
            ribbon.Click(ribbon.Find("obdelixRibbonButton_6312c5a0981c40208363378ace8d49e4"))
            Assert.Equal("Lochmarke", app.Selection.Shape.Name)
        Finally
            TestHost.Shutdown()
        End Try
    End Sub

    <Theory>
    <InlineData("Menü")>
    <InlineData("Dialog")>
    Public Sub RemoveDeletesBothMarksAndRestoresHeaderSettingAndView(way As String)
        TestHost.ResetSettings()
        Dim host = TestHost.Start(11)
        Try
            Dim doc = host.Application.ActiveDocument
            AddShape("Falzmarke") : AddShape("Logo") : AddShape("Lochmarke")
            doc.ActiveWindow.View.Type = CType(1, WdViewType)
            If way = "Menü" Then
                Dim popup = host.Application.CommandBars("Menu Bar").Controls.OfType(Of CommandBarPopup)().Single(Function(c) c.Caption = "DranoNia")
                popup.Controls.OfType(Of CommandBarPopup)().Single().Controls.OfType(Of CommandBarButton)().Single(Function(b) b.Caption = "Alle Marken löschen").Execute()
            Else
                Dim visibleAfter = True
                WhenLoaded(Sub(f)
                                                            TestHost.Click(f, " Entfernen")
                                                            visibleAfter = f.Visible
                                                        End Sub)
                TestHost.Addin.OBVATORunAddIn()
                Assert.False(visibleAfter)
            End If

            Assert.Equal({"Logo"}, Names())
            Assert.Equal(0, doc.Sections(1).PageSetup.DifferentFirstPageHeaderFooter)
            Assert.Equal(CType(1, WdViewType), doc.ActiveWindow.View.Type)
            Assert.Equal(WdSeekView.wdSeekMainDocument, doc.ActiveWindow.ActivePane.View.SeekView)
        Finally
            TestHost.Shutdown()
        End Try
    End Sub

    <Fact>
    Public Sub RemoveWithoutDocumentTurnsScreenUpdatingBackOn()
        TestHost.ResetSettings()
        Dim host = TestHost.Start()
        Try
            host.Application.ActiveDocument.Close()
            Dim ribbon = host.Addins(0).Ribbon
            ribbon.Click(ribbon.Find("obdelixRibbonButton_595fb5e544ad4ffe87561b1f6bc9d5a2"))
            Assert.True(host.Application.ScreenUpdating)
        Finally
            TestHost.Shutdown()
        End Try
    End Sub

    <Theory>
    <InlineData("kein Dokument", "Sie können Falz-/Lochmarken nur einfügen, wenn ein Dokument geöffnet ist!")>
    <InlineData("geschützt", "Der Falz & Lochmarken-Assistent kann nur bei deaktiviertem Formularschutz angezeigt werden.")>
    Public Sub InsertWithoutOpenUnprotectedDocumentShowsHintInsteadOfDialog(state As String, hint As String)
        TestHost.ResetSettings()
        Dim host = TestHost.Start()
        Try
            If state = "kein Dokument" Then host.Application.ActiveDocument.Close() Else host.Application.ActiveDocument.ProtectionType = WdProtectionType.wdAllowOnlyFormFields
            Dim prompts As New List(Of String), dialogs = 0
            Answer("OK", prompts)
            WhenLoaded(Sub(f)
                                                        dialogs += 1
                                                        TestHost.Click(f, "Abbrechen")
                                                    End Sub)
            Dim ribbon = host.Addins(0).Ribbon
            ribbon.Click(ribbon.Find("obdelixRibbonSplitButton_14456497d3354c4cbc146d81e8ec153c_btn"))
            Assert.Equal({hint}, prompts)
            Assert.Equal(0, dialogs)
        Finally
            TestHost.Shutdown()
        End Try
    End Sub

    ''' <summary>Neither ticked: the dialog stays and nothing changes. 0 cm or not a number: a hint, the dialog stays. Both of these last have already removed the old marks.</summary>
    <Theory>
    <InlineData("keine", "", True, "Falzmarke|Lochmarke")>
    <InlineData("0", "Ungültige Werte", True, "")>
    <InlineData("zehn", "Ungültige Werte", True, "")>
    Public Sub InsertChecksStopBeforeAddingMarks(oben As String, hint As String, staysOpen As Boolean, remaining As String)
        TestHost.ResetSettings()
        Dim host = TestHost.Start()
        Try
            AddShape("Falzmarke") : AddShape("Lochmarke")
            Dim prompts As New List(Of String), visibleAfter = False
            WhenLoaded(Sub(f)
                                                        SetMark(f, "FM", oben, CStr(0.5), CStr(1.5), 0, 3, False)
                                                        Ctl(Of CheckBox)(f, "cbFM").Checked = oben <> "keine"
                                                        Ctl(Of CheckBox)(f, "cbLM").Checked = False
                                                        If hint <> "" Then Answer("OK", prompts)
                                                        TestHost.Click(f, " Einfügen")
                                                        visibleAfter = f.Visible
                                                        If f.Visible Then
                                                            Answer("Verwerfen", prompts)
                                                            TestHost.Click(f, "Abbrechen")
                                                        End If
                                                    End Sub)
            TestHost.Addin.OBVATORunAddIn()

            Assert.Equal(staysOpen, visibleAfter)
            If hint <> "" Then Assert.StartsWith(hint, prompts(0))
            Assert.Equal(If(hint <> "", 1, 0), prompts.Where(Function(p) p.StartsWith("Ungültige")).Count())
            Assert.Equal(remaining, String.Join("|", Names()))
            Assert.True(host.Application.ScreenUpdating)
        Finally
            TestHost.Shutdown()
            TestHost.ResetSettings()
        End Try
    End Sub

    ''' <summary>Art index -> dash style (6: solid thin-thin), Dicke entry -> weight in pt, Vertikal -> line downwards; for both marks.</summary>
    <Theory>
    <InlineData(0, 0, False, MsoLineDashStyle.msoLineSolid, MsoLineStyle.msoLineSingle, 0.25F)>
    <InlineData(1, 1, True, MsoLineDashStyle.msoLineRoundDot, MsoLineStyle.msoLineSingle, 0.5F)>
    <InlineData(2, 2, False, MsoLineDashStyle.msoLineDash, MsoLineStyle.msoLineSingle, 0.75F)>
    <InlineData(3, 3, True, MsoLineDashStyle.msoLineLongDash, MsoLineStyle.msoLineSingle, 1.0F)>
    <InlineData(4, 4, False, MsoLineDashStyle.msoLineDashDot, MsoLineStyle.msoLineSingle, 1.5F)>
    <InlineData(5, 5, False, MsoLineDashStyle.msoLineDashDotDot, MsoLineStyle.msoLineSingle, 2.25F)>
    <InlineData(6, 7, True, MsoLineDashStyle.msoLineSolid, MsoLineStyle.msoLineThinThin, 4.5F)>
    Public Sub ArtDickeAndVertikalGiveDashStyleWeightAndDirection(art As Integer, dicke As Integer, vert As Boolean, dash As MsoLineDashStyle, style As MsoLineStyle, weight As Single)
        TestHost.ResetSettings()
        TestHost.Start()
        Try
            WhenLoaded(Sub(f)
                                                        SetMark(f, "FM", CStr(10), CStr(1), CStr(2), art, dicke, vert)
                                                        SetMark(f, "LM", CStr(12), CStr(1), CStr(2), art, dicke, vert)
                                                        TestHost.Click(f, " Einfügen")
                                                    End Sub)
            TestHost.Addin.OBVATORunAddIn()

            AssertCm(Mark("Falzmarke"), 1, 10, If(vert, 1, 3), If(vert, 12, 10))
            AssertCm(Mark("Lochmarke"), 1, 12, If(vert, 1, 3), If(vert, 14, 12))
            For Each s In {Mark("Falzmarke"), Mark("Lochmarke")}
                Assert.Equal(dash, s.Line.DashStyle)
                Assert.Equal(style, s.Line.Style)
                Assert.Equal(weight, s.Line.Weight)
            Next
        Finally
            TestHost.Shutdown()
            TestHost.ResetSettings()
        End Try
    End Sub

    ''' <summary>The Dicke lists save their index, which is what the dialog's Load reads back (SelectedIndex = Val(setting)).</summary>
    <Fact>
    Public Sub DickeChoiceIsSavedAsTheIndexLoadReads()
        TestHost.ResetSettings()
        TestHost.Start()
        Try
            WhenLoaded(Sub(f)
                                                        Ctl(Of KryptonComboBox)(f, "clFMDicke").SelectedIndex = 6
                                                        Ctl(Of KryptonComboBox)(f, "clLMDicke").SelectedIndex = 2
                                                        f.Hide()
                                                    End Sub)
            TestHost.Addin.OBVATORunAddIn()
            Assert.Equal({"6", "2"}, {GetSetting("DranoNia", "WdFLAss", "FMDicke"), GetSetting("DranoNia", "WdFLAss", "LMDicke")})
        Finally
            TestHost.Shutdown()
            TestHost.ResetSettings()
        End Try
    End Sub

    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(x As Double, y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(x - y) < 0.01
        End Function
        Public Overloads Function GetHashCode(obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class
End Class
