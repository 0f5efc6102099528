''' <summary>
''' An info dialog that localizes its controls on load and sends link, logo and most button clicks
''' to runURL, ShowHelp or procShowOrder. frmInfo_Load decides what is shown. The order button
''' appears only when a stored order document or order URL setting is non-empty. The English branch
''' hides promotional labels and narrows the form, while the German branch builds newsletter and
''' catalog text from the host application's name. The urlAbo, imgWeekly0 and urlToolsKatalog
''' handlers read their targets from control Tag values that the German branch of Load fills in.
''' </summary>
Public Class frmInfo

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnShowOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowOrder.Click
        procShowOrder()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHelp()
    End Sub
    Private Sub lblAddInWorld_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAddInWorld.LinkClicked
        runURL("http://www.catalog.example/katalog")
    End Sub
    Private Sub llKatalog_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llInfoMail.LinkClicked
        ' The mail subject depends on the current language; IIf evaluates both strings and returns
        ' an Object, which is converted to String here.
        Dim strSubject As String = IIf(CurrLang = lngDeutsch, "Kataloganforderung...", "Infos...")
        runURL("mailto:kundenservice@publisher.example?Subject=" & strSubject)
    End Sub
    Private Sub picLogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLogo.Click
        runURL("http://www.publisher.example")
    End Sub
    Private Sub urlAbo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles urlAbo.LinkClicked
        ' Load's German branch copies imgWeekly0.Tag into urlAbo.Tag, so this opens the newsletter
        ' page chosen for the host application.
        runURL(urlAbo.Tag)
    End Sub
    Private Sub llServiceMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llServiceMail.LinkClicked
        runURL("mailto:kundenservice@publisher.example")
    End Sub
    Private Sub urlToolsKatalog_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles urlToolsKatalog.LinkClicked
        runURL(urlToolsKatalog.Tag)
    End Sub
    Private Sub frmInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failing step is skipped and the next one runs, so one missing setting or control does
        ' not stop the form from showing; Err.Clear at the end discards any remaining error.
        On Error Resume Next
        Dim strAppName As String
        Dim ctlITCont As Control
        Dim strWeekly As String
        Dim strAktuellDOC As String
        TranslateControls(Me.Controls, Me.ttToolTips)
        btnShowOrder.Text = IIf(CurrLang = lngDeutsch, "Vollversion bestellen", "Order full version")
        ' The stored order document takes priority. The order URL is read only when the document
        ' is empty, and the button stays hidden when both are empty.
        strAktuellDOC = GetSetting("DranoNia", "WdFLAss", "BestellDOC", "")
        If strAktuellDOC = "" Then strAktuellDOC = GetSetting("DranoNia", "WdFLAss", "BestellURL", "")
        btnShowOrder.Visible = (strAktuellDOC <> "")

        ' Doubled ampersands in txtTitel become single ones before the build and bitness suffixes
        ' are appended, since a form caption shows text literally.
        Me.Text = Replace(txtTitel, "&&", "&") & GetBuild() & gstrOffBitness
        lblProdukt.Text = txtProgName & " v6.00"
        lblCR.Text = "© " & Year(Now) & " DranoNia Publishing, Max Mustermann"

        If CurrLang = lngEnglisch Then
            lblKatAnforderung.Visible = False
            lblProg1.Text = "Programing & Documentation"
            lblAdr2.Text = "D-12345 Musterstadt"
            lblAdr3.Text = "Fon: +49-1234-567 89   Fax: +49-1234-5678"
            lblTTD.Visible = False
            lblAddInWorld.Visible = False
            btnHelp.Text = "Help"
            ' Width is an Integer, so the Double quotient is rounded on assignment: 600 becomes
            ' 300, and 601 gives 300.5, which banker's rounding turns into 300.
            Me.Width = Me.Width / 2
            ' Only top-level controls are visited; controls nested inside containers keep their
            ' tooltips.
            For Each ctlITCont In Me.Controls
                ttToolTips.SetToolTip(ctlITCont, "")
            Next
        Else
            strAppName = GetApplicationName()
            Select Case strAppName
                Case "Outlook"
                    strWeekly = "Outlook Weekly"
                Case "Word"
                    strWeekly = "Word Weekly"
                Case "Excel"
                    strWeekly = "Excel Weekly"
                Case "Access"
                    strWeekly = "Access Weekly"
                Case Else
                    strWeekly = "Office-Insider"
            End Select
            ' An application name not matched above gets the generic newsletter name, still with
            ' the common prefix.
            strWeekly = "DranoNia " & strWeekly

            lblWerbung.Text = "Nutzen Sie " & strAppName & " in Zukunft noch effektiver: " & strWeekly & " bietet jede Woche nützliche Tipps und Problemlösungen rund um alle aktuellen " & strAppName & "-Versionen. Sie erhalten den Newsletter kostenlos per E-Mail zugeschickt und können individuelle Fragen zu Microsoft " & strAppName & " direkt an die Redaktion richten."

            ' Only these five names set an image and link targets; for any other name, imgWeekly0
            ' and urlToolsKatalog keep their existing Image and Tag.
            Select Case strAppName
                Case "Outlook"
                    imgWeekly0.Image = imgWeekly1.Image
                    imgWeekly0.Tag = "http://www.publisher.example/newsletter/outlook-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.catalog.example/katalog#outlook"
                Case "Word"
                    imgWeekly0.Image = imgWeekly2.Image
                    imgWeekly0.Tag = "http://www.publisher.example/newsletter/word-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.catalog.example/katalog#word"
                Case "Excel"
                    imgWeekly0.Image = imgWeekly3.Image
                    imgWeekly0.Tag = "http://www.publisher.example/newsletter/excel-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.catalog.example/katalog#excel"
                Case "Access"
                    imgWeekly0.Image = imgWeekly4.Image
                    imgWeekly0.Tag = "http://www.publisher.example/newsletter/access-weekly.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.catalog.example/katalog#access"
                Case "Office"
                    imgWeekly0.Image = imgWeekly5.Image
                    imgWeekly0.Tag = "http://www.publisher.example/newsletter/office-insider.newsletter.php"
                    urlToolsKatalog.Tag = "http://www.catalog.example/katalog"
            End Select

            ttToolTips.SetToolTip(imgWeekly0, " Weitere Informationen zu " & strWeekly & "...")
            ttToolTips.SetToolTip(urlAbo, " Klicken Sie hier, um das kostenlose " & strWeekly & "-Abo zu bestellen...")
            ' The subscribe link and the newsletter image share one target, so both open the same
            ' page.
            urlAbo.Tag = imgWeekly0.Tag
            lblTools.Text = "Weitere " & strAppName & "-Tools " & vbNewLine & "von DranoNia Publishing:"
            urlToolsKatalog.Text = strAppName & "-Katalog"
            ttToolTips.SetToolTip(urlToolsKatalog, " Klicken Sie hier, um unseren " & strAppName & "-Katalog anzuzeigen...")
            ' Places the promotion text 5 pixels below the image and the subscribe link 5 pixels
            ' below the text. For example, an image at Top 10 with Height 60 puts lblWerbung at
            ' 75.
            lblWerbung.Top = imgWeekly0.Top + imgWeekly0.Height + 5
            urlAbo.Top = lblWerbung.Top + lblWerbung.Height + 5
        End If
        Err.Clear()
    End Sub
    Private Sub imgWeekly0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgWeekly0.Click
        ' Reads urlAbo.Tag rather than its own Tag; after Load both hold the same value.
        runURL(urlAbo.Tag)
    End Sub
End Class
