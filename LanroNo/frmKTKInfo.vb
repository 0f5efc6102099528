' Builds and runs an About/info dialog. On load it sets the title and product lines and translates
' the controls. It shows the order button only when an order setting exists in the registry. It
' then branches on the current language: English hides the promotional labels, halves the form
' width and clears tooltips, while German fills the promotional text, image and link targets for
' the host application. The click handlers read those targets back from each control's Tag, so
' they depend on Load having run first.
Option Strict Off
Option Explicit On

Imports ComponentFactory.Krypton.Toolkit
Imports OBVATOCls
Public Class frmKTKInfo

    Private Sub frmKTKInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing step is skipped silently, so the dialog still opens but may show controls
        ' only partly filled in.
        On Error Resume Next
        '-----
        Me.Text = Replace(txtTitel, "&&", "&") & GetBuild() & gstrOffBitness
        '---
        TranslateControls(Me.Controls, ttForm)
        '---
        btnShowOrder.Text = IIf(CurrLang = lngDeutsch, "Vollversion bestellen", "Order full version")
        ' The document setting wins, and the URL setting is read only as a fallback when the first
        ' value is empty.
        Dim Tmp As String = GetSetting("DranoNia", "WdFLAss", "BestellDOC", "")
        If Tmp = "" Then
            Tmp = GetSetting("DranoNia", "WdFLAss", "BestellURL", "")
        End If
        ' The button is visible if either registry value is non-empty.
        btnShowOrder.Visible = (Tmp <> "")
        '---
        lblProdukt.Text = txtProgName & " v" & "6.00"
        ' The year comes from the system clock at load time, not from a stored value.
        lblCR.Text = Year(Now) & " ©  DranoNia Publishing, Max Muster"
        '----
        If CurrLang = lngEnglisch Then
            lblKatAnforderung.Visible = False
            lblProg.Text = "Programing & Documentation" & vbCrLf & "Karl Beispiel & Anna Probe"
            lblAdr.Text = "DranoNia Publishing, Max Muster" & vbCrLf & "D-12345 Musterstadt" & vbCrLf & "Fon: +49-1234-567 89" & "   Fax: " & "+49-1234-5678"
            lblTTD.Visible = False
            lblAddInWorld.Visible = False
            btnHelp.Text = "Help"
            '-----
            Me.Width = Me.Width / 2
            '---
            Dim ctlFrm As Control
            ' Me.Controls holds only top-level controls, so tooltips on controls nested in
            ' containers keep their text.
            For Each ctlFrm In Me.Controls
                ttForm.SetToolTip(ctlFrm, "")
            Next
        Else    ' PRODUKTINFOS
            Dim Prodname As String = GetApplicationName()
            Dim ProdnameExt As String
            ' "Office" has no case here and falls to Case Else, so it gets the "Office-Insider"
            ' name like any unknown host. For example, "Word" becomes "Word Weekly" and then gets
            ' the publisher prefix.
            Select Case Prodname
                Case "Outlook"
                    ProdnameExt = "Outlook Weekly"
                Case "Word"
                    ProdnameExt = "Word Weekly"
                Case "Excel"
                    ProdnameExt = "Excel Weekly"
                Case "Access"
                    ProdnameExt = "Access Weekly"
                Case Else
                    ProdnameExt = "Office-Insider"
            End Select
            ProdnameExt = "DranoNia " & ProdnameExt
            '---
            lblWerbung.Text = "Nutzen Sie " & Prodname & " in Zukunft noch effektiver: " & ProdnameExt & " bietet " & _
                "jede Woche nützliche Tipps und Problem-lösungen rund um alle aktuellen " & Prodname & "-Versionen. Sie " & _
                "erhalten den Newsletter kostenlos per E-Mail zugeschickt und können individuelle Fragen zu Microsoft " & _
                Prodname & " direkt an die Redaktion richten."
            '----
            Select Case Prodname
                Case "Outlook"
                    ' The visible image is copied from one of five source images, one per host
                    ' application.
                    imgWeekly0.Image = imgWeekly1.Image
                    imgWeekly0.Tag = "http://www.dranonia.example/newsletter/outlook-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.add-in-world.example/katalog" & "#outlook"
                Case "Word"
                    imgWeekly0.Image = imgWeekly2.Image
                    imgWeekly0.Tag = "http://www.dranonia.example/newsletter/word-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.add-in-world.example/katalog" & "#word"
                Case "Excel"
                    imgWeekly0.Image = imgWeekly3.Image
                    imgWeekly0.Tag = "http://www.dranonia.example/newsletter/excel-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.add-in-world.example/katalog" & "#excel"
                Case "Access"
                    imgWeekly0.Image = imgWeekly4.Image
                    imgWeekly0.Tag = "http://www.dranonia.example/newsletter/access-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.add-in-world.example/katalog" & "#access"
                Case "Office"
                    imgWeekly0.Image = imgWeekly5.Image
                    imgWeekly0.Tag = "http://www.dranonia.example/newsletter/office-insider.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.add-in-world.example/katalog"
            End Select
            ttForm.SetToolTip(imgWeekly0, " Weitere Informationen zu " & ProdnameExt & "...")
            '---
            ttForm.SetToolTip(urlAbo, " Klicken Sie hier, um das kostenlose " & ProdnameExt & "-Abo zu bestellen...")
            ' Sharing the Tag makes the subscription link and the newsletter image open the same
            ' target, and imgWeekly0_Click relies on this.
            urlAbo.Tag = imgWeekly0.Tag
            '---
            lblTools.Text = "Weitere " & Prodname & "-Tools " & vbCrLf & "von DranoNia Publishing:"
            urlToolsKatalog.Text = Prodname & "-Katalog"
            ttForm.SetToolTip(urlToolsKatalog, " Klicken Sie hier, um unseren " & Prodname & "-Katalog anzuzeigen...")
            '---
            lblWerbung.Top = imgWeekly0.Top + imgWeekly0.Height + 5
            urlAbo.Top = lblWerbung.Top + lblWerbung.Height + 5
        End If   ' PRODUKTINFOS
    End Sub

    Private Sub btndone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub

    Private Sub btnShowOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowOrder.Click
        procShowOrder()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHelp()
    End Sub

    Private Sub lblAddInWorld_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAddInWorld.LinkClicked
        runURL("http://www.add-in-world.example/katalog")
    End Sub

    Private Sub llKatalog_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llInfoMail.LinkClicked
        ' The mail subject follows the current language, so a German user's mail differs from
        ' others.
        Dim Tmp As String = IIf(CurrLang = lngDeutsch, "Kataloganforderung...", "Infos...")
        runURL("mailto:katalog@dranonia.example?Subject=" & Tmp)
    End Sub

    Private Sub picLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLogo.Click
        runURL("http://www.dranonia.example")
    End Sub

    Private Sub urlAbo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles urlAbo.LinkClicked
        ' The target is whatever Load stored in Tag. In English mode it stays at its designer
        ' value.
        runURL(urlAbo.Tag)
    End Sub

    Private Sub llServiceMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llServiceMail.LinkClicked
        runURL("mailto:kundenservice@dranonia.example")
    End Sub

    Private Sub urlToolsKatalog_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles urlToolsKatalog.LinkClicked
        ' Holds the catalog address with the host-specific anchor chosen in Load.
        runURL(urlToolsKatalog.Tag)
    End Sub

    Private Sub imgWeekly0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgWeekly0.Click
        ' Reads urlAbo.Tag rather than its own Tag, and after Load both hold the same value.
        runURL(urlAbo.Tag)
    End Sub
End Class
