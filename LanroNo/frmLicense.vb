' Shows the licence type, the registration details and the users now running the add-in, and lets
' the user replace the licence file. Presence is tracked through Windows mailslots. InitDialog
' creates a local receiving slot once per form, TimerSend regularly broadcasts a null-separated
' logon message to every slot of that name in the domain, and TimerCheck drains the local slot
' into the Messages collection. TimerCheck adds a user on logon and removes the user on any other
' action. After each drain, and after a licence is read, the shared TooFewLICs flag compares the
' active count with the allowed seats. The global NoTimerCheck flag pauses both timers, and
' disposing the form broadcasts a logoff and closes the slot.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Public Class frmLicense

    ' Declare Windows API functions:
    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Long) As IntPtr
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    Private Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hwnd As System.IntPtr) As Boolean

    ' Declare Windows API constants:
    Private Const MF_BYPOSITION As Integer = &H400
    Private Const MF_REMOVE As Integer = &H1000
    Private Const MF_DISABLED As Integer = &H2

    ''' <summary>
    ''' The Win32 failure value for CreateFile and CreateMailslot, compared here against their
    ''' Integer results.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Short = -1
    ''' <summary>
    ''' Marks hSlot as never created. Because it differs from -1, InitDialog creates the mailslot
    ''' only on its first run and does not retry after a failed creation or after disposal.
    ''' </summary>
    Private Const UNUSED_HANDLE_VALUE As Short = -2
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = 1
    Private Const OPEN_EXISTING As Short = 3
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

    Private strLastMsgID As String

    ''' <summary>
    ''' Set when the slot is created and sent unchanged in every logon broadcast, so repeated
    ''' broadcasts carry the same session time.
    ''' </summary>
    Private LogOnDateTime As Date
    ''' <summary>
    ''' The read handle of the local mailslot: -2 before InitDialog has run, -1 when creation failed
    ''' or after disposal.
    ''' </summary>
    Private hSlot As Integer = UNUSED_HANDLE_VALUE
    ''' <summary>
    ''' This identity goes into every broadcast, and TimerCheck_Tick matches entries on the user and
    ''' computer pair.
    ''' </summary>
    Private strUserName As String
    Private strCompName As String

    ''' <summary>
    ''' Holds active users as clsLicense objects, one per user/computer pair, indexed from 1 as the
    ''' Collection requires. TimerCheck_Tick fills it and the Disposed handler empties it.
    ''' </summary>
    Private Messages As New Collection

    Private DoUpdate As Boolean
    ''' <summary>
    ''' Must be True for TimerCheck_Tick to rebuild the list on its own.
    ''' </summary>
    Private AutoUpdate As Boolean

    ''' <summary>
    ''' Shared, so other code can read it through TooFewLICs without a form reference. It is
    ''' recomputed after each slot drain and after a licence is read.
    ''' </summary>
    Public Shared m_TooFewLICs As Boolean
    ''' <summary>
    ''' The number of active users at the last recompute.
    ''' </summary>
    Public Shared m_UsedLICs As Integer

    Private Declare Function CreateMailslot Lib "kernel32" Alias "CreateMailslotA" _
        (ByVal lpName As String, ByVal nMaxMessageSize As Integer,
         ByVal lReadTimeout As Integer, ByVal lpSecurityAttributes As Integer) As Integer

    ''' <summary>
    ''' Reports the size of the next waiting message and how many are waiting. TimerCheck_Tick uses
    ''' the first to size its buffer and the second to bound its loop.
    ''' </summary>
    Private Declare Function GetMailslotInfo Lib "kernel32" _
        (ByVal hMailslot As Integer, ByRef lpMaxMessageSize As Integer,
         ByRef lpNextSize As Integer, ByRef lpMessageCount As Integer,
         ByRef lpReadTimeout As Integer) As Integer

    ''' <summary>
    ''' Opens a mailslot client for writing. With a \\*\ name, each write is broadcast to every slot
    ''' of that name in the primary domain, including this machine's own, so the local user also
    ''' appears in the list.
    ''' </summary>
    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" _
        (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer,
         ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer,
         ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer,
         ByVal hTemplateFile As Integer) As Integer

    Private Declare Function WriteFile Lib "kernel32" _
        (ByVal hFile As Integer, ByVal lpBuffer As Byte(),
         ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer,
         ByVal lpOverlapped As Integer) As Integer

    Private Declare Function ReadFile Lib "kernel32" _
        (ByVal hFile As Integer, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToRead As Integer,
         ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" _
        (ByVal hObject As Integer) As Integer

    Public Shared ReadOnly Property TooFewLICs() As Boolean
        Get
            Return m_TooFewLICs
        End Get
    End Property

    Public Shared ReadOnly Property UsedLICs() As Integer
        Get
            Return m_UsedLICs
        End Get
    End Property

    ''' <summary>
    ''' Hides the form instead of closing it, so the form, its slot and the collected user list
    ''' survive until it is shown again.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Prepares the dialog and starts presence tracking. Load calls it, and running it again reuses
    ''' the existing slot because the slot is created only while hSlot is still -2.
    ''' </summary>
    Public Sub InitDialog()
        ' Any failing step is skipped and setup continues with the next line.
        On Error Resume Next

        Dim RelSizeX As Single

        Dim RelSizeY As Single

        Me.Text = " " & txtTitel

        TranslateControls(Me.Controls, ttToolTips)

        ' Removes Close from the system menu, so the window's close box is no longer offered.
        DisableCloseButton(Me.Handle)

        lblCUAU.Text = ""
        lblStatus.Text = ""

        strUserName = NetworkUserName()
        strCompName = NetworkComputerName()

        DoUpdate = True
        AutoUpdate = True

        imgLEDs_1.Image = ilLEDs.Images("Grün")

        imgFlag_0.Left = imgLEDs_1.Left
        imgFlag_1.Left = imgLEDs_1.Left

        ' The columns split the list width minus 20. For a width of 420, RelSizeX is 400, each
        ' name column gets (400-120)\2 = 140 and the date column gets 120.
        RelSizeX = lvActive.Width - 20

        RelSizeY = 120

        With lvActive
            .Columns(0).Width = (RelSizeX - RelSizeY) \ 2
            .Columns(1).Width = (RelSizeX - RelSizeY) \ 2
            .Columns(2).Width = RelSizeY
        End With

        lblDomain.Text = NetworkDomainName()

        lblLicense.Text = "?????"
        lblReg.Text = "?????"

        ' Runs on the first call only: it stamps the session start and opens the local slot that
        ' broadcasts from other instances reach.
        If hSlot = UNUSED_HANDLE_VALUE Then

            LogOnDateTime = Now

            ' A maximum message size of 0 accepts messages of any size, and a read timeout of 0
            ' makes ReadFile return at once instead of blocking the UI thread.
            hSlot = CreateMailslot("\\.\mailslot\WdFLAss", 0, 0, 0)

        End If

        ' Reading needs a valid slot, but sending does not, so TimerSend starts either way.
        TimerCheck.Enabled = (hSlot <> INVALID_HANDLE_VALUE)

        TimerSend.Enabled = True

        ' A grey main LED and a yellow LED signal that this instance cannot receive presence
        ' messages.
        If hSlot = INVALID_HANDLE_VALUE Then

            imgLEDs_1.Image = ilLEDs.Images("Grau")
            imgLEDs_2.Image = ilLEDs.Images("Gelb")

        End If

        With ttToolTips

            .SetToolTip(lblLICPath, LICFilePath)
            .SetToolTip(lblCUAU, AppDataPath)

        End With

        UpdateLICInfos()

        UpdateList()

    End Sub

    ''' <summary>
    ''' Pauses tracking without releasing the slot or announcing a logoff; the Disposed handler does
    ''' both.
    ''' </summary>
    Public Sub ShutDown()
        On Error Resume Next

        ' NoTimerCheck also makes any tick that is already queued exit at once.
        NoTimerCheck = True

        TimerCheck.Stop()
        TimerCheck.Enabled = False

        TimerSend.Stop()
        TimerSend.Enabled = False

        ' Lets queued events run after the timers have stopped.
        DoEvents()

    End Sub

    ''' <summary>
    ''' Refreshes everything whenever the form gains focus, since licence data and the user list may
    ''' have changed while it was hidden.
    ''' </summary>
    Private Sub frmLicense_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        ' Reduces && in txtTitel to a single & for the title bar.
        Me.Text = " " & Replace(txtTitel, "&&", "&")

        TranslateControls(Me.Controls, ttToolTips)

        UpdateLICInfos()

        UpdateList()

        ' Yellow and blue LEDs show that tracking is paused.
        If NoTimerCheck Then

            imgLEDs_2.Image = ilLEDs.Images("Gelb")
            imgLEDs_3.Image = ilLEDs.Images("Blau")

        End If

    End Sub

    ''' <summary>
    ''' Stops the timers first so no tick reads the slot while it is being closed, then broadcasts a
    ''' logoff so that other instances drop this user, then releases the local state.
    ''' </summary>
    Private Sub frmLicense_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        On Error Resume Next

        Dim MsgBin() As Byte
        Dim lngN As Long
        Dim hpipe As Long
        Dim WriteResult As Long
        Dim strMsg As String

        NoTimerCheck = True

        TimerCheck.Stop()
        TimerCheck.Enabled = False

        TimerSend.Stop()
        TimerSend.Enabled = False

        DoEvents()

        ' The fields are null-separated: timestamp, user, computer, slot ID and action.
        ' TimerCheck_Tick drops messages with another slot ID and removes the sender on any action
        ' other than logon.
        strMsg = Format(Now, "yyyyMMddHHmmss") & vbNullChar _
                    & strUserName & vbNullChar _
                    & strCompName & vbNullChar _
                    & "WdFLAss" & vbNullChar _
                    & "logoff" & vbNullChar

        ReDim MsgBin(Len(strMsg) - 1)

        MsgBin = System.Text.Encoding.Default.GetBytes(strMsg)

        hpipe = CreateFile("\\*\mailslot\WdFLAss", GENERIC_WRITE, FILE_SHARE_READ, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)

        WriteResult = WriteFile(hpipe, MsgBin, UBound(MsgBin), lngN, 0)

        CloseHandle(hpipe)

        ' Removing index 1 until the count reaches 0 empties the collection.
        While Messages.Count > 0
            Messages.Remove(1)
        End While

        CloseHandle(hSlot)

        ' Marks the slot as closed, so any later TimerCheck tick disables its timer instead of
        ' reading.
        hSlot = INVALID_HANDLE_VALUE

        Err.Clear()

    End Sub

    Private Sub frmLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitDialog()

        ' Discards any error left over from InitDialog's Resume Next.
        Err.Clear()

    End Sub

    '
    ' btnUpdate_Click() -  Akualisiert den Status der aktuellen Nutzer:
    '
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateAct.Click

        ' Rebuilds the list from Messages without reading the slot, so it shows what the last tick
        ' collected.
        Me.Cursor = Cursors.WaitCursor

        UpdateList()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Backs up any existing licence file, copies a user-chosen file in its place and reloads it,
    ''' and restores the backup if loading returns -4. Every path ends at DoneDone, which resumes
    ''' tracking and recomputes the seat flags.
    ''' </summary>
    Private Sub btnReadLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadLicense.Click
        On Error Resume Next

        Dim bKillLIC As Boolean

        Dim strNewFile As String
        Dim strCurrFile As String
        Dim strDialogFilter As String
        Dim strBackupNum As String
        Dim strLICFile As String
        Dim strSelFile As String

        ' Pauses both timers while dialogs are open; DoneDone turns them back on.
        NoTimerCheck = True

        ' Taken before loading: in the installation state (-1) the success message is skipped.
        bKillLIC = LICInfos.intLicType = -1

        strBackupNum = ""

        strLICFile = LICFilePath() & "obvato word-flass.lic"

        ' Dir returns an empty string when the file is missing. strLICFile is then cleared and no
        ' backup is made.
        If Dir(strLICFile) = "" Then

            WriteLOG("ReadLIC/No LIC found: " & strLICFile)

            strLICFile = ""

        Else

            WriteLOG("LIC found: " & strLICFile)

            ' Only these licence kinds ask for confirmation before their file is replaced.
            If SingleUserVers Or NetVers Or EnterpriseVers Then

                strSelFile = IIf(CurrLang = 0, "Möchten Sie die vorhandene Lizendatei wirklich durch eine andere Lizenzdatei ersetzen?", "Do you really wish to replace the existing license file with another license file?")

                Beep()

                If MsgBox(strSelFile, MsgBoxStyle.YesNo + MsgBoxStyle.Question, txtTitel) = MsgBoxResult.No Then

                    GoTo DoneDone

                End If

            End If

            strNewFile = LICFilePath() & "Backup\"

            CreatePathDirs(strNewFile)

            ' The name carries the current second. If that file already exists, the loop repeats
            ' until the clock moves on, so a second backup in the same second waits for the next
            ' one.
            Do
                strBackupNum = AddSlash(strNewFile) & NameOnly("obvato word-flass.lic") & "-" & Format(Now, "yyyyMMddHHmmss") & ".bak"

            Loop Until Dir(strBackupNum) = ""

            WriteLOG("LIC Backup: " & strLICFile & " -> " & strBackupNum)

            ' Cleared first, so under Resume Next Err.Number reflects only this FileCopy.
            Err.Clear()

            FileCopy(strLICFile, strBackupNum)

            If Err.Number <> 0 Then

                strSelFile = IIf(CurrLang = 0, "Fehler beim Anlegen der Sicherungskopie: ", "Error creating the backup file: ")

                Beep()

                MsgBox(strSelFile & vbCrLf & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, txtTitel)

                GoTo DoneDone

            End If

        End If

        If CurrLang = 0 Then

            strSelFile = "Speicherort der Lizenzdatei lokalisieren:"
            strDialogFilter = "Lizenzdateien (*.lic)|*.lic|"

        Else

            strSelFile = "Locate license file:"
            strDialogFilter = "License files (*.lic)|*.lic|"

        End If

        With DlgFileOpen

            .Filter = "Lizenz-Dateien (*.lic)|*.lic"
            .Title = strSelFile

            .ShowDialog()

            strCurrFile = .FileName

        End With

        ' An empty FileName means the dialog was cancelled.
        If strCurrFile = "" Then

            GoTo DoneDone

        End If

        strNewFile = LICFilePath()

        CreatePathDirs(strNewFile)

        strNewFile = AddSlash(strNewFile) & "obvato word-flass.lic"

        WriteLOG("New LIC: " & strCurrFile & " -> " & strNewFile)

        Err.Clear()

        FileCopy(strCurrFile, strNewFile)

        If Err.Number <> 0 Then    'Fehlerbehandlung

            strSelFile = IIf(CurrLang = 0, "Fehler beim Einlesen der Lizenzdatei: ", "Error reading the license file: ") _
                            & vbCrLf & vbCrLf & strCurrFile _
                            & vbCrLf & strNewFile

            Beep()

            MsgBox(strSelFile & vbCrLf & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, txtTitel)

            GoTo DoneDone

        End If

        ' A result of 0 leads to the success message, and -4 starts the rollback below.
        Dim errNum As Object = InitLICInfos(False)

        ' Skipped in the installation state, where the dialog just hides.
        If errNum = 0 And Not bKillLIC Then

            strSelFile = IIf(CurrLang = 0, "Neue Lizenzdatei wurde eingebunden", "New license file assigned")

            If strBackupNum <> "" Then

                strSelFile = strSelFile & IIf(CurrLang = 0, " - eine Sicherheitskopie der vorherigen Lizenz finden Sie unter" _
                                                       & vbCrLf & vbCrLf & PathOnly(strBackupNum) _
                                                       & vbCrLf & vbCrLf & "in der Datei '" & NameOnly(strBackupNum) & "'...",
                                                           " - a backup of the previous license was created in" _
                                                       & vbCrLf & vbCrLf & PathOnly(strBackupNum) _
                                                       & vbCrLf & vbCrLf & "as file '" & NameOnly(strBackupNum) & "'...")

            Else

                strSelFile = strSelFile & "..."

            End If

            MsgBox(strSelFile, MsgBoxStyle.Information, txtTitel)

        ElseIf errNum = -4 Then

            ' Deletes the copied file. If a backup was made in this call, it is copied back and
            ' reloaded; otherwise no licence file remains.
            Err.Clear()
            Kill(LICFilePath() & "obvato word-flass.lic")

            If strBackupNum <> "" Then

                Err.Clear()

                FileCopy(strBackupNum, strNewFile)

                errNum = InitLICInfos(True)

                If Err.Number = 0 Then WriteLOG("Old LIC back in place: " & strNewFile)

            End If

            Err.Clear()

        End If

        ' Reached only after a file was copied in; the cancelled and failed paths jump past it and
        ' leave the dialog open.
        Me.Hide()

DoneDone:

        NoTimerCheck = False

        ' Light, gratis and demo versions allow 5 active users, and enterprise has no limit.
        ' Otherwise intLicType is the seat count, so a 10-user licence is flagged once 11 users
        ' are active.
        If LightVers Or GratisVers Or DemoVers Then

            m_TooFewLICs = (Messages.Count > 5)

        ElseIf EnterpriseVers Then

            m_TooFewLICs = False

        Else

            m_TooFewLICs = (Messages.Count > LICInfos.intLicType)

        End If

        m_UsedLICs = Messages.Count

        UpdateLICInfos()

        UpdateList()

    End Sub

    '
    ' UpdateLICInfos() - Zeigt Lizenztyp, Registrierung und Status im Dialog an:
    '
    Public Sub UpdateLICInfos()
        ' Each step is independent, and a failing control access is skipped.
        On Error Resume Next

        Dim strTemp As String
        Dim strLICPath As String
        Dim wf As Single
        Dim i As Long
        Dim strOrderDOC As String

        'Zeige ob all-user install oder current-user Vorlagen-Setup:
        strTemp = AddSlash(My.Application.Info.DirectoryPath) & "AllUserInstall.txt"

        ' A marker file next to the executable selects AU, and its absence means CU.
        If Dir(strTemp) <> "" Then

            lblCUAU.Text = "AU"

        Else

            lblCUAU.Text = "CU"

        End If

        ttToolTips.SetToolTip(lblCUAU, AppDataPath)

        'Lizenzdatei-Status:
        strLICPath = LICFilePath()

        ttToolTips.SetToolTip(lblLICPath, strLICPath)

        ' Line1's width is the unit for the registration labels. They double it in the
        ' installation state, when the user list is hidden.
        wf = Line1.Width

        ' Type -1 is the installation state, which hides the active-user list, its LEDs, the
        ' refresh button and the domain.
        lblActUser.Visible = LICInfos.intLicType <> -1

        lvActive.Visible = LICInfos.intLicType <> -1

        ' Looks up imgLEDs_1 to imgLEDs_5 by name in the form's top-level Controls.
        For i = 1 To 5

            Controls("imgLEDs_" & i).Visible = LICInfos.intLicType <> -1

        Next

        btnUpdateAct.Visible = LICInfos.intLicType <> -1

        lblDomain.Visible = LICInfos.intLicType <> -1

        lblReg.Width = IIf(LICInfos.intLicType = -1, wf * 2, wf)
        lblRegTxt.Width = IIf(LICInfos.intLicType = -1, wf * 2, wf)

        ' Only the flag of the other language is shown: flag 0 switches to language 0 and appears
        ' while language 1 is active.
        imgFlag_0.Visible = (LICInfos.intLicType = -1) And (CurrLang = 1)
        imgFlag_1.Visible = (LICInfos.intLicType = -1) And (CurrLang = 0)

        btnDone.Text = IIf(LICInfos.intLicType <> -1, IIf(CurrLang = 0, "Schließen", "Close"),
                                    IIf(CurrLang = 0, "Abbrechen", "Cancel"))

        lblRegTxt.Text = IIf(LICInfos.intLicType = -1, IIf(CurrLang = 0, "Hinweis zum weiteren Vorgehen:", "Notes on further steps:"),
                                    IIf(CurrLang = 0, "Registriert für:", "Registered to:"))

        btnOrder.Text = IIf(CurrLang = 0, "Vollversion bestellen", "Order full version")

        ' The order button appears when the BestellDOC setting, or failing that the BestellURL
        ' setting, is non-empty.
        strOrderDOC = GetSetting("DranoNia", "WdFLAss", "BestellDOC", "")

        If strOrderDOC = "" Then

            strOrderDOC = GetSetting("DranoNia", "WdFLAss", "BestellURL", "")

        End If

        btnOrder.Visible = (strOrderDOC <> "")

        ' Type codes are -1 installation, 0 demo, 251 light, 252 five-user gratis, 255 enterprise
        ' and 1 single user. Any other value is a network seat count, so 10 shows "10 user
        ' license/Network".
        Select Case LICInfos.intLicType

            Case -1    ' Installation:

                lblLicense.Text = "Installation"

                If CurrLang = 0 Then

                    strTemp = "Dies ist der erste Aufruf des Add-Ins '" & "DranoNia Falz && Lochmarken-Assistent" _
                                    & "'." & vbCrLf & vbCrLf & "Zunächst ist die notwendige Lizenzdatei einzubinden, die Sie per E-Mail erhalten " _
                                    & "und auf Ihrer Festplatte gespeichert haben. Klicken Sie nun auf 'Lizenzdatei einlesen', " _
                                    & "um diese Datei zu lokalisieren." & vbCrLf & vbCrLf & "Sollte Ihnen diese Datei (obvato word-flass.lic) nicht " _
                                    & "vorliegen oder ist sie noch nicht auf der Festplatte gespeichert, klicken Sie jetzt auf " _
                                    & "'Abbrechen' und stellen Sie die Verfügbarkeit der Datei sicher. Die Installation wird dann " _
                                    & "beim nächsten Start von " & GetApplicationName() & " fortgesetzt..."

                Else

                    strTemp = "This is the first start of '" & "DranoNia FL Wizard" _
                                    & "'." & vbCrLf & vbCrLf & "In the first step it's necessary to read the requiered " _
                                    & "license file you've got by email and that you've saved to your harddisk. Click on 'Read license file' " _
                                    & "now to locate this file." & vbCrLf & vbCrLf & "If this file (obvato word-flass.lic) isn't available right now click on " _
                                    & "'Cancel' and make it available on your harddisk. The installation will continoue next time you start " _
                                    & GetApplicationName() & "..."

                End If

                ' The installation text fills the registration label, and GetRegInfos is not
                ' called in this case.
                lblReg.Text = strTemp

                Beep()

            Case 0    ' Demoversionlizenz:

                lblLicense.Text = IIf(CurrLang = 0, "Test-Version", "Evaluation version")
                GetRegInfos()

            Case 251  'Light-Version

                lblLicense.Text = IIf(CurrLang = 0, "Light-Version", "Light Version")
                GetRegInfos()

            Case 252  ' 5er GratisTools

                lblLicense.Text = IIf(CurrLang = 0, "5er-Lizenz Gratistools", "5 user gratis tools")
                GetRegInfos()

            Case 255  ' Enterprise

                lblLicense.Text = IIf(CurrLang = 0, "Enterprise-Lizenz", "Enterprise license")
                GetRegInfos()

            Case 1    ' Einzelplatz:

                lblLicense.Text = IIf(CurrLang = 0, "Einzelplatzlizenz", "Single user license")
                GetRegInfos()

            Case Else  ' Netzwerklizenz

                lblLicense.Text = CStr(LICInfos.intLicType) & IIf(CurrLang = 0, "er-Lizenz/Netzwerk", " user license/Network")
                GetRegInfos()

        End Select

    End Sub

    ''' <summary>
    ''' Fills lblReg from LICInfos: the address block and serial number for non-demo types, and the
    ''' address block plus the remaining or expired evaluation time for type 0.
    ''' </summary>
    Public Sub GetRegInfos()
        On Error Resume Next

        Dim strTemp As String

        If LICInfos.intLicType <> 0 Then

            lblReg.Text = Trim(LICInfos.strUserName) & vbCrLf &
                          Trim(LICInfos.strUserCompany) & vbCrLf &
                          Trim(LICInfos.strUserStreet) & vbCrLf & vbCrLf &
                          Trim(LICInfos.strUserCity) & vbCrLf & vbCrLf &
                          Trim(LICInfos.strSerNum)

        Else

            ' Zero or negative days count as expired.
            If LICInfos.intDaysLeft <= 0 Then

                strTemp = IIf(CurrLang = 0, "Testphase abgelaufen", "Evaluation period expired")

            Else

                strTemp = IIf(CurrLang = 0, "Noch " & LICInfos.intDaysLeft & " Tag(e) Testzeit",
                                            LICInfos.intDaysLeft & " day(s) evaluation time left")

                ' The expiry date is added only when it is set and does not start with "??".
                If Not (LICInfos.strExpires = "") And Not (Strings.Left(LICInfos.strExpires, 2) = "??") Then

                    strTemp = strTemp & vbCrLf & IIf(CurrLang = 0, " (Ablauf am ", " (Expires on ") _
                                      & LICInfos.strExpires & ")"

                End If

            End If

            lblReg.Text = Trim(LICInfos.strUserName) & vbCrLf &
                          Trim(LICInfos.strUserCompany) & vbCrLf &
                          Trim(LICInfos.strUserStreet) & vbCrLf &
                          Trim(LICInfos.strUserCity) & vbCrLf & vbCrLf &
                          strTemp & "..."

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the list view from Messages, then updates the caption count and the seat LEDs from
    ''' m_TooFewLICs.
    ''' </summary>
    Public Sub UpdateList()
        On Error Resume Next

        Dim itmTemp As ListViewItem
        Dim i As Integer

        lvActive.Items.Clear()

        ' With no entries the list is left empty, and the caption and LEDs keep their previous
        ' state.
        If Messages.Count = 0 Then

            Exit Sub

        End If

        For i = 1 To Messages.Count

            itmTemp = New ListViewItem

            With itmTemp

                ' The members are reached late-bound, which Option Strict Off allows.
                .Text = Messages.Item(i).strUserName

                .SubItems.Add(Messages.Item(i).strCompName)
                .SubItems.Add(Format(Messages.Item(i).dtLoggedOn, "dd.MM.yyyy HH:mm"))

            End With

            lvActive.Items.Add(itmTemp)

        Next i

        ' Fits the date column to its content after the rows are in.
        lvActive.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)

        lblActUser.Text = IIf(CurrLang = 0, "Aktive Anwender", "Currently active") _
                           & " (" & CStr(Messages.Count) & "):"

        DoUpdate = False
        AutoUpdate = True

        ' More users than allowed gives a red LED 4 and a grey LED 1; otherwise LED 4 is grey and
        ' LED 1 is green.
        If m_TooFewLICs Then

            imgLEDs_4.Image = ilLEDs.Images("Rot")
            imgLEDs_1.Image = ilLEDs.Images("Grau")

        Else

            imgLEDs_4.Image = ilLEDs.Images("Grau")
            imgLEDs_1.Image = ilLEDs.Images("Grün")

        End If

        Err.Clear()

    End Sub

    Private Sub imgFlag_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgFlag_0.Click

        SwitchLanguage(0)

    End Sub

    Private Sub imgFlag_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgFlag_1.Click

        SwitchLanguage(1)

    End Sub

    ''' <summary>
    ''' Stores the choice with SaveSetting so it persists, then reloads the title, the control texts
    ''' and the licence texts.
    ''' </summary>
    Public Sub SwitchLanguage(ByVal SwitchToWhich As Integer)
        On Error Resume Next

        '
        ' Die aktuell eingestellte Sprache umschalten...
        '
        CurrLang = SwitchToWhich

        SaveSetting("DranoNia", "WdFLAss", "CurrLang", CStr(SwitchToWhich))

        GetTitleText()

        Me.Text = txtTitel & IIf(CurrLang = 0, " · Lizenz", " · License")

        TranslateControls(Me.Controls, ttToolTips)

        UpdateLICInfos()

    End Sub

    ''' <summary>
    ''' Rebroadcasts this instance's logon on every tick so that other instances learn of it, with
    ''' the session time kept constant. DebuggerStepThrough keeps the debugger from stepping into it
    ''' on every tick.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub TimerSend_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSend.Tick
        On Error Resume Next

        Dim MsgBin() As Byte
        Dim lngN As Integer
        Dim hpipe As Integer
        Dim WriteResult As Integer
        Dim strMsg As String

        If NoTimerCheck Then

            Exit Sub

        End If

        ' Uses the same layout as the logoff message, but the action field is "logon|" followed by
        ' the session start in General Date format.
        strMsg = Format(Now, "yyyyMMddHHmmss") & vbNullChar _
                    & strUserName & vbNullChar _
                    & strCompName & vbNullChar _
                    & "WdFLAss" & vbNullChar _
                    & "logon|" & Format(LogOnDateTime, "General Date") & vbNullChar

        ReDim MsgBin(Len(strMsg) - 1)

        MsgBin = System.Text.Encoding.Default.GetBytes(strMsg)

        hpipe = CreateFile("\\*\mailslot\WdFLAss", GENERIC_WRITE, FILE_SHARE_READ, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)

        ' If the broadcast target cannot be opened, a blue LED 3 and a grey LED 1 show that
        ' presence is not being announced. The next tick tries again.
        If hpipe = INVALID_HANDLE_VALUE Then

            imgLEDs_3.Image = ilLEDs.Images("Blau")
            imgLEDs_1.Image = ilLEDs.Images("Grau")

            Exit Sub

        End If

        WriteResult = WriteFile(hpipe, MsgBin, UBound(MsgBin), lngN, 0)

        CloseHandle(hpipe)

        Err.Clear()

    End Sub

    ''' <summary>
    ''' Drains the local slot on each tick and keeps Messages as the set of user/computer pairs
    ''' whose last message was a logon.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub TimerCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheck.Tick

        Dim Msg() As Byte
        Dim intNumBytesRead As Integer
        Dim intNextSize As Integer
        Dim intMessageCount As Integer
        Dim tmpMessage As clsLicense
        Dim blnUserFound As Boolean
        Dim intUserFound As Integer
        Dim DoResize As Boolean
        Dim strTmp As String
        Dim lngResult As Integer

        On Error Resume Next

        If NoTimerCheck Then

            Exit Sub

        End If

        ' A closed or failed slot stops this timer, and only InitDialog turns it back on, and only
        ' for a valid handle.
        If hSlot = INVALID_HANDLE_VALUE Then

            TimerCheck.Enabled = False

            Exit Sub

        End If

        ' A return of zero means the query failed, so the timer stops and the blue and grey LEDs
        ' show it.
        If GetMailslotInfo(hSlot, 0, intNextSize, intMessageCount, 0) = 0 Then

            imgLEDs_3.Image = ilLEDs.Images("Blau")
            imgLEDs_1.Image = ilLEDs.Images("Grau")

            TimerCheck.Enabled = False

            Exit Sub

        End If

        'Array nach Slot-Messages durchsuchen:
        '
        While intMessageCount > 0

            ' Stops mid-drain when tracking is paused; unread messages stay in the slot for a
            ' later tick.
            If NoTimerCheck Then

                Exit While

            End If

            intMessageCount = intMessageCount - 1

            ' The buffer is sized from the next-message size that GetMailslotInfo reported.
            ReDim Msg(intNextSize - 1)

            strTmp = "NS: " & CStr(intNextSize)

            lngResult = ReadFile(hSlot, Msg, intNextSize, intNumBytesRead, 0)

            tmpMessage = New clsLicense

            tmpMessage.ParseMessage(Msg)

            ' Messages with another slot ID are dropped.
            If tmpMessage.strSlotID <> "WdFLAss" Then

                GoTo NextMessage

            End If

            'Check ob Name bereits in Array enthalten ist:
            '
            blnUserFound = False 'Nicht gefunden
            ' The 1-based position of the entry being compared, used with Collection.Remove.
            intUserFound = 1

            For Each i As clsLicense In Messages

                If NoTimerCheck Then

                    Exit For

                End If

                ' Users match on both names, so one user on two computers holds two entries.
                If (i.strUserName = tmpMessage.strUserName) And (i.strCompName = tmpMessage.strCompName) Then

                    blnUserFound = True    'Gefunden

                    ' A repeated logon leaves the existing entry, including its logon time,
                    ' unchanged.
                    If tmpMessage.strAction = "logon" Then

                        Exit For

                    Else

                        ' Any other action removes the entry. Exit For follows at once, so the
                        ' enumeration does not continue over the changed collection.
                        Messages.Remove(intUserFound)

                        DoResize = True

                        Exit For

                    End If

                End If

                intUserFound = intUserFound + 1
            Next

            ' An unknown sender is added only on logon; a logoff from someone not listed is
            ' ignored.
            If Not blnUserFound Then  'Nicht gefunden:

                If tmpMessage.strAction <> "logon" Then

                    GoTo NextMessage

                End If

                Messages.Add(tmpMessage)

                DoResize = True

            End If

NextMessage:

            tmpMessage = Nothing

        End While

        ' Applies the same seat rule as btnReadLicense_Click, now against the freshly drained
        ' collection.
        If LightVers Or GratisVers Or DemoVers Then

            m_TooFewLICs = (Messages.Count > 5)

        ElseIf EnterpriseVers Then

            m_TooFewLICs = False

        Else

            m_TooFewLICs = (Messages.Count > LICInfos.intLicType)

        End If

        m_UsedLICs = Messages.Count

        ' Rebuilds the list only when the form is visible and the collection changed during this
        ' tick.
        If Me.Visible And DoResize And AutoUpdate Then

            UpdateList()

        End If

    End Sub

    Sub DisableCloseButton(ByVal hwnd As IntPtr)

        ' Get the handle of the form's System menu.
        Dim SysMenuHndl As IntPtr = GetSystemMenu(hwnd, False)

        ' Determine the number of items in the menu.
        Dim ItemCount As Integer = GetMenuItemCount(SysMenuHndl)

        ' Delete the "Close" menu item and the separator bar
        ' above it.
        RemoveMenu(SysMenuHndl, ItemCount - 1, MF_DISABLED Or MF_BYPOSITION)
        ' The higher position is removed first, so the lower position still points to the
        ' separator. With 7 items, position 6 goes first and then position 5.
        RemoveMenu(SysMenuHndl, ItemCount - 2, MF_DISABLED Or MF_BYPOSITION)

        ' Redraw the menu bar to reflect the elimination of the close box.
        DrawMenuBar(hwnd)

    End Sub

    Private Sub btnOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrder.Click

        procShowOrder()

    End Sub

    Private Sub lblReg_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReg.DoubleClick

        ' A double-click with Ctrl and Shift held shows the install date from LICInfos.
        If My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.ShiftKeyDown Then

            MsgBox(LICInfos.strInstDate)

        End If

    End Sub

End Class
