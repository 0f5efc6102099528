' Applies Krypton palette themes to a form, its manager, an optional background panel and its
' grouping panes from saved user settings, and highlights text and combo boxes while they have
' focus. SetFormOptics reads each setting and falls back to a palette chosen from
' GetApplicationVersion and the Office theme registry value. It then styles the panel and gives
' the panes their own palette, either from a supplied array or by walking the form's control tree
' through ScanControls. The event handlers climb from the sender to the Krypton box, pairing a
' select call on enter or click with an unselect on leave, and share SelectTextColor as the
' highlight.
Imports System.Drawing
Imports ComponentFactory.Krypton.Toolkit
Imports System.Windows.Forms


Module modKrypton

    Public SelectTextColor As Color = Color.Moccasin

#Region "Set Form Optics"

    ''' <summary>
    ''' Walks the control tree depth first and sets PaletteMode through late binding on every
    ''' control whose runtime type name is exactly KryptonGroupBox or KryptonHeaderGroup.
    ''' </summary>
    Private Sub ScanControls(ByVal aControl As Control, ByVal pmPanes As PaletteModeManager)
        On Error Resume Next
        Dim theControl As Control
        If TypeName(aControl) = "KryptonGroupBox" Or TypeName(aControl) = "KryptonHeaderGroup" Then
            Dim thePane As Object = aControl
            thePane.PaletteMode = pmPanes
        End If
        For Each theControl In aControl.Controls
            ScanControls(theControl, pmPanes)
        Next
    End Sub

    Public Sub SetFormOptics(ByRef aForm As KryptonForm, _
                             ByRef aMgr As KryptonManager, _
                             ByRef aPanel As KryptonPanel, _
                             ByRef theTaskPanes() As KryptonHeaderGroup)

        ' Any failing statement is skipped and the next one runs, so a bad registry value or a
        ' Nothing argument leaves later steps still applied.
        On Error Resume Next
        Dim osValue As String
        Dim ThemeMode As Integer
        Dim thePane As KryptonHeaderGroup
        Dim theControl As Control
        Dim mainPalette, panesPalette As PaletteModeManager

        ' "-1" is the sentinel for no saved choice, which triggers the version-based default
        ' below.
        osValue = GetSetting("DranoNia", "WdFLAss", "PaletteMode", "-1")
        If osValue = "-1" Then
            Select Case GetApplicationVersion()
                Case 9, 10
                    osValue = "0"
                Case 11
                    osValue = "1"
                Case 12
                    ' The Office theme value picks a code through Choose, which counts from 1; for
                    ' example, Theme 2 yields "3", which maps to Office2007Silver.
                    ThemeMode = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\12.0\Common", "Theme", "1")
                    osValue = Choose(ThemeMode, "2", "3", "4")
                Case 14
                    ThemeMode = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\Common", "Theme", "1")
                    osValue = Choose(ThemeMode, "5", "6", "7")
                Case Else
                    osValue = "2"
            End Select
        End If
        ' Codes 0 to 9 map to palettes, and any other value leaves mainPalette unassigned before
        ' it is applied.
        Select Case Val(osValue)
            Case 0 : mainPalette = PaletteModeManager.ProfessionalSystem
            Case 1 : mainPalette = PaletteModeManager.ProfessionalOffice2003
            Case 2 : mainPalette = PaletteModeManager.Office2007Blue
            Case 3 : mainPalette = PaletteModeManager.Office2007Silver
            Case 4 : mainPalette = PaletteModeManager.Office2007Black
            Case 5 : mainPalette = PaletteModeManager.Office2010Blue
            Case 6 : mainPalette = PaletteModeManager.Office2010Silver
            Case 7 : mainPalette = PaletteModeManager.Office2010Black
            Case 8 : mainPalette = PaletteModeManager.SparkleBlue
            Case 9 : mainPalette = PaletteModeManager.SparkleOrange
        End Select

        aMgr.GlobalPaletteMode = mainPalette

        If Not aPanel Is Nothing Then

            ' The gradient's second colour is fixed to white, so the chosen style blends the
            ' palette colour toward white.
            aPanel.StateNormal.Color2 = Color.White
            osValue = GetSetting("DranoNia", "WdFLAss", "Gradient", "-1")
            ' With nothing saved, code 4 gives a RadialTopLeft gradient, drawn at the default
            ' angle of -135 read below.
            If osValue = "-1" Then osValue = "4"
            With aPanel
                Select Case Val(osValue)
                    Case 0 : .StateNormal.ColorStyle = PaletteColorStyle.Solid
                    Case 1 : .StateNormal.ColorStyle = PaletteColorStyle.GlassBottom
                    Case 2 : .StateNormal.ColorStyle = PaletteColorStyle.GlassTop
                    Case 3 : .StateNormal.ColorStyle = PaletteColorStyle.Linear
                    Case 4 : .StateNormal.ColorStyle = PaletteColorStyle.RadialTopLeft
                    Case 5 : .StateNormal.ColorStyle = PaletteColorStyle.RadialCenter
                End Select
                osValue = GetSetting("DranoNia", "WdFLAss", "GradientAngle", "-135")
                .StateNormal.ColorAngle = Val(osValue)
            End With

        End If

        osValue = GetSetting("DranoNia", "WdFLAss", "TaskpanesPalette", "0")
        Select Case Val(osValue)
            ' Code 0 makes the panes follow the form's own palette mode; this list has no
            ' ProfessionalSystem entry, and it adds SparklePurple as code 10.
            Case 0 : panesPalette = aForm.PaletteMode
            Case 1 : panesPalette = PaletteModeManager.ProfessionalOffice2003
            Case 2 : panesPalette = PaletteModeManager.Office2007Blue
            Case 3 : panesPalette = PaletteModeManager.Office2007Silver
            Case 4 : panesPalette = PaletteModeManager.Office2007Black
            Case 5 : panesPalette = PaletteModeManager.Office2010Blue
            Case 6 : panesPalette = PaletteModeManager.Office2010Silver
            Case 7 : panesPalette = PaletteModeManager.Office2010Black
            Case 8 : panesPalette = PaletteModeManager.SparkleBlue
            Case 9 : panesPalette = PaletteModeManager.SparkleOrange
            Case 10 : panesPalette = PaletteModeManager.SparklePurple
        End Select

        ' An explicit pane array takes precedence, and the whole form is scanned only when no
        ' array is passed.
        If Not theTaskPanes Is Nothing Then

            For Each thePane In theTaskPanes
                thePane.PaletteMode = panesPalette
            Next

        Else If Not aForm Is Nothing Then

            For Each theControl In aForm.Controls
                ScanControls(theControl, panesPalette)
            Next

        End If

    End Sub

    Public Sub TextboxMouseHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        On Error Resume Next
        With sender
                ' Expects the sender to sit one level inside the KryptonTextBox, so its Parent is
                ' the box to highlight.
                SelectTextTB(.Parent, "!")
        End With
    End Sub

    Public Sub TextboxEnterHandler(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        With sender
                SelectTextTB(.Parent, "?")
        End With
    End Sub

    Public Sub TextboxLeaveHandler(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        With sender
                UnselectTextTB(.Parent)
        End With
    End Sub

    Public Sub SelectTextTB(ByRef o As KryptonTextBox, ByVal strTag As String)

        On Error Resume Next
        With o
            ' The back colour doubles as the already-selected flag, so further clicks while
            ' focused don't reset the user's selection; UnselectTextTB clears it on leave.
            If .StateActive.Back.Color1 <> SelectTextColor Then
                .StateActive.Back.Color1 = SelectTextColor
                .SelectAll()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End If
        End With

    End Sub

    Public Sub UnselectTextTB(ByRef o As Object)

        On Error Resume Next
        With o
            ' Copying the normal colour back removes the flag colour, so the next enter or click
            ' selects all the text again.
            .StateActive.Back.Color1 = o.StateNormal.Back.Color1
        End With

    End Sub

    Public Sub ComboboxMouseHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        On Error Resume Next
        With sender
            ' Expects the sender to sit two levels inside the KryptonComboBox.
            SelectTextCB(.Parent.Parent, "!")
        End With
    End Sub

    Public Sub ComboboxEnterHandler(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        With sender
            SelectTextCB(.Parent.Parent, "?")
        End With
    End Sub

    Public Sub ComboboxLeaveHandler(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        With sender
            UnselectTextCB(.Parent.Parent)
        End With
    End Sub

    Public Sub SelectTextCB(ByRef o As Object, ByVal strTag As String)

        On Error Resume Next
        With o
            ' The tag records how selection happened. Enter sets "?", and a later click may still
            ' reselect and set "!". After that, clicks do nothing until UnselectTextCB resets the
            ' tag to "".
            If .Tag = "" Or .Tag = "?" Then
                .StateActive.ComboBox.Back.Color1 = SelectTextColor
                .BackColor = SelectTextColor
                .SelectAll()
                .Tag = strTag
            End If
        End With

    End Sub

    Public Sub UnselectTextCB(ByRef o As Object)

        On Error Resume Next
        With o
            .StateActive.ComboBox.Back.Color1 = o.StateNormal.ComboBox.Back.Color1
            .Tag = ""
        End With

    End Sub

    Public Sub CloneComboBox(ByRef FromCB As KryptonComboBox, ByRef ToCB As KryptonComboBox)

        On Error Resume Next
        ' The upper bound is Count - 1, so an empty source gives a zero-length array and adds
        ' nothing; items are appended after any already in ToCB.
        Dim X(FromCB.Items.Count - 1) As Object
        FromCB.Items.CopyTo(X, 0)
        ToCB.Items.AddRange(X)

    End Sub

    Public Sub AddToCombo(ByRef kcb As KryptonComboBox, ByVal strEntry As String)

        Dim blnFound As Boolean = False
        Dim i As Integer
        Dim lstX As KryptonListItem

        On Error Resume Next
        With kcb
            ' Scans linearly and compares each item's string form with the entry, so an existing
            ' match means nothing is added.
            For i = 0 To .Items.Count - 1
                If .Items.Item(i).ToString = strEntry Then
                    blnFound = True
                    Exit For
                End If
            Next
            If Not blnFound Then
                ' A missing entry is wrapped in a KryptonListItem and appended at the end of the
                ' list.
                lstX = New KryptonListItem(strEntry)
                .Items.Add(lstX)
            End If
        End With

    End Sub

#End Region

End Module
