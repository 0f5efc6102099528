Imports System.Runtime.InteropServices
Imports System.Reflection

Module modOBVATOSubs
    ''' <summary>
    ''' TranslateControls multiplies this value into indexes of the pipe-separated control tags
    ''' (CurrLang * 2, CurrLang * tab count), so only values whose tag parts exist can be used.
    ''' GetTitleText has to run again after a change so the title and program-name globals follow
    ''' it.
    ''' </summary>
    Public CurrLang As Byte = lngDeutsch 'Language ID: 0=Deutsch, 1=Englisch 
    Public LangChanged As Boolean = False

    ''' <summary>
    ''' Gate for WriteLOG: while this is False, only messages starting with "!" reach the log file.
    ''' TranslateControls sets it True briefly to force an entry and then restores the old value.
    ''' </summary>
    Public DoProto As Boolean = False
    Public DoQuickInfos As Boolean = True
    Public ExitAddin As Boolean = False

    Public gstrOffBitness As String = "/32 Bit" 'default: 32-Bit

    Private Const ERROR_SUCCESS As Short = 0
    Private Const MAX_DOMAIN_NAME_LEN As Short = 128
    Private Const MAX_HOSTNAME_LEN As Short = 128
    Private Const MAX_SCOPE_ID_LEN As Short = 256

    ''' <summary>
    ''' VBFixedArray(15) declares bounds 0 to 15, i.e. 16 bytes. The array field stays Nothing until
    ''' Initialize runs ReDim, so Initialize is needed before the structure is filled or marshalled.
    ''' </summary>
    Private Structure IP_ADDRESS_STRING
        <VBFixedArray(15)> Public IpAddr() As Byte

        Public Sub Initialize()
            ReDim IpAddr(15)
        End Sub
    End Structure

    Private Structure IP_MASK_STRING
        <VBFixedArray(15)> Public IpMask() As Byte

        Public Sub Initialize()
            ReDim IpMask(15)
        End Sub
    End Structure

    Private Structure IP_ADDR_STRING
        Public dwNext As Integer
        Public IpAddress As IP_ADDRESS_STRING
        Public IpMask As IP_MASK_STRING
        Public dwContext As Integer
        Public Sub Initialize()
            IpAddress.Initialize()
            IpMask.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Each byte array is declared with upper bound MAX + 3, which gives MAX + 4 elements; for the
    ''' host name that is upper bound 131 and 132 bytes in total.
    ''' </summary>
    Private Structure FIXED_INFO
        <VBFixedArray(MAX_HOSTNAME_LEN + 3)> Public HostName() As Byte
        <VBFixedArray(MAX_DOMAIN_NAME_LEN + 3)> Public DomainName() As Byte
        Public CurrentDnsServer As IP_ADDR_STRING
        Public DnsServerList As IP_ADDR_STRING
        Public NodeType As Integer
        <VBFixedArray(MAX_SCOPE_ID_LEN + 3)> Public ScopeId() As Byte
        Public EnableRouting As Integer
        Public EnableProxy As Integer
        Public EnableDns As Integer

        Public Sub Initialize()
            ReDim HostName(MAX_HOSTNAME_LEN + 3)
            ReDim DomainName(MAX_DOMAIN_NAME_LEN + 3)
            ReDim ScopeId(MAX_SCOPE_ID_LEN + 3)
        End Sub
    End Structure
    Private Declare Function GetNetworkParams Lib "iphlpapi.dll" (ByRef pFixedInfo As FIXED_INFO, ByRef pOutBufLen As Integer) As Integer

    Private Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Const WM_KILLFOCUS As Long = &H8&
    Public Declare Function GetActiveWindow Lib "user32" () As Integer

    ''' <summary>
    ''' ShellExecute reports failure with return values of 32 or less. These two share the values 2
    ''' and 3 with SE_ERR_FNF and SE_ERR_PNF; in ShellEx the earlier Case for each value takes it,
    ''' and both give the same error number and text.
    ''' </summary>
    Private Const ERROR_FILE_NOT_FOUND = 2&
    Private Const ERROR_PATH_NOT_FOUND = 3&
    Private Const ERROR_BAD_FORMAT = 11&
    Private Const SE_ERR_ACCESSDENIED = 5     '  access denied
    Private Const SE_ERR_ASSOCINCOMPLETE = 27
    Private Const SE_ERR_DDEBUSY = 30
    Private Const SE_ERR_DDEFAIL = 29
    Private Const SE_ERR_DDETIMEOUT = 28
    Private Const SE_ERR_DLLNOTFOUND = 32
    Private Const SE_ERR_FNF = 2      '  file not found
    Private Const SE_ERR_NOASSOC = 31
    Private Const SE_ERR_OOM = 8      '  out of memory
    Private Const SE_ERR_PNF = 3      '  path not found
    Private Const SE_ERR_SHARE = 26

    Public Enum eShellShowConstants
        essSW_HIDE = 0
        essSW_MAXIMIZE = 3
        essSW_MINIMIZE = 6
        essSW_SHOWMAXIMIZED = 3
        essSW_SHOWMINIMIZED = 2
        essSW_SHOWNORMAL = 1
        essSW_SHOWNOACTIVATE = 4
        essSW_SHOWNA = 8
        essSW_SHOWMINNOACTIVE = 7
        essSW_SHOWDEFAULT = 10
        essSW_RESTORE = 9
        essSW_SHOW = 5
    End Enum

    ''' <summary>
    ''' The structure is passed by reference so the call can write results such as hInstApp and
    ''' hProcess back into the caller's copy; cbSize has to hold the structure size first.
    ''' </summary>
    Public Declare Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteExA" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Integer
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" _
                                         (ByVal hWnd As Integer, _
                                          ByVal lpOperation As String, _
                                          ByVal lpFile As String, _
                                          ByVal lpParameters As String, _
                                          ByVal lpDirectory As String, _
                                          ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' A second declaration of the same ShellExecuteA entry point. lpParameters is an IntPtr here,
    ''' so ShellEx can pass IntPtr.Zero, a null pointer, instead of a string.
    ''' </summary>
    Public Declare Function ShellExecuteForExplore Lib "shell32.dll" Alias "ShellExecuteA" _
                                    (ByVal hWnd As IntPtr, ByVal lpOperation As String, _
                                    ByVal lpFile As String, ByVal lpParameters As IntPtr, _
                                    ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Starts sFile through the shell with the given verb and returns True on success. On failure
    ''' it maps the ShellExecute return code to a VB runtime error number and message and raises it
    ''' with txtProgName as source. Because On Error Resume Next is active, that raise only sets
    ''' Err, and execution goes on to Return False.
    ''' </summary>
    Public Function ShellEx(ByVal sFile As String, _
                            Optional ByVal eShowCmd As eShellShowConstants = eShellShowConstants.essSW_SHOWNORMAL, _
                            Optional ByVal sParameters As String = "", _
                            Optional ByVal sDefaultDir As String = "", _
                            Optional ByVal sOperation As String = "open", _
                            Optional ByVal Owner As Integer = 0) _
                           As Boolean
        Dim lErrNum As Long
        Dim lRetVal As Long
        Dim sError As String

        On Error Resume Next

        ' if sFile is an exe then control the window state
        If InStr(UCase$(sFile), ".EXE") Then
            eShowCmd = eShellShowConstants.essSW_HIDE
        End If

        ' With neither parameters nor a directory, the null-pointer declaration is used and the
        ' show command is always SW_SHOWNORMAL, so eShowCmd, including the hide set above, has no
        ' effect in this branch.
        If (sParameters = "") And (sDefaultDir = "") Then
            lRetVal = ShellExecuteForExplore(Owner, sOperation, sFile, IntPtr.Zero, 0, SW_SHOWNORMAL)
        Else
            lRetVal = ShellExecute(Owner, sOperation, sFile, sParameters, sDefaultDir, eShowCmd)
        End If
        ' Return values above 32 mean success, and a negative value is accepted as success too.
        ' Example: a return of 42 gives True; a return of 2 falls to the Else branch and becomes
        ' error 53 "File not found".
        If lRetVal < 0 Or lRetVal > 32 Then 'All went well
            Return True
        Else 'Critical Error
            ' Default number for codes without a VB counterpart, kept by the Cases that set only
            ' sError. Example: a return of 31 (no association) raises vbObjectError + 1048 + 31 =
            ' vbObjectError + 1079.
            lErrNum = vbObjectError + 1048 + lRetVal

            Select Case lRetVal
                ' A return of 0 means the system ran out of memory or resources, so it maps to VB
                ' error 7 like SE_ERR_OOM.
                Case 0
                    lErrNum = 7
                    sError = "Out of memory"
                Case SE_ERR_FNF
                    lErrNum = 53
                    sError = "File not found"
                Case SE_ERR_PNF
                    lErrNum = 76
                    sError = "Path not found"
                Case ERROR_BAD_FORMAT
                    sError = "Executable file invalid or corrupt"
                Case SE_ERR_ACCESSDENIED
                    lErrNum = 75
                    sError = "Path/file access error"
                Case SE_ERR_ASSOCINCOMPLETE
                    sError = "File type does not have a valid executable association"
                Case SE_ERR_DDEBUSY
                    lErrNum = 285
                    sError = "File could not be opened, the target application is busy, try again later"
                Case SE_ERR_DDEFAIL
                    lErrNum = 285
                    sError = "File could not be opened, DDE transaction failed, try again later"
                Case SE_ERR_DDETIMEOUT
                    lErrNum = 286
                    sError = "File could not be opened, time out, try again later"
                Case SE_ERR_DLLNOTFOUND
                    lErrNum = 48
                    sError = "Specified DLL not found"
                Case ERROR_FILE_NOT_FOUND
                    lErrNum = 53
                    sError = "File not found"
                Case SE_ERR_NOASSOC
                    sError = "No application is associated with this file type"
                Case SE_ERR_OOM
                    lErrNum = 7
                    sError = "Out of memory"
                Case ERROR_PATH_NOT_FOUND
                    lErrNum = 76
                    sError = "Path not found"
                Case SE_ERR_SHARE
                    lErrNum = 75
                    sError = "Sharing violation occurred"
                Case Else
                    sError = "An error occurred when trying to open or print the selected file"
            End Select

            Err.Raise(CInt(lErrNum), txtProgName, sError)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Pumps the pending window messages of the current thread so the UI repaints and handles input
    ''' during long work. Any exception from that processing is swallowed with a beep. Calls to
    ''' DoEvents inside this module resolve to this routine.
    ''' </summary>
    Public Sub DoEvents()
        Try
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    Public Function EscKey() As Boolean
        On Error Resume Next
    End Function

    Private Const SC_CLOSE As Integer = &HF060&
    Private Const MF_GRAYED As Integer = &H1&

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As IntPtr, ByVal bRevert As Integer) As IntPtr
    Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Integer
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Long) As Integer

    Public Const SW_HIDE = 0
    Public Const SW_MAXIMIZE = 3
    Public Const SW_MINIMIZE = 6
    Public Const SW_NORMAL = 1
    Public Const SW_SHOW = 5
    Public Const SW_RESTORE = 9
    Public Const SW_SHOWMAXIMIZED = 3
    Public Const SW_SHOWMINIMIZED = 2
    Public Const SW_SHOWMINNOACTIVE = 7
    Public Const SW_SHOWNA = 8
    Public Const SW_SHOWNOACTIVATE = 4
    Public Const SW_SHOWNORMAL = 1

    ''' <summary>
    ''' These flags are combined with Or into PlaySound's dwFlags. PlayWave defaults to SND_ASYNC
    ''' alone, so the call returns before the sound ends.
    ''' </summary>
    Public Const SND_ALIAS As Integer = &H10000            ' name is a WIN.INI [sounds] entry
    Public Const SND_ALIAS_ID As Integer = &H110000        ' name is a WIN.INI [sounds] entry identifier
    Public Const SND_APPLICATION As Integer = &H80         ' sound is played using an application-specific association
    Public Const SND_ASYNC As Integer = &H1                ' play asynchronously
    Public Const SND_FILENAME As Integer = &H20000         ' name is a file name
    Public Const SND_LOOP As Integer = &H8                 ' loop the sound until next sndPlaySound
    Public Const SND_MEMORY As Integer = &H4               ' lpszSoundName points to a memory file
    Public Const SND_NODEFAULT As Integer = &H2            ' silence not default, if sound not found
    Public Const SND_NOSTOP As Integer = &H10              ' don't stop any currently playing sound
    Public Const SND_NOWAIT As Integer = &H2000            ' don't wait if the driver is busy
    Public Const SND_PURGE As Integer = &H40               ' purge non-static events for task
    Public Const SND_RESOURCE As Integer = &H40004         ' name is a resource name or atom
    Public Const SND_SYNC As Integer = &H0                 ' play synchronously (default)

    Public Declare Function PlaySound Lib "winmm.dll" _
                                      Alias "PlaySoundA" _
                                      (ByVal lpszName As String, _
                                       ByVal hModule As Int32, _
                                       ByVal dwFlags As Int32) _
                                      As Int32

    ''' <summary>
    ''' Late-bound host object: GetApplicationName reads its Name, GetApplicationVersion its
    ''' Version, and SwitchToAddIn enumerates its COMAddIns. While it is Nothing, the name is "" and
    ''' the version comes from this assembly.
    ''' </summary>
    Public gobjApplication As Object
    Public gobjAssy As System.Reflection.Assembly

    ''' <summary>
    ''' Builds the per-user data folder. GetTitleText runs first so txtProgName matches CurrLang.
    ''' The folder below ApplicationData is a fixed vendor folder plus "&lt;host name&gt;
    ''' &lt;program name&gt;\" and is created if missing. The result always ends with a backslash,
    ''' which WriteLOG relies on when it appends the log file name.
    ''' </summary>
    Public Function AppDataPath() As String
        On Error Resume Next

        GetTitleText()
        Dim strPath As String = AddSlash(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData))
        strPath &= "DranoNia\" & GetApplicationName & " " & txtProgName & "\"
        CreatePathDirs(strPath)

        Return strPath
    End Function

    ''' <summary>
    ''' Appends a backslash unless the path already ends with one: "C:\Temp" becomes "C:\Temp\". The
    ''' first assignment is the result both for an already-terminated path and for blank input,
    ''' which comes back unchanged ("" gives "").
    ''' </summary>
    Public Function AddSlash(ByVal aPath As String) As String
        AddSlash = aPath
        If Trim(aPath) = "" Then
        ElseIf Right(aPath, 1) <> "\" Then
            Return aPath & "\"
        End If
    End Function
    ''' <summary>
    ''' Builds the localized window title from the edition flags. As a side effect it sets the
    ''' globals txtTitel, txtCmdBar, txtProgName and DOCFile, which message boxes, AppDataPath,
    ''' ShowHelp and ShellEx read. It returns no value, so it is called for those side effects and
    ''' must run again after CurrLang changes.
    ''' </summary>
    Public Function GetTitleText() As String
        On Error Resume Next

        Dim strTitel As String = IIf(CurrLang = 0, "DranoNia Falz & Lochmarken-Assistent", "DranoNia FL Wizard")

        ' The edition checks are nested, so only the first true flag in the order Light, Demo,
        ' Gratis, Enterprise adds a suffix. With none set, the title gets no edition suffix.
        If LightVers Then
            strTitel &= "/Light"
        Else
            If DemoVers Then
                strTitel &= "/Testversion"
            Else
                If GratisVers Then
                    strTitel &= IIf(CurrLang = 0, "/Gratis", "/Free")
                Else
                    If EnterpriseVers Then
                        strTitel &= "/Enterprise"
                    End If
                End If
            End If
        End If

        ' The network and single-user markers are exclusive too: NetVers wins, so " (N)" never
        ' appears together with " (E)" or " (S)".
        If NetVers Then
            strTitel &= " (N)"
        Else
            If SingleUserVers Then
                strTitel &= IIf(CurrLang = 0, " (E)", " (S)")
            End If
        End If

        txtTitel = strTitel & " v6.00"
        txtTitel = Replace(txtTitel, "&&", "&")
        txtCmdBar = IIf(CurrLang = 0, "DranoNia Falz & Lochmarken-Assistent", "DranoNia FL Wizard")
        txtProgName = IIf(CurrLang = 0, "Falz & Lochmarken-Assistent", "FL Wizard")
        txtProgName = Replace(txtProgName, "&&", "&")
        ' DOCFile is the base name of the manual that ShowHelp looks for, with any extension, in
        ' the program folder. It combines the localized manual word, the program name and the host
        ' name from GetApplicationName, so it differs per language and per host.
        DOCFile = IIf(CurrLang = 0, "Dokumentation", "Manual") & " DranoNia " & txtProgName & IIf(CurrLang = 0, " für ", " for ") & GetApplicationName()

    End Function
    ''' <summary>
    ''' Removes at most one trailing backslash: "C:\a\" gives "C:\a", "C:\a\\" gives "C:\a\", and ""
    ''' comes back as "".
    ''' </summary>
    Public Function SubSlash(ByVal strPath As String) As String
        If Right(strPath, 1) = "\" Then
            Return Left(strPath, Len(strPath) - 1)
        Else
            Return strPath
        End If
    End Function
    ''' <summary>
    ''' Returns the part after the last backslash by scanning from the end. "C:\a\b.txt" gives
    ''' "b.txt", a string without a backslash comes back whole, and a path ending in a backslash
    ''' gives "".
    ''' </summary>
    Public Function FilenameOnly(ByVal strFName As String) As String
        Dim tStr As String = ""
        Dim i As Integer

        With strFName
            If InStr(strFName, "\") Then
                For i = Len(strFName) To 1 Step -1
                    If Mid$(strFName, i, 1) = "\" Then Exit For
                Next i
                ' The loop stops at 1 when the only backslash is the first character, as in
                ' "\b.txt"; that case returns "" rather than "b.txt".
                If i = 1 Then Return tStr
                strFName = Mid$(strFName, i + 1)
            End If
            tStr = strFName
        End With
        Return tStr
    End Function
    ''' <summary>
    ''' Returns the last path segment after dropping one trailing backslash: "C:\a\b\" gives "b". If
    ''' no backslash is left after that, the original input is returned unchanged, so "abc\" comes
    ''' back as "abc\".
    ''' </summary>
    Public Function LastPathName(ByVal strPath As String) As String
        On Error Resume Next
        Dim strRet As String = strPath

        strPath = SubSlash(strPath)
        If InStr(strPath, "\") = 0 Then LastPathName = strRet : Exit Function
        Dim ax As Object = Split(strPath, "\")

        strRet = ax(UBound(ax))
        ' An empty last segment happens when the input ended in two backslashes: "C:\a\\" becomes
        ' "C:\a\" after SubSlash, its last split part is "", and "C:\a\" is returned.
        If strRet = "" Then
            strRet = strPath
        End If

        LastPathName = strRet
    End Function
    ''' <summary>
    ''' Directory.CreateDirectory creates every missing level and does nothing for an existing
    ''' folder. Any exception is caught by On Error Resume Next and turned into False through
    ''' Err.Number.
    ''' </summary>
    Public Function CreatePathDirs(ByVal strPath As String) As Boolean
        On Error Resume Next
        strPath = SubSlash(strPath)
        System.IO.Directory.CreateDirectory(strPath)
        Return Err.Number = 0
    End Function
    ''' <summary>
    ''' Returns the major version as a number: the text before the first dot of the host's Version,
    ''' or of this assembly's version when no host is set, so "16.0" gives 16. A failure while
    ''' reading the version returns -1; Err is cleared before a normal return.
    ''' </summary>
    Public Function GetApplicationVersion() As Integer
        On Error Resume Next
        Dim strVersion As String

        If gobjApplication Is Nothing Then
            strVersion = My.Application.Info.Version.ToString
        Else
            strVersion = gobjApplication.Version
        End If

        If Err.Number Then GetApplicationVersion = -1 : Exit Function
        If InStr(strVersion, ".") Then strVersion = Left$(strVersion, InStr(strVersion, ".") - 1)
        GetApplicationVersion = Val(strVersion)
        Err.Clear()
    End Function
    ''' <summary>
    ''' Maps the host's lower-cased Name to a fixed label by substring search. The first keyword
    ''' found in the listed order decides, so a name containing two keywords gets the earlier one's
    ''' label. An unknown host gets gstrAppName, or "Office" when that is empty.
    ''' </summary>
    Public Function GetApplicationName() As String
        On Error Resume Next
        If gobjApplication Is Nothing Then GetApplicationName = "" : Exit Function
        GetApplicationName = LCase$(gobjApplication.Name)
        ' The late-bound Name read fails when the host object has no such member; the error is
        ' caught and the name reported as "IDE".
        If Err.Number Then GetApplicationName = "IDE" : Exit Function
        If InStr(GetApplicationName, "outlook") Then
            GetApplicationName = "Outlook"
        ElseIf InStr(GetApplicationName, "word") Then
            GetApplicationName = "Word"
        ElseIf InStr(GetApplicationName, "excel") Then
            GetApplicationName = "Excel"
        ElseIf InStr(GetApplicationName, "access") Then
            GetApplicationName = "Access"
        ElseIf InStr(GetApplicationName, "frontpage") Then
            GetApplicationName = "FrontPage"
        ElseIf InStr(GetApplicationName, "powerpoint") Then
            GetApplicationName = "PowerPoint"
        Else
            If gstrAppName <> "" Then GetApplicationName = gstrAppName Else GetApplicationName = "Office"
        End If
    End Function
    ''' <summary>
    ''' Shortens str to fit the control width less a 25-pixel margin by replacing its middle with
    ''' "[...]". Both sides start at half the length minus 2, and each loop pass cuts one more
    ''' character from each side. Example: a 40-character string first becomes its first 17
    ''' characters, "[...]" and its last 17. The loop also ends when the left part reaches 0
    ''' characters.
    ''' </summary>
    Public Function AdjustedPath(ByVal str As String, ByVal ctrl As System.Windows.Forms.Control) As String
        Dim wCut As Integer, lStart As Integer, lEnd As Integer
        Dim cut As String = "[...]"

        On Error Resume Next

        wCut = GetTextWidth(cut, ctrl)
        If (GetTextWidth(str, ctrl) + wCut) > (ctrl.Width - 25) Then
            lStart = Len(str) \ 2 - 2
            lEnd = Len(str) \ 2 - 2
            Dim tmpstr As String = str
            Do While (GetTextWidth(tmpstr, ctrl) + wCut) > (ctrl.Width - 25) And lStart > 0
                lStart = lStart - 1
                lEnd = lEnd - 1
                ' Rebuilding from the previous tmpstr still yields the original head and tail,
                ' because the previous result starts with the original first lStart + 1 characters
                ' and ends with the original last lEnd + 1.
                tmpstr = Left$(tmpstr, lStart) & cut & Right$(tmpstr, lEnd)
            Loop
            Return tmpstr

        Else
            Return str
        End If
    End Function
    ''' <summary>
    ''' Measures sStr in the control's own font through a temporary Graphics that is disposed
    ''' afterwards. CreateGraphics runs before On Error Resume Next, so an exception there reaches
    ''' the caller.
    ''' </summary>
    Public Function GetTextWidth(ByVal sStr As String, ByVal ctrl As System.Windows.Forms.Control) As Single
        Dim g As System.Drawing.Graphics = ctrl.CreateGraphics

        On Error Resume Next

        GetTextWidth = g.MeasureString(sStr, ctrl.Font).Width
        g.Dispose()
        g = Nothing
    End Function
    Public Function GetTextSizeF(ByVal sStr As String, ByVal ctrl As System.Windows.Forms.Control) As System.Drawing.SizeF
        Dim g As System.Drawing.Graphics = ctrl.CreateGraphics

        On Error Resume Next

        GetTextSizeF = g.MeasureString(sStr, ctrl.Font)
        g.Dispose()
        g = Nothing
    End Function
    ''' <summary>
    ''' Applies the language texts stored in the Tag properties of a control tree and recurses into
    ''' every child collection. A normal control's Tag has four parts, "text|tooltip|text|tooltip"
    ''' for language 0 then 1, read at CurrLang * 2 and CurrLang * 2 + 1. A TabControl's Tag lists
    ''' all page captions for language 0, followed by all for language 1. Controls whose Tag has no
    ''' "|" are left untouched.
    ''' </summary>
    Public Sub TranslateControls(ByRef F As System.Windows.Forms.Control.ControlCollection, ByVal tt As System.Windows.Forms.ToolTip)
        Dim strTrans() As String

        Dim currCtrl As System.Windows.Forms.Control
        Dim lngCount As Long
        Dim iTab As Integer
        Dim strMsg As String = ""

        On Error Resume Next

        ' The owning form's Tag holds "caption0|caption1" and is indexed by CurrLang. TypeName
        ' returns the runtime class name, so this applies only when that name is exactly "Form".
        If TypeName(F.Owner) = "Form" Then
            If F.Owner.Tag <> "" Then
                strTrans = Split(F.Owner.Tag, "|")
                F.Owner.Text = " " & strTrans(CurrLang)
            End If
        End If

        For Each currCtrl In F

            If InStr(currCtrl.Tag, "|") = 0 Then
            Else
                strTrans = Split(currCtrl.Tag, "|")
                Select Case TypeName(currCtrl)
                    Case "TabControl"
                        With CType(currCtrl, System.Windows.Forms.TabControl)
                            For iTab = 0 To .TabPages.Count - 1
                                ' Index example: with three pages and CurrLang 1, page 2 reads
                                ' part 2 + 1 * 3 = 5. Pages with ImageIndex 0 or no ImageKey get
                                ' the plain text; other pages get two leading spaces.
                                If .TabPages.Item(iTab).ImageIndex = 0 Or .TabPages.Item(iTab).ImageKey = "" Then
                                    .TabPages.Item(iTab).Text = strTrans(iTab + CurrLang * .TabPages.Count)
                                Else
                                    .TabPages.Item(iTab).Text = "  " & strTrans(iTab + CurrLang * .TabPages.Count)
                                End If
                            Next
                        End With
                    Case Else
                        ' UBound 3 means exactly four parts. Any other count is reported instead
                        ' of applied, so a control with a malformed tag keeps its current text.
                        If UBound(strTrans) <> 3 Then
                            Beep()
                            strMsg = "Please check translation settings: " & _
                                        "(F: " & F.Owner.Name & ", " & _
                                        "C: " & currCtrl.Name & ")"
                            MsgBox(strMsg & vbNewLine & vbNewLine & "(Msg logged, send LOG file to Jonas...)", vbCritical, "An Jonas:")
                            ' DoProto is forced on for this one entry so the message is logged
                            ' even with logging off, then restored so the setting itself is
                            ' unchanged.
                            Dim tmpDoProto As Boolean = DoProto
                            DoProto = True
                            WriteLOG(strMsg)
                            DoProto = tmpDoProto
                        Else : Err.Clear()
                            currCtrl.Text = strTrans(CurrLang * 2)
                            If strTrans(1 + CurrLang * 2) <> "" Then
                                tt.SetToolTip(currCtrl, " " & strTrans(1 + CurrLang * 2))
                            End If
                        End If
                End Select
            End If

            ' Clearing Err first makes the check below reflect only the Controls.Count read. When
            ' it succeeds the method recurses, which reaches controls nested in panels, group
            ' boxes and tab pages.
            Err.Clear()

            lngCount = currCtrl.Controls.Count
            If Err.Number = 0 Then
                TranslateControls(currCtrl.Controls, tt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Centers cSub vertically against cMain only, using integer division; Left is not changed.
    ''' Example: cMain at Top 10 with Height 50 and cSub Height 20 gives cSub.Top = 10 + 30 \ 2 =
    ''' 25.
    ''' </summary>
    Public Sub CenterControls(ByVal cMain As System.Windows.Forms.Control, ByVal cSub As System.Windows.Forms.Control)
        cSub.Top = cMain.Top + (cMain.Height - cSub.Height) \ 2
    End Sub
    ''' <summary>
    ''' Appends a timestamped line to ErrorLOG.txt in the AppDataPath folder, but only when DoProto
    ''' is True or the message starts with "!". Special messages: "del" deletes the log file, "^"
    ''' writes 75 carets plus an extra line break, and "-" or "~" write 30 of that character. "del"
    ''' also needs DoProto, since it does not start with "!".
    ''' </summary>
    Public Sub WriteLOG(ByVal strMsg As String)
        Dim s As System.IO.StreamWriter
        Dim fs As System.IO.FileStream
        Dim strPath As String, strFName As String

        On Error Resume Next
        If Left$(strMsg, 1) <> "!" And Not DoProto Then Exit Sub
        On Error Resume Next

        strPath = AppDataPath()
        strFName = strPath & "ErrorLOG.txt"

        If strMsg = "del" Then
            Kill(strFName)
            Exit Sub
        ElseIf strMsg = "^" Then
            strMsg = StrDup(75, "^") & vbNewLine
        ElseIf strMsg = "-" Or strMsg = "~" Then
            strMsg = StrDup(30, strMsg)
        End If

        ' FileMode.Append creates the file when it is missing and writes at its end; closing the
        ' writer also closes the file stream.
        fs = New System.IO.FileStream(strFName, System.IO.FileMode.Append, System.IO.FileAccess.Write)
        s = New System.IO.StreamWriter(fs)
        s.WriteLine(Format$(Now, "General Date") & " - " & strMsg)
        s.Close()
        s = Nothing
        fs = Nothing
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Hands strURL to the shell with the "open" verb, so web addresses, mailto links and documents
    ''' open in their associated program. A failure shows a German message box with the error text
    ''' instead of raising.
    ''' </summary>
    Public Sub runURL(ByVal strURL As String)
        Dim pInfo As New System.Diagnostics.ProcessStartInfo()


        On Error Resume Next

        With pInfo
            .Verb = "open"
            .WindowStyle = ProcessWindowStyle.Maximized
            .FileName = strURL
            .UseShellExecute = True
        End With
        System.Diagnostics.Process.Start(pInfo)
        If Err.Number Then
            Beep()
            MsgBox("Fehler beim Aufruf von '" & strURL & "':" & Err.Description, vbExclamation, txtTitel)
        End If
    End Sub

    ''' <summary>
    ''' Plays lpszName through PlaySound. The default name is a system sound name and the default
    ''' flags request asynchronous play, so the call returns at once. The function never sets its
    ''' result, so it returns Nothing.
    ''' </summary>
    Public Function PlayWave(Optional ByVal lpszName As String = "SystemAsterisk", Optional ByVal dwFlags As Int32 = SND_ASYNC) As Object

        Dim ret As Int32

        On Error Resume Next

        ret = PlaySound(lpszName, 0, dwFlags)
        ' A sound that cannot play is no error of the caller's, so Err is left clear.
        Err.Clear()

    End Function
    ''' <summary>
    ''' Shows the "not available yet" notice in the current language, wrapping a non-empty function
    ''' name in single quotes: "Export" becomes 'Export'.
    ''' </summary>
    Public Sub NochNicht(Optional ByVal strMsg As String = "")
        On Error Resume Next
        If strMsg <> "" Then strMsg = "'" & strMsg & "'"
        Beep()
        MsgBox(IIf(CurrLang = lngDeutsch, "Funktion " & strMsg & " noch nicht freigegeben...", _
                           "Function " & strMsg & " not available yet..."), MsgBoxStyle.Information, txtTitel)
    End Sub
    Public Sub ShowInfo()
        On Error Resume Next
        Dim frm As New frmKTKInfo

        frm.ShowDialog()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Looks for the manual in three places and opens the first one found. It tries the per-user
    ''' "Doku" setting read with GetSetting, then the same value under HKEY_LOCAL_MACHINE, then a
    ''' file in the program folder named DOCFile with any extension. Each step is written to the
    ''' log, which only records it with DoProto on. If nothing is found, a hint message is shown
    ''' instead.
    ''' </summary>
    Public Sub ShowHelp()
        Dim strHelpnameW16 As String

        On Error Resume Next
        strHelpnameW16 = GetSetting("DranoNia", "WdFLAss", "Doku")
        WriteLOG("HKCU/Doku: " & strHelpnameW16)
        If strHelpnameW16 = "" Then
            strHelpnameW16 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\DranoNia\WdFLAss", "Doku", "")
            WriteLOG("HKLM/Doku: " & strHelpnameW16)
        End If
        ' Dir$ returns "" for a path that does not exist, so a registry value pointing at a
        ' deleted file also falls through to the folder search.
        If strHelpnameW16 = "" Or Dir$(strHelpnameW16) = "" Then
            Dim strPath As String = AddSlash(My.Application.Info.DirectoryPath)
            WriteLOG("DOCFile: " & DOCFile)
            WriteLOG("strPath: " & strPath)
            WriteLOG("Dir$(strPath & DOCFile & '.*'): " & Dir$(strPath & DOCFile & ".*"))
            ' Dir$ with the ".*" pattern returns only the first matching file name, without its
            ' folder, so the folder is prefixed again before the check and before opening.
            strHelpnameW16 = Dir$(strPath & DOCFile & ".*")
            If strHelpnameW16 = "" Or Dir$(strPath & strHelpnameW16) = "" Then
                Dim strMsg As String
                strMsg = IIf(CurrLang = lngDeutsch, _
                            "Sie finden eine Kurz-Anleitung zu diesem Add-In im Start-Menü unter 'Programme-DranoNia'...", _
                            "You'll find a first steps documentation in 'Start-Programs-DranoNia'...")
                Beep()
                MsgBox(strMsg, MsgBoxStyle.Information, txtTitel)
                Exit Sub
            End If
            strHelpnameW16 = strPath & strHelpnameW16
        End If
        runURL(strHelpnameW16)
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Opens the order page or order document. A BestellURL setting is opened directly. Otherwise a
    ''' BestellDOC setting is handed to clsExecProg as its parameters with an empty program name,
    ''' and when EPError is set the user is offered the online shop instead. With neither setting
    ''' present, only a hint message appears.
    ''' </summary>
    Public Sub procShowOrder()
        Dim ret As MsgBoxResult
        Dim ep As New clsExecProg

        On Error Resume Next
        Dim strBestellURL As String = GetSetting("DranoNia", "WdFLAss", "BestellURL")
        If strBestellURL <> "" Then
            runURL(strBestellURL)
            Exit Sub
        Else
            Dim strBestellDOC As String = GetSetting("DranoNia", "WdFLAss", "BestellDOC")
            If strBestellDOC = "" Then
                Dim strMsg As String
                strMsg = IIf(CurrLang = 0, _
                            "Sie finden eine Bestellmöglichkeit zu diesem Add-In im Start-Menü unter 'Programme-DranoNia'...", _
                            "You'll find an order form in 'Start-Programs-DranoNia'...")
                Beep()
                MsgBox(strMsg, MsgBoxStyle.Information, txtTitel)
                Exit Sub
            Else : With ep
                    .ProgName = ""
                    .ProgParas = strBestellDOC
                    .WinMode = 3
                    .ExecProg()
                    ' The message names the document type through ExtOnly, so a document ending in
                    ' ".pdf" is shown as "PDF". Only the OK button opens the shop page through
                    ' runURL.
                    If .EPError Then
                        Dim strMsg As String
                        Beep()
                        strMsg = IIf(CurrLang = 0, _
                                    "Das Bestellformular (" & ExtOnly(strBestellDOC) & ") kann auf diesem System nicht angezeigt werden, " & _
                                    "weil die dazugehörende Anwendung nicht installiert ist - nutzen Sie statt dessen einfach die Online-Bestellung im Internet...", _
                                    "The order form (" & ExtOnly(strBestellDOC) & ") can't be displayed on this system, because " & _
                                    "the corresponding application can't be found - we'll use the internet online shop instead...")
                        ret = MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, txtTitel)
                        If ret = MsgBoxResult.Ok Then
                            runURL("http://www.shop.example/bestellung/falzassi")
                        End If
                    End If
                End With : End If
        End If
        ep = Nothing

        Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the same folder as AppDataPath, including its trailing backslash and the folder
    ''' creation.
    ''' </summary>
    Public Function LICFilePath() As String
        Dim strPath As String

        On Error Resume Next
        strPath = AppDataPath()

        Return strPath
    End Function
    ''' <summary>
    ''' Returns the file name without folder and without its last extension: "C:\a\b.tar.gz" gives
    ''' "b.tar", and "readme" stays "readme". A name whose only dot is its first character, such as
    ''' ".cfg", gives "". So does a path whose only backslash is its first character.
    ''' </summary>
    Public Function NameOnly(ByVal aFile As String) As String
        Dim tStr As String = ""
        Dim i As Integer

        With aFile
            If InStr(aFile, "\") Then
                For i = Len(aFile) To 1 Step -1
                    If Mid$(aFile, i, 1) = "\" Then Exit For
                Next i
                If i = 1 Then Return tStr
                aFile = Mid$(aFile, i + 1)
            End If
            If InStr(aFile, ".") Then
                For i = Len(aFile) To 1 Step -1
                    If Mid$(aFile, i, 1) = "." Then Exit For
                Next i
                If i = 1 Then Return tStr
                tStr = Left(aFile, i - 1)
            Else : tStr = aFile : End If
        End With
        Return tStr
    End Function
    ''' <summary>
    ''' Returns the folder part including the last backslash: "C:\a\b.txt" gives "C:\a\". Without a
    ''' backslash, or when the last backslash is the first character, the result is "".
    ''' </summary>
    Public Function PathOnly(ByVal strPath As String) As String
        Dim i As Integer
        Dim tStr As String = ""

        If InStr(strPath, "\") = 0 Then
        Else
            For i = Len(strPath) To 1 Step -1
                If Mid$(strPath, i, 1) = "\" Then Exit For
            Next i

            If i > 1 Then tStr = Left$(strPath, i)

        End If
        Return tStr
    End Function
    ''' <summary>
    ''' Returns the text after the last dot in upper case: "form.v2.pdf" gives "PDF", and a name
    ''' without a dot gives "".
    ''' </summary>
    Public Function ExtOnly(ByVal aStr As Object) As String
        Dim iPos As Integer
        Dim strExt As String = ""

        On Error Resume Next

        If InStr(aStr, ".") = 0 Then Return strExt

        iPos = InStrRev(aStr, ".")
        If iPos > 0 Then strExt = UCase(Mid(aStr, iPos + 1))

        Return strExt
    End Function
    Public Function NetworkDomainName() As String
        Dim domain As String = "???"
        Dim strU As String

        If My.Computer.Network.IsAvailable Then
            strU = System.Security.Principal.WindowsIdentity.GetCurrent().Name
            If InStr(strU, "\") Then
                domain = Left(strU, InStr(strU, "\") - 1)
            End If
        Else
            domain = "Unknown domain"
        End If

        Return domain
    End Function
    Public Function NetworkComputerName() As String

        Dim tCmp As String = "???"

        If My.Computer.Network.IsAvailable Then
            tCmp = My.Computer.Name
        Else
            tCmp = "Unknown computer"
        End If

        Return tCmp
    End Function
    Public Function NetworkUserName() As String
        Dim uname As String = "???"
        Dim strU As String

        If My.Computer.Network.IsAvailable Then
            strU = System.Security.Principal.WindowsIdentity.GetCurrent().Name
            If InStr(strU, "\") Then
                uname = Mid(strU, InStr(strU, "\") + 1)
            End If
        Else
            uname = "Unknown user"
        End If

        Return uname
    End Function
    ''' <summary>
    ''' Grays the Close entry of the form's window menu, which also disables the title-bar close
    ''' button. GetSystemMenu with bRevert 0 returns the menu for modification instead of resetting
    ''' it. Reading aForm.Handle creates the window handle if it does not exist yet.
    ''' </summary>
    Public Sub DisableCloseButton(ByVal aForm As System.Windows.Forms.Form)
        Dim R As Long
        R = GetSystemMenu(aForm.Handle, 0&)
        R = EnableMenuItem(R, SC_CLOSE, MF_GRAYED)
    End Sub
    ''' <summary>
    ''' Sorts arrStrings in place between Low and High inclusive; the array is a reference, so ByVal
    ''' still sorts the caller's array. It partitions around the middle element, with i moving up
    ''' and j down until they cross, then sorts both halves recursively. Every path returns True; a
    ''' range with High &lt;= Low returns at once.
    ''' </summary>
    Public Function QuickSortStrings(ByVal arrStrings() As String, ByVal Low As Integer, ByVal High As Integer) As Boolean
        Dim temp, pivot As Object
        Dim i, j As Integer

        If High > Low Then
            pivot = arrStrings((Low + High) \ 2)
            i = Low
            j = High
            While i <= j
                ' Both elements are on the wrong side, so they swap and both indexes advance.
                ' Elements equal to the pivot count as misplaced on both sides, which keeps the
                ' indexes moving on duplicates. Example: for {"c","a","b"} with pivot "a", j steps
                ' past "b", "c" and "a" swap, and the range 1..2 then sorts to {"a","b","c"}.
                If arrStrings(i) >= pivot And arrStrings(j) <= pivot Then
                    temp = arrStrings(i)
                    arrStrings(i) = arrStrings(j)
                    arrStrings(j) = temp
                    i = i + 1
                    j = j - 1
                Else
                    If arrStrings(i) < pivot Then i = i + 1
                    If arrStrings(j) > pivot Then j = j - 1
                End If
            End While
            If Not QuickSortStrings(arrStrings, Low, j) Then Return False
            If Not QuickSortStrings(arrStrings, i, High) Then Return False
        End If
        Return True
    End Function
    Public Function GetBuild() As String
        Dim strBuild As String = ""

        On Error Resume Next


        Return strBuild
    End Function

    ''' <summary>
    ''' This fixed timer id, with the window stored in hWndTimer, identifies the pending click.
    ''' SetTimer with the same window and id replaces an existing timer, so a second SchedMouseClick
    ''' before the first fires leaves only one pending click.
    ''' </summary>
    Private Const idTimer As Integer = 777
    Public hWndTimer As IntPtr

    ''' <summary>
    ''' Managed copy of the Win32 SHELLEXECUTEINFO for ShellExecuteEx. cbSize must be set to the
    ''' marshalled size, and fMask selects which optional fields are used. The string fields are
    ''' marshalled as ANSI, matching the "A" entry point.
    ''' </summary>
    Public Structure SHELLEXECUTEINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim hwnd As Integer
        Dim lpVerb As String
        Dim lpFile As String
        Dim lpParameters As String
        Dim lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As Integer
        Dim lpIDList As Integer
        Dim lpClass As String
        Dim hkeyClass As Integer
        Dim dwHotKey As Integer
        Dim hIcon As Integer
        Dim hProcess As Integer
    End Structure

    ''' <summary>
    ''' Replaces each character that is not allowed in Windows file names, and also "+", with "_".
    ''' The replacement is one for one, so the length is kept: "a/b:c" gives "a_b_c".
    ''' </summary>
    Public Function FileSysName(ByVal strFName As String) As String
        On Error Resume Next
        Dim strInvalidFileChars As String = "\/:+*?<>|" & """"
        Dim tmpStr As String = strFName
        Dim ii As Integer
        For ii = 1 To Len(tmpStr)
            If InStr(strInvalidFileChars, Mid$(tmpStr, ii, 1)) Then
                Mid$(tmpStr, ii, 1) = "_"
            End If
        Next

        Return tmpStr
    End Function
    ''' <summary>
    ''' Shows a save dialog and returns the chosen full path, or "" when the user cancels. Without a
    ''' custom filter, the upper-cased extension produces one: "pdf" gives "PDF-Dateien
    ''' (*.PDF)|*.PDF|Alle Dateien (*.*)|*.*". The start folder comes from strPath, and only the
    ''' name part of strFName is proposed.
    ''' </summary>
    Public Function SaveFile(ByVal strTitle As String, _
                             ByVal strPath As String, _
                             ByVal strFName As String, _
                             Optional ByVal strExt As String = "", _
                             Optional ByVal strFilter As String = "") As String
        On Error Resume Next
        Dim strFilename As String = ""

        Dim objX As New SaveFileDialog

        strExt = UCase(strExt)
        With objX
            .Title = strTitle
            If strExt <> "" Then
                .DefaultExt = strExt
                .AddExtension = True
            End If
            If strFilter = "" And strExt <> "" Then
                strFilter = strExt & "-Dateien (*." & strExt & ")|*." & strExt
            End If
            ' The "|" separates the caller's filter from the appended all-files entry. Filter
            ' strings alternate description and pattern, so a custom filter must itself have an
            ' even number of parts.
            If strFilter <> "" Then strFilter = strFilter & "|"
            strFilter = strFilter & "Alle Dateien (*.*)|*.*"
            .Filter = strFilter
            .FilterIndex = 0
            .InitialDirectory = strPath
            .FileName = FilenameOnly(strFName)

            If (.ShowDialog() = DialogResult.OK) Then
                strFilename = .FileName
            End If
        End With
        objX = Nothing

        Return strFilename
    End Function
    ''' <summary>
    ''' Shows a folder picker starting at strPath and returns the chosen folder, or "" on cancel.
    ''' blnNewFolder decides whether the dialog offers to create a folder.
    ''' </summary>
    Public Function OpenFolder(ByVal strTitle As String, _
                               ByVal strPath As String, _
                               Optional ByVal blnNewFolder As Boolean = False) As String
        On Error Resume Next
        Dim strFolder As String = ""

        Dim objX As New FolderBrowserDialog


        With objX
            .Description = strTitle
            .SelectedPath = strPath
            .ShowNewFolderButton = blnNewFolder

            If (.ShowDialog() = DialogResult.OK) Then
                strFolder = .SelectedPath
            End If
        End With
        objX = Nothing

        Return strFolder
    End Function
    ''' <summary>
    ''' Counterpart of SaveFile using an open dialog, with the same filter building and start
    ''' folder. The result is "" on cancel, typed as Object.
    ''' </summary>
    Public Function OpenFile(ByVal strTitle As String, _
                             ByVal strPath As String, _
                             ByVal strFName As String, _
                             Optional ByVal strExt As String = "", _
                             Optional ByVal strFilter As String = "") As Object
        On Error Resume Next
        Dim strFilename As Object = ""

        Dim objX As New OpenFileDialog

        strExt = UCase(strExt)
        With objX
            .Title = strTitle
            If strExt <> "" Then
                .DefaultExt = strExt
                .AddExtension = True
            End If
            If strFilter = "" And strExt <> "" Then
                strFilter = strExt & "-Dateien (*." & strExt & ")|*." & strExt
            End If
            If strFilter <> "" Then strFilter = strFilter & "|"
            strFilter = strFilter & "Alle Dateien (*.*)|*.*"
            .Filter = strFilter
            .FilterIndex = 0
            .InitialDirectory = strPath
            .FileName = FilenameOnly(strFName)

            If (.ShowDialog() = DialogResult.OK) Then
                strFilename = .FileName
            End If
        End With
        objX = Nothing

        Return strFilename
    End Function
    ''' <summary>
    ''' Waits dblSecs seconds by polling Now while pumping window messages, so the UI keeps
    ''' responding but the thread stays busy. The first loop spins until Now changes, for at most
    ''' 100000001 passes, so the wait starts right after a clock tick. Code reached through the
    ''' pumped messages can run before Delay returns.
    ''' </summary>
    Public Sub Delay(ByVal dblSecs As Double)
        Dim endwait As Date
        Dim dtStart As Date
        Dim i As Integer

        On Error Resume Next
        dtStart = Now
        dtStart.AddSeconds(1 / (24 * 60 * 60))
        For i = 0 To 100000000
          If dtStart <> Now Then Exit For
        Next

        endwait = Now
        endwait.AddSeconds(1 / (24 * 60 * 60))

        endwait = endwait.AddSeconds(dblSecs)
        Do Until Now > endwait
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub
    ''' <summary>
    ''' Encodes the UTF-8 bytes of aStr as Base64, and StrFromBase64 reverses it. Non-ASCII
    ''' characters take two or more bytes, so "ä" is encoded from two bytes.
    ''' </summary>
    Public Function StrToBase64(ByVal aStr As String) As String
        Dim encodedString As String

        encodedString = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(aStr))

        Return encodedString
    End Function
    ''' <summary>
    ''' Text that is not valid Base64 makes FromBase64String throw FormatException; there is no
    ''' handler here, so the caller receives it.
    ''' </summary>
    Public Function StrFromBase64(ByVal aStr As String) As String
        Dim encodedString As String

        encodedString = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(aStr))

        Return encodedString
    End Function
    ''' <summary>
    ''' XORs each character code with aValue, one character at a time, so the length is kept.
    ''' Applying it again with the same value restores the text: "A" (65) with 1 gives "@" (64), and
    ''' "@" with 1 gives "A" again.
    ''' </summary>
    Public Function Encr(ByVal X As String, ByVal aValue As Byte) As String
        Dim N As Integer
        For N = 1 To Len(X)
            Mid$(X, N, 1) = Chr(Asc(Mid$(X, N, 1)) Xor aValue)
        Next N
        Return (X)
    End Function

    ''' <summary>
    ''' Encrypts the UTF-8 text with DES and returns it as Base64. The key is the UTF-8 bytes of the
    ''' first 8 characters of strEncrKey and the IV is fixed, so Decrypt needs the same key string.
    ''' DES takes exactly 8 key bytes; a shorter key, or one whose first 8 characters encode to more
    ''' bytes, makes CreateEncryptor throw. Any exception returns its message text in place of the
    ''' cipher text, and empty input returns "".
    ''' </summary>
    Public Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byKey() As Byte
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        If strText = "" Then
            Return ""
        End If

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))

            Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(strText)
            Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch e As System.Exception
            Return e.Message
        End Try
    End Function
    ''' <summary>
    ''' Reverses Encrypt: Base64 decoding, then DES with the same 8-character key and fixed IV, then
    ''' UTF-8 text. A wrong key normally fails the padding check in FlushFinalBlock; like any other
    ''' exception, its message text then comes back as the result.
    ''' </summary>
    Public Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
        Dim byKey() As Byte
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte

        If strText = "" Then
            Return ""
        End If

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(sDecrKey, 8))
            Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Return encoding.GetString(ms.ToArray())
        Catch e As System.Exception
            Return e.Message
        End Try
    End Function
    ''' <summary>
    ''' Depth-first search by Name through the Controls collections of aControl and its descendants,
    ''' late-bound. It returns the first match or Nothing, and writes each visited name to the debug
    ''' output.
    ''' </summary>
    Public Function FindControl(ByVal aControl As Object, ByVal aName As String)
        Dim ctrl As Object, ret As Object

        On Error Resume Next
        For Each ctrl In aControl.Controls
            Debug.Print(ctrl.name)
            If ctrl.Name = aName Then
                ret = ctrl
                Exit For
            End If
            ret = FindControl(ctrl, aName)
            If ret IsNot Nothing Then Exit For
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Reads the whole file. Without ec, StreamReader detects the encoding from a byte order mark
    ''' and otherwise reads UTF-8. Any failure shows a message box and returns "".
    ''' </summary>
    Public Function LoadTextFile(ByVal strFName As String, Optional ByRef tb As System.Windows.Forms.TextBox = Nothing, _
                                 Optional ByVal ec As System.Text.Encoding = Nothing) As String
        Dim strText As String = ""

        Try
            Dim s As System.IO.StreamReader

            If Not ec Is Nothing Then
                s = New System.IO.StreamReader(strFName, ec)
            Else
                s = New System.IO.StreamReader(strFName)
            End If
            Dim temp As String = s.ReadToEnd()

            s.Close()

            strText = temp
        Catch ex As Exception
            MsgBox("LoadTextFile: " & ex.Message, MsgBoxStyle.Exclamation, "Oops ;)")
        End Try

        Return strText
    End Function

    ''' <summary>
    ''' Replaces the file with strData. An existing file is deleted first, so the append flag used
    ''' with an explicit encoding still yields a fresh file; without ec the writer uses UTF-8.
    ''' Returns True only after the text is written and the file closed. Write errors show a message
    ''' box and return False, while a failing delete happens outside the Try and reaches the caller.
    ''' </summary>
    Public Function SaveTextFile(ByVal strData As String, ByVal strFName As String, _
                                 Optional ByVal ec As System.Text.Encoding = Nothing) As Boolean
        Dim s As System.IO.StreamWriter
        Dim blnRet As Boolean = False

        If System.IO.File.Exists(strFName) Then
            Kill(strFName)
        End If
        Try
            If ec IsNot Nothing Then
                s = New System.IO.StreamWriter(strFName, True, ec)
            Else : s = New System.IO.StreamWriter(strFName)
            End If
            s.Write(strData)
            s.Close()

            blnRet = True
        Catch ex As Exception
            MsgBox("SaveTextFile: " & ex.Message, MsgBoxStyle.Exclamation, "Oops ;)")
        End Try

        Return blnRet
    End Function

    ''' <summary>
    ''' Concatenates the hexadecimal character codes without padding: "AB" gives "4142". A code
    ''' below 16 gives a single digit, so the output width varies per character.
    ''' </summary>
    Public Function NameToHex(ByVal aName As String) As String
        Dim ii As Long
        Dim tmp As String = ""

        On Error Resume Next

        For ii = 1 To Len(aName)
            tmp = tmp & Hex(Asc(Mid(aName, ii, 1)))
        Next

        Return tmp
    End Function
    ''' <summary>
    ''' Week number with Monday as the first day and a first week holding at least four days.
    ''' DatePart can report 53 for late-December days that belong to week 1 of the next year. So for
    ''' a result above 52, the date one week later is checked: if it falls in week 2, the result
    ''' becomes 1; otherwise 53 stays.
    ''' </summary>
    Public Function WOY(ByVal MyDate As Date) As Integer
        Dim retVal As Integer

        retVal = DatePart("ww", MyDate, FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays)
        If retVal > 52 Then
            MyDate = DateAdd(DateInterval.Day, 7, MyDate)
            If DatePart("ww", MyDate, FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays) = 2 Then
                retVal = 1
            End If
        End If

        WOY = retVal
    End Function
    ''' <summary>
    ''' Pins o only long enough to read its address, then frees the handle. Pinned handles are
    ''' allowed only for blittable data such as strings and arrays of primitives; other objects make
    ''' Alloc throw.
    ''' </summary>
    Public Function VarPtr(ByVal o As Object) As IntPtr
        Dim gch As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)
        Dim PointerObject = gch.AddrOfPinnedObject()
        gch.Free()
        Return PointerObject
    End Function
    ''' <summary>
    ''' Removes every element equal to strItem from a delimited list and drops empty elements along
    ''' the way: "a,,b,a,c" without "a", using ",", gives "b,c". The last step cuts one character,
    ''' which removes the whole trailing delimiter when the delimiter is one character long.
    ''' </summary>
    Public Function DeleteItem(ByVal strFrom As String, ByVal strItem As String, ByVal strDelimiter As String) As String
        Dim strRet As String = ""
        Dim tStr As Object
        Dim ii As Integer

        'Löschen des angegebenen Elements aus einer Delimiter-separierten Liste
        'Gibt die veränderte Liste zurück
        On Error Resume Next
        tStr = Split(strFrom, strDelimiter)
        For ii = 0 To UBound(tStr)
            If tStr(ii) <> "" And tStr(ii) <> strItem Then
                strRet = strRet & tStr(ii) & strDelimiter
            End If
        Next
        If strRet <> "" Then strRet = Left$(strRet, Len(strRet) - 1)

        Return strRet
    End Function
    ''' <summary>
    ''' Opens the catalog page for strProduktcode by appending the code to a fixed address, then
    ''' pumps messages so the shell start is processed.
    ''' </summary>
    Public Sub ShowINetInfos(ByVal strProduktcode As String)
        Dim strURL As String

        On Error Resume Next

        strURL = "http://www.shop.example/katalog/" & strProduktcode
        runURL(strURL)

        DoEvents()

        Err.Clear()
    End Sub
    ''' <summary>
    ''' Shows the Pro-version notice with custom buttons and acts on the number MsgBoxEx returns, 1
    ''' for the first button. In mail mode, button 1 opens a prepared mail. Otherwise, button 1
    ''' opens the online order page and button 2 the product information page. The last "OK" button
    ''' does nothing; strAddMsg, when given, is placed above the notice with a blank line.
    ''' </summary>
    Public Sub InfoProVersion(Optional ByVal strAddMsg As String = "", Optional ByVal ByMail As Boolean = False)
        Dim intLVal As Integer, strMsg As String = ""

        On Error Resume Next

        If strAddMsg <> "" Then strMsg = strAddMsg & vbNewLine & vbNewLine

        If ByMail Then
            Dim ba As Object = IIf(CurrLang = 0, New Object() {"Infos anfordern", "OK"}, New Object() {"Get infos", "OK"})
            strMsg = strMsg & IIf(CurrLang = 0, "Einige Zusatzfunktionen stehen Ihnen in vollem Umfang erst in der Pro-Version des Add-Ins zur Verfügung. Klicken Sie auf 'Infos anfordern', um weitere Infomationen zur Pro-Version anzufordern...", _
                                                "Some additonal functions are only available in the Pro version of this add in. Click on 'Get infos' to get more infos about the Pro version by mail... ")
            intLVal = MsgBoxEx(strMsg, ba, _
                               modMsgBoxExInpBoxEx.eIcons.vbExclamation, _
                               0, 0, False, _
                               txtTitel, "", "Diese Meldung nicht mehr anzeigen")
        Else
            Dim ba As Object = IIf(CurrLang = 0, New Object() {"Bestellung", "Infos", "OK"}, New Object() {"Order", "Infos", "OK"})
            strMsg = strMsg & IIf(CurrLang = 0, "Einige Zusatzfunktionen stehen Ihnen in vollem Umfang erst in der Pro-Version des Add-Ins zur Verfügung. Klicken Sie auf 'Bestellung', um die Pro-Version zu bestellen oder auf 'Infos', um weitere Informationen zur Pro-Version im Internet abzurufen...", _
                                            "Some additonal functions are only available in the Pro version of this add in. Click on 'Order' to order the Pro version or on 'Infos' to get more infos about the Pro version... ")
            intLVal = MsgBoxEx(strMsg, ba, _
                               modMsgBoxExInpBoxEx.eIcons.vbExclamation, _
                               0, 0, False, _
                               txtTitel, "", "Diese Meldung nicht mehr anzeigen")
        End If
        DoEvents()

        If ByMail Then
            If intLVal = 1 Then
                ' "&" in the program name is replaced with "+" because "&" separates the fields of
                ' a mailto link; an unreplaced one would cut the subject short.
                runURL("mailto:kundenservice@vendor.example?subject=Pro-Version DranoNia " & _
                     Replace(txtProgName, "&", "+") & " für " & _
                     GetApplicationName() & "...&body=Bitte senden Sie mir weitere Informationen!")
            End If
        Else
            If intLVal = 1 Then
                runURL("http://www.shop.example/bestellung/falzassi")
            ElseIf intLVal = 2 Then
                ShowINetInfos("falzassi")
            End If
        End If
        DoEvents()

        Err.Clear()
    End Sub
    ''' <summary>
    ''' Decides whether a value is a pure time. It must parse as a date, contain no digit-dot-digit
    ''' run (which rules out inputs like "3.4"), have no date part, and not combine an hour from 13
    ''' to 23 with an am/pm marker. Any failed test or error leaves the default False, so "14:30 pm"
    ''' is rejected.
    ''' </summary>
    Public Function IsTime(ByVal Time) As Boolean
        On Error Resume Next

        If IsDate(Time) Then
            If Not Time Like "*#*.*#*" Then
                If Fix(CDate(Time)) = 0 Then
                    If Not Time Like "1[3-9]*[aApP]*" Then
                        If Not Time Like "2[0-3]*[aApP]*" Then
                            IsTime = True
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Passes control to another add-in of the host. strAddInName has the form "description|catalog
    ''' code"; the host's COMAddIns are searched for a connected add-in with that description, and
    ''' its exposed object's OBVATORunAddIn is called. The result is False only when an exception
    ''' occurs.
    ''' </summary>
    Public Function SwitchToAddIn(ByVal strAddInName As String) As Boolean
        Dim aryAddIns As Object = Nothing
        Dim objOfficeComAddIns As Object
        Dim ret As Boolean
        Dim blnFound As Boolean = False
        Dim tmpRet As Integer

        Try
            aryAddIns = Split(strAddInName, "|")

            ret = True

            For Each objOfficeComAddIns In gobjApplication.COMAddIns
                If objOfficeComAddIns.Description = aryAddIns(0) And _
                        objOfficeComAddIns.Connect Then
                    blnFound = True
                    objOfficeComAddIns.Object.OBVATORunAddIn()
                End If
            Next
        Catch ex As Exception
            ret = False
            blnFound = False
        Finally
            ' Finally runs on both paths, so the download prompt appears when no add-in matched
            ' and also after an exception. Button 1 opens the catalog page for the code after the
            ' "|".
            If Not blnFound Then
                tmpRet = MsgBoxEx("Das Add-In '" & _
                            aryAddIns(0) & _
                            "' wurde nicht gefunden - möchten Sie weitere Informationen dazu anzeigen und es ggf. herunterladen und installieren?", _
                            New Object() {"Webseite aufrufen", "Zurück zu " & GetApplicationName()}, _
                            modMsgBoxExInpBoxEx.eIcons.vbExclamation, _
                            0, 0, False, "Wechseln zu einem anderen Add-In:", _
                            "", "Diese Meldung nicht mehr anzeigen")
                If tmpRet = 1 Then
                    runURL("http://www.shop.example/katalog/" & aryAddIns(1))
                End If
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Reads the cursor position in screen coordinates through GetCursorPos and returns its X part;
    ''' GetCurrentY returns the Y part from a separate read.
    ''' </summary>
    Public Function GetCurrentX() As Integer
        Dim MousePos As POINTAPI

        GetCursorPos(MousePos)
        GetCurrentX = MousePos.X
    End Function
    Public Function GetCurrentY() As Integer
        Dim MousePos As POINTAPI

        GetCursorPos(MousePos)
        GetCurrentY = MousePos.Y
    End Function
    Public Function GetMousePos() As Integer
        GetCurrentX()
        GetCurrentY()
    End Function

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Public Declare Function SetCursorPos Lib "user32" (ByVal X As Integer, ByVal Y As Integer) As Integer
    Public Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer

    Public Delegate Sub dSchedMouseclickTimerProc(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal idEvent As IntPtr, ByVal dwTime As Integer)
    ' Native code calls the timer procedure after SetTimer has returned, so a field keeps the delegate from being collected.
    Private SchedMouseclickTimer As New dSchedMouseclickTimerProc(AddressOf SchedMouseclickTimerProc)
    Declare Function SetTimer Lib "user32" (ByVal hWnd As IntPtr, ByVal nIDEvent As Integer, ByVal uElapse As Integer, ByVal lpTimer As dSchedMouseclickTimerProc) As Integer
    Declare Function KillTimer Lib "user32" (ByVal hWnd As IntPtr, ByVal nIDEvent As Integer) As Integer

    ''' <summary>
    ''' Kills the timer before clicking, so each SchedMouseClick leads to one right click at the
    ''' current cursor position.
    ''' </summary>
    Public Sub SchedMouseclickTimerProc(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal idEvent As IntPtr, ByVal dwTime As Integer)
        KillTimer(hWndTimer, idTimer)
        RightClick()
    End Sub

    ''' <summary>
    ''' Schedules a right click 20 ms later through a Win32 timer on hWnd. The callback runs only
    ''' when the thread's message loop dispatches the timer message, so the thread has to keep
    ''' pumping messages.
    ''' </summary>
    Public Sub SchedMouseClick(ByVal hWnd As IntPtr)
        hWndTimer = hWnd
        SetTimer(hWndTimer, idTimer, 20, SchedMouseclickTimer)
    End Sub

    Public Const MOUSEEVENTF_LEFTDOWN As Integer = &H2               ' left button down
    Public Const MOUSEEVENTF_LEFTUP As Integer = &H4                 ' left button up
    Public Const MOUSEEVENTF_MIDDLEDOWN As Integer = &H20            ' middle button down
    Public Const MOUSEEVENTF_MIDDLEUP As Integer = &H40              ' middle button up
    Public Const MOUSEEVENTF_RIGHTDOWN As Integer = &H8              ' right button down
    Public Const MOUSEEVENTF_RIGHTUP As Integer = &H10               ' right button up
    Public Const MOUSEEVENTF_MOVE As Integer = &H1                   ' mouse move

    Public Declare Sub mouse_event Lib "user32" (ByVal dwFlags As Integer, _
                                                 ByVal dx As Integer, _
                                                 ByVal dy As Integer, _
                                                 ByVal cButtons As Integer, _
                                                 ByVal dwExtraInfo As Integer)

    Public Sub LeftClick()
        LeftDown()
        LeftUp()
    End Sub
    Public Sub LeftDown()
        mouse_event(MOUSEEVENTF_LEFTDOWN, 0, 0, 0, 0)
    End Sub
    Public Sub LeftUp()
        mouse_event(MOUSEEVENTF_LEFTUP, 0, 0, 0, 0)
    End Sub

    Public Sub MiddleClick()
        MiddleDown()
        MiddleUp()
    End Sub
    Public Sub MiddleDown()
        mouse_event(MOUSEEVENTF_MIDDLEDOWN, 0, 0, 0, 0)
    End Sub
    Public Sub MiddleUp()
        mouse_event(MOUSEEVENTF_MIDDLEUP, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Moves the cursor by xMove and yMove relative to its current position, since no absolute flag
    ''' is passed; system mouse acceleration settings can scale these values.
    ''' </summary>
    Public Sub MoveMouse(ByVal xMove As Integer, ByVal yMove As Integer)
        mouse_event(MOUSEEVENTF_MOVE, xMove, yMove, 0, 0)
    End Sub

    Public Sub RightClick()
        RightDown()
        RightUp()
    End Sub
    Public Sub RightDown()
        mouse_event(MOUSEEVENTF_RIGHTDOWN, 0, 0, 0, 0)
    End Sub
    Public Sub RightUp()
        mouse_event(MOUSEEVENTF_RIGHTUP, 0, 0, 0, 0)
    End Sub

End Module
