' Reads a product license through functions of an external licensing DLL and turns it into
' module-wide state: the LICInfos record and a set of edition flags that other code reads.
' InitLICInfos is the entry point. It clears that state, locates the license file, has
' ReadLicenseInfos fill LICInfos, tracks the evaluation period for demo licenses, sets the edition
' flags and checks the license version. CheckLicenses runs later and builds a localized warning
' when the license count falls short. ReadLicenseInfos opens a license-engine handle, uses it for
' every property read through GetKeyValue, and closes it before returning on each path.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports stdole
Imports microsoft.office.core
Imports microsoft.office.interop.word

Module modWdSlicer
    #Region "Declarations API"
    ''' <summary>
    ''' Status codes returned by ReadLicFile and GetLicStatus. ReadLicenseInfos and ReportStatus map
    ''' them to readable text.
    ''' </summary>
    Private Const LIC_UNDEFINED As Byte = 0
    Private Const LIC_MISSING As Byte = 1
    Private Const LIC_INCOMPATIBLE As Byte = 2
    Private Const LIC_CORRUPTED As Byte = 3
    Private Const LIC_OKAY As Byte = 4
    Private Const LIC_FATAL As Byte = 5
    Public Declare Function ReadLicFile Lib "DranoNiaSlicer.dll" (ByVal License As Integer, ByVal Path As String) As Byte
    ''' <summary>
    ''' Returns a license handle, with 0 meaning the engine could not be opened. Every handle is
    ''' passed to CloseLicEngine when the caller is done.
    ''' </summary>
    Private Declare Function OpenLicEngine Lib "DranoNiaSlicer.dll" (ByVal Password As String) As Integer
    Private Declare Function UseLicScrambler Lib "DranoNiaSlicer.dll" (ByVal License As Integer, ByVal Scrambler As Integer) As Boolean
    Private Declare Function GetLicStatus Lib "DranoNiaSlicer.dll" (ByVal License As Integer) As Byte
    ''' <summary>
    ''' Copies the value of Key into Buffer, at most Size characters, and returns the number of
    ''' characters written.
    ''' </summary>
    Private Declare Function GetLicProperty Lib "DranoNiaSlicer.dll" (ByVal License As Integer, ByVal Key As String, ByVal Buffer As String, ByVal Size As Integer) As Integer
    Private Declare Function CloseLicEngine Lib "DranoNiaSlicer.dll" (ByVal License As Integer) As Boolean
    #End Region

	''' <summary>
	''' ReadLicenseInfos fills every field except strInstDate and intDaysLeft. InitLICInfos sets
	''' those two only for demo licenses (type 0).
	''' </summary>
	Public Structure tLICInfos
        Public strProdName As String
        Public strProdCode As String
        Public strVers As String
        Public strSerNum As String
        Public intLicType As Short
        Public strUserName As String
        Public strUserCompany As String
        Public strUserStreet As String
        Public strUserCity As String
        Public strExpires As String
        Public strInstDate As String
        Public intDaysLeft As Integer
	End Structure

	''' <summary>
	''' Module-wide license state, reset at the start of each InitLICInfos call.
	''' </summary>
	Public LICInfos As tLICInfos
	Public LightVers As Boolean
	Public GratisVers As Boolean
	Public DemoVers As Boolean
	Public EnterpriseVers As Boolean
  Public SingleUserVers As Boolean
  Public NetVers As Boolean
    Public NoTimerCheck As Boolean
    Public NoTimerSend As Boolean

  ''' <summary>
  ''' Returns True only when frmLicense.TooFewLICs is set and the license is a demo with no days
  ''' left, a light/gratis license (251/252) or a single-user license (1). For any other type it
  ''' shows the used-versus-available count but still returns False.
  ''' </summary>
  Public Function CheckLicenses() As Boolean
    On Error Resume Next
    Dim mMsg As String
    Dim mAnswer As MsgBoxResult

    CheckLicenses = False
    If Not frmLicense.TooFewLICs Then Exit Function
    mMsg = ""

    If LICInfos.intLicType = 0 Then
      If Not LICInfos.intDaysLeft > 0 Then
        mMsg = IIf(CurrLang = 0, "Testphase abgelaufen...", "Evaluation period expired...")
        ' mMsg is cleared after the expiry box is shown, so the shared critical message box at the
        ' end is skipped for this case.
        Beep() : mAnswer = MsgBox(mMsg, MsgBoxStyle.Exclamation, txtTitel) : mMsg = ""
        CheckLicenses = True
      End If
    ElseIf (LICInfos.intLicType = 251) Or (LICInfos.intLicType = 252) Then
      mMsg = IIf(CurrLang = 0, "Sie setzen eine Light-/Gratis-Version des Add-Ins auf mehr als 5 Rechnern ein - bitte Administrator verständigen, dass eine Netzwerk-Lizenz benötigt wird!", "You are running a light/gratis version on more than 5 machines - please inform administrator that a network license is required!")
      CheckLicenses = True
    ElseIf LICInfos.intLicType = 1 Then
      mMsg = IIf(CurrLang = 0, "Sie setzen eine Einzelplatz-Version des Add-Ins auf mehreren Rechnern ein - bitte Administrator verständigen, dass eine Netzwerk-Lizenz benötigt wird!", "You are running a single user version on different machines - please inform administrator that a network license is required!")
      CheckLicenses = True
    Else
      mMsg = IIf(CurrLang = 0, "Es sind momentan " & frmLicense.UsedLICs & " Add-Ins im Einsatz, aber nur " & CInt(LICInfos.intLicType) & " Lizenzen verfügbar - bitte Administrator informieren, dass mehr Lizenzen benötigt werden!", "There are " & frmLicense.UsedLICs & " add-ins running, but only " & CInt(LICInfos.intLicType) & " licenses available - please inform administrator that more licenses are requiered!")
    End If

    If mMsg <> "" Then
      Beep() : MsgBox(mMsg, MsgBoxStyle.Critical, txtTitel)
    End If
    Err.Clear()
  End Function

    ''' <summary>
    ''' The DLL writes into a 255-character buffer pre-filled with Chr(0), and the buffer is trimmed
    ''' to the length the DLL reports. A value longer than 255 characters is cut off.
    ''' </summary>
    Private Function GetKeyValue(ByVal Lic As Long, ByVal Key As String) As String
        Dim lResult As Long
        'devuelve el valor de una determinada clave
        Dim Buffer As String = New String(Chr(0), 255)
        lResult = GetLicProperty(CInt(Lic), Key, Buffer, 255)
        Return Left$(Buffer, CInt(lResult))
    End Function
    ''' <summary>
    ''' Same lookup as GetKeyValue, but the result is formatted as "Key = value", for example
    ''' "Version = v6.00".
    ''' </summary>
    Private Function KeyValuePair(ByVal Lic As Long, ByVal Key As String) As String
        Dim lResult As Long
        Dim Buffer As String = New String(Chr(0), 255)
        lResult = GetLicProperty(CInt(Lic), Key, Buffer, 255)
        Return Key & " = " & Left(Buffer, CInt(lResult))
    End Function

    ''' <summary>
    ''' Returns True only when the engine opens and ReadLicFile reports LIC_OKAY. Every failure
    ''' shows a message and closes the handle before returning False.
    ''' </summary>
    Public Function ReadLicenseInfos(ByVal strFName As String) As Boolean
        ' Liest Lizenzdatei und initialisiert globale Variablen
        Dim ltmp As Long
        Dim strTmp, strTmp2 As String
        Dim bRet As Boolean

        bRet = False
        strTmp2 = ""

        ltmp = OpenLicEngine("<LICENSE_ENGINE_PASSWORD>")
        If ltmp = 0 Then
            strTmp = IIf(CurrLang = 0, "Lizenz kann nicht verifiziert werden!", "Can't verify license file!")
            Beep() : MsgBox(strTmp, MsgBoxStyle.Critical, txtTitel)
            CloseLicEngine(CInt(ltmp))
            Return bRet
        End If

        Dim bRC As Byte
        bRC = ReadLicFile(CInt(ltmp), strFName)
        If bRC <> LIC_OKAY Then
            Select Case bRC
                Case LIC_UNDEFINED
                    strTmp2 = "Status undefined"
                Case LIC_MISSING
                    strTmp2 = "License file missing"
                Case LIC_INCOMPATIBLE
                    strTmp2 = "License file incompatible"
                Case LIC_CORRUPTED
                    strTmp2 = "License file corrupted"
                Case LIC_OKAY
                    strTmp2 = "License file okay"
                Case LIC_FATAL
                    strTmp2 = "Fatal error"
            End Select

            Beep() : MsgBox("Can't read license file (" & strTmp2 & ")!", MsgBoxStyle.Critical, txtTitel)
            CloseLicEngine(CInt(ltmp))
            Return bRet
        End If

        With LICInfos
            .strProdName = GetKeyValue(ltmp, "Produktname")
            .strProdCode = GetKeyValue(ltmp, "Produktcode")
            .strVers = GetKeyValue(ltmp, "Version")
            .strSerNum = GetKeyValue(ltmp, "S/N#")
            ' Val reads the leading number of the "Lizenz" value, so non-numeric text becomes 0,
            ' which the rest of the module treats as a demo license.
            .intLicType = CShort(Val(GetKeyValue(ltmp, "Lizenz")))
            .strUserName = GetKeyValue(ltmp, "Name")
            .strUserCompany = GetKeyValue(ltmp, "Firma")
            .strUserStreet = GetKeyValue(ltmp, "Strasse")
            .strUserCity = GetKeyValue(ltmp, "PLZOrt")
            .strExpires = GetKeyValue(ltmp, "Gültig bis")
        End With

        CloseLicEngine(CInt(ltmp))
        bRet = True
        Return bRet
    End Function
    ''' <summary>
    ''' Shows Status as text after Prefix, for example "Open: License file missing...". An unknown
    ''' code leaves the text empty.
    ''' </summary>
    Private Sub ReportStatus(ByVal Prefix As String, ByVal Status As Byte)
        Dim strTmp As String

        strTmp = ""
        Select Case Status
            Case LIC_UNDEFINED
                strTmp = "Status undefined"
            Case LIC_MISSING
                strTmp = "License file missing"
            Case LIC_INCOMPATIBLE
                strTmp = "License file incompatible"
            Case LIC_CORRUPTED
                strTmp = "License file corrupted"
            Case LIC_OKAY
                strTmp = "License file okay"
            Case LIC_FATAL
                strTmp = "Fatal error"
        End Select
        MsgBox(Prefix & ": " & strTmp & "...")
    End Sub
    ''' <summary>
    ''' Return codes: -1 means no license file was found. 0, -2, -3 and -4 are listed below. -4 is
    ''' set after 0, so a license that passes the type check can still fail the version check.
    ''' </summary>
    Public Function InitLICInfos(ByVal BeQuiet As Boolean) As Integer
    ' 0 = ok, -2 = kein LIC / ungültiges LIC, -3 = Demo abgelaufen, -4 = falsche Version
    Dim ltmp As Integer
    On Error Resume Next
    InitLICInfos = -1

    GratisVers = False
    LightVers = False
    DemoVers = False
    EnterpriseVers = False
    SingleUserVers = False
    NetVers = False
    ' -1 is not a type the later branches recognise, so no edition flag is set if reading fails.
    LICInfos.intLicType = -1

    LICInfos.strUserCity = ""
    LICInfos.strSerNum = ""
    LICInfos.strInstDate = ""
    LICInfos.strExpires = ""
    LICInfos.intDaysLeft = 0
    LICInfos.strProdCode = ""
    LICInfos.strProdName = ""
    LICInfos.strUserCompany = ""
    LICInfos.strUserName = ""
    LICInfos.strUserStreet = ""
    LICInfos.strVers = ""

    Dim strTmp, strPath, strUT, strVers As String
    Dim imp, Z, BS, vms As Integer
    Dim dtToday As Date

    ' The file is searched in the license folder first, then the application data folder, then the
    ' install path stored in the VB settings registry area. The last candidate is used even when
    ' the file is not there, and the Dir check below then reports it.
    strPath = LICFilePath()
    If Dir(strPath & "obvato word-flass.lic", FileAttribute.Normal) = "" Then
      WriteLOG("! No LIC: " & strPath)
      strPath = AppDataPath()
      If Dir(strPath & "obvato word-flass.lic", FileAttribute.Normal) = "" Then
        WriteLOG("! No LIC: " & strPath)
        strPath = AddSlash(GetSetting("DranoNia", "WdFLAss", "InstallPath", ""))
        WriteLOG("! InstallPath: " & strPath)
      End If
    End If

    strTmp = strPath & "obvato word-flass.lic"

    If Dir(strTmp, FileAttribute.Normal) = "" Then
      If Not BeQuiet Then
        strUT = IIf(CurrLang = 0, "Lizenzdatei nicht gefunden - bitte Installation prüfen! Lizenzdatei 'obvato word-flass.lic' muss sich im Verzeichnis '" & PathOnly(strTmp) & "' befinden...", "License file not found - please check installation! License file 'obvato word-flass.lic' must be available in '" & PathOnly(strTmp) & "'...")
        Beep() : MsgBox(strUT, MsgBoxStyle.Critical, txtTitel)
      End If
      GoTo ExitSub
    End If

    If Not ReadLicenseInfos(strTmp) Then InitLICInfos = -2 : GoTo ExitSub

    If LICInfos.intLicType = 0 Then
      DemoVers = True
      ' Any error in the demo block, such as an unreadable registry value or a date that CDate
      ' rejects, jumps to GetOutOfHere, which returns -3.
      On Error GoTo GetOutOfHere

      Dim strRegKeyKey As String
      Dim strEnc As String
      Dim dtFirst As Date, dtLast As Date
      ' RegistryKey.GetValue takes this whole string as a value name directly under
      ' HKEY_CURRENT_USER, not as a subkey path. The value stores the encoded date of the first
      ' demo run.
      strRegKeyKey = "Software\Microsoft\Office\Common\QMSession" & UCase("PTSALF")
      strEnc = My.Computer.Registry.CurrentUser.GetValue(strRegKeyKey)
      If strEnc = "" Then
        ' On the first run, today's short date is encoded and stored. It is then passed through
        ' Encr again to get date text, the same way an existing stored value is handled in the
        ' Else branch.
        strEnc = Encr(Format(Now(), "Short Date"), 69)
        My.Computer.Registry.CurrentUser.SetValue(strRegKeyKey, strEnc)
        strEnc = Encr(strEnc, 69)
      Else
        strEnc = Encr(strEnc, 69)
      End If

      dtLast = CDate(Format(Now(), "Short Date"))
      ' dtFirst is the first-run date and dtLast is today.
      dtFirst = CDate(Format(strEnc, "Short Date"))
      LICInfos.strInstDate = Format(dtFirst, "Short Date")

      ' An empty expiry or one starting with "??" means there is no fixed end date, so the 31-day
      ' window from first run applies instead.
      If (Not LICInfos.strExpires = "") And (Not Left(LICInfos.strExpires, 2) = "??") Then
        ' dtToday holds the license expiry date here, not today's date.
        dtToday = CDate(Format(LICInfos.strExpires, "Short Date"))
        LICInfos.strExpires = Format(dtToday, "Short Date")
        ' Days left are 0 if the clock is earlier than the first run or past expiry. Otherwise
        ' they are the days until expiry, for example 5 days when expiry is five days from today.
        If (dtLast < dtFirst) Or (dtLast > dtToday) Then
          LICInfos.intDaysLeft = 0
        Else
          LICInfos.intDaysLeft = CInt(DateDiff(DateInterval.Day, dtLast, dtToday))
        End If
      Else
        If dtLast < dtFirst Then
          LICInfos.intDaysLeft = 0
        Else
          ' With no fixed expiry, a first run 10 days ago gives 31 - 10 = 21 days left. A clock
          ' set earlier than the first run gives 0.
          LICInfos.intDaysLeft = Int(31 - DateDiff(DateInterval.Day, dtFirst, dtLast))
        End If
      End If


      If Not LICInfos.intDaysLeft > 0 Then
        strUT = IIf(CurrLang = 0, "Testphase abgelaufen...", "Evaluation period expired...")
        Beep()
        Select Case ltmp
          Case 1
            procShowOrder()
          Case 2
            runURL("http://www.shop.example/katalog/falzassi")
          Case Else
        End Select
        InitLICInfos = -3
        GoTo ExitSub
      ElseIf LICInfos.intDaysLeft <= 7 Then
        NetVers = True
        strUT = IIf(CurrLang = 0, "Testphase läuft in " & CStr(LICInfos.intDaysLeft) & " Tag(en) ab...", "Evaluation period will end in " & CStr(LICInfos.intDaysLeft) & " day(s)...")
        Beep()
        Select Case ltmp
          Case 1
            procShowOrder()
          Case 2
            runURL("http://www.shop.example/katalog/falzassi")
          Case Else
        End Select
      Else
        NetVers = True
      End If

      ' Restores resume-next handling, so errors after the demo block no longer go to
      ' GetOutOfHere.
      On Error Resume Next

    ElseIf LICInfos.intLicType = 1 Then
      SingleUserVers = True
    ElseIf (LICInfos.intLicType > 1) And (LICInfos.intLicType <= 250) Then
      NetVers = True
    ElseIf LICInfos.intLicType = 251 Then
      LightVers = True
    ElseIf LICInfos.intLicType = 252 Then
      GratisVers = True
    ElseIf LICInfos.intLicType = 255 Then
      EnterpriseVers = True
      NetVers = True
    End If

    InitLICInfos = 0

    ' The version is checked only for single-user, network and enterprise editions, and only when
    ' the stored version starts with "!". Without that marker any version is accepted.
    If SingleUserVers Or NetVers Or EnterpriseVers Then
      strVers = Trim(LICInfos.strVers)
      If Left(strVers, 1) = "!" Then
        strVers = Mid(strVers, 2)

        If strVers <> "v6.00" Then
          strUT = Mid(strVers, 2)
          ' Z and vms are the major numbers of the license and of the required "v6.00". For
          ' example, "!v5.50" gives Z = 5 against vms = 6 and is rejected with -4, while "!v7.00"
          ' gives Z = 7 and passes.
          Z = Val(Left(strUT, InStr(strUT, ".") - 1))
          BS = Val(Left(strUT, InStr(strUT, ".") + 1))

          strUT = Mid("v6.00", 2)
          vms = Val(Left(strUT, InStr(strUT, ".") - 1))
          imp = Val(Left(strUT, InStr(strUT, ".") + 1))

          ' With equal major numbers, the license passes only when both minor-part values are
          ' below 50 or both are 50 or more.
          If vms = Z Then
            If imp < 50 And BS < 50 Then
            ElseIf imp >= 50 And BS >= 50 Then
            Else
              InitLICInfos = -4
              WriteLOG("Wrong LIC: " & strVers & ", requiered: " & "v6.00")
              If Not BeQuiet Then
                strUT = IIf(CurrLang = 0, "Falsche Version der Lizenz (" & strVers & ") - Sie benötigen eine Lizenz für die Version ", "Wrong version of license (" & strVers & ") - you need a License for version ") & "v6.00" & "..."
                Beep()
                If ltmp = 1 Then
                  runURL("http://www.shop.example/katalog/falzassi")
                End If
              End If
            End If
          ElseIf vms < Z Then
          Else
            InitLICInfos = -4
            WriteLOG("Wrong LIC: " & strVers & ", requiered: " & "v6.00")
            If Not BeQuiet Then
              strUT = IIf(CurrLang = 0, "Falsche Version der Lizenz (" & strVers & ") - Sie benötigen eine Lizenz für die Version ", "Wrong version of license (" & strVers & ") - you need a License for version ") & "v6.00" & "..."
              Beep()
              If ltmp = 1 Then
                runURL("http://www.shop.example/katalog/falzassi")
              End If
            End If
          End If
        End If
      End If
    End If

' Every path, including errors, ends here, so GetTitleText runs after each initialization attempt.
ExitSub:
    GetTitleText()
    Err.Clear()
    Exit Function

' Reached only from the demo block. It shows the error description, returns -3 and resumes at
' ExitSub.
GetOutOfHere:
    strUT = IIf(CurrLang = 0, "Demo-Version kann auf diesem System nicht eingesetzt werden - bitte Support verständigen...", "Demo version can't be initialized on this system - please contact support...")
    Beep() : MsgBox(strUT & vbNewLine & vbNewLine & Err.Description, MsgBoxStyle.Exclamation, txtTitel)
    InitLICInfos = -3
    Resume ExitSub
  End Function

End Module
