' Test fixture: starts LanroNo.AddinModule in the Word stand-in as WordHost does and answers the add-in's modal forms.
Imports System.Reflection
Imports System.Windows.Forms
Imports Word

Public Module TestHost
    Private ReadOnly timers As New List(Of Timer)
    Private ReadOnly errors As New List(Of String)

    ''' <summary>The running host (Application, Addins(0).Instance/.CustomUI/.Ribbon), from Start to Shutdown.</summary>
    Public Host As AddinHost
    ''' <summary>The licence dialog that Start closed with its "Abbrechen" button, or Nothing if none was shown.</summary>
    Public LicenseDialog As Form

    ''' <summary>
    ''' A fresh host of the given Word version: registers and connects the add-in, closes the
    ''' start-up licence dialog with its own "Abbrechen" button, then StartupComplete. Settings are
    ''' read at start: set them before. Call Shutdown at the end of the test (Try/Finally).
    ''' </summary>
    Public Function Start(Optional version As Integer = 14) As AddinHost
        errors.Clear()
        LicenseDialog = Nothing
        ' A host error (ribbon callback, customUI XML) fails the test instead of showing a MessageBox.
        AddinHost.ShowError = Sub(m)
                                  errors.Add(m)
                                  Throw New Xunit.Sdk.XunitException(m)
                              End Sub
        AddinHost.Register(GetType(LanroNo.AddinModule).Assembly)
        Host = New AddinHost()
        Host.Application.Version = version & ".0"
        WhenShown(Of LanroNo.frmLicense)(Sub(f)
                                             LicenseDialog = f
                                             Click(f, "Abbrechen")
                                         End Sub)
        Host.Connect(GetType(LanroNo.AddinModule).Assembly)
        Host.StartupComplete()
        Return Host
    End Function

    ''' <summary>The connected add-in.</summary>
    Public ReadOnly Property Addin As LanroNo.AddinModule
        Get
            Return CType(Host.Addins(0).Instance, LanroNo.AddinModule)
        End Get
    End Property

    ''' <summary>
    ''' Runs act once on the first visible form of type T (that matches, if match is given), from a WinForms timer of this thread, so
    ''' it runs inside the ShowDialog that the next step of the test causes. If act throws, the form
    ''' is closed and Shutdown fails the test.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(act As Action(Of T), Optional match As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f As T = System.Windows.Forms.Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (match Is Nothing OrElse match(x)))
                                   If f Is Nothing Then Return
                                   timer.Dispose()
                                   timers.Remove(timer)
                                   Try
                                       act(f)
                                   Catch e As Exception
                                       ' A failing act must not leave the dialog blocking the test: it is closed and Shutdown fails the test.
                                       errors.Add(e.ToString())
                                       f.Close()
                                   End Try
                               End Sub
        timers.Add(timer)
        timer.Start()
    End Sub

    ''' <summary>Clicks the visible button of the form with this text, as the user does.</summary>
    Public Sub Click(f As Form, text As String)
        CType(All(f).First(Function(c) TypeOf c Is Button AndAlso c.Visible AndAlso c.Text = text), Button).PerformClick()
    End Sub

    Public Function All(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    ''' <summary>
    ''' WhenShown for frmFLAss, run once the dialog has loaded: its Load pumps messages
    ''' (DoEvents) while the form is already visible, and the message loop is idle only after Load.
    ''' </summary>
    Public Sub WhenLoaded(act As Action(Of LanroNo.frmFLAss))
        WhenShown(Of LanroNo.frmFLAss)(Sub(f)
                                           Dim idle As EventHandler = Nothing
                                           idle = Sub()
                                                      RemoveHandler System.Windows.Forms.Application.Idle, idle
                                                      WhenShown(act)
                                                  End Sub
                                           AddHandler System.Windows.Forms.Application.Idle, idle
                                       End Sub)
    End Sub

    ''' <summary>Answers the next message (MsgBoxEx or MsgBox) with the button of this text and keeps its prompt.</summary>
    Public Sub Answer(button As String, prompts As List(Of String))
        WhenShown(Of Form)(Sub(f)
                               If TypeOf f Is LanroNo.frmMsgBoxEx Then
                                   prompts.Add(Ctl(Of Control)(f, "lblPrompt").Text)
                               Else
                                   prompts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                               End If
                               CType(All(f).First(Function(c) TypeOf c Is Button AndAlso c.Visible AndAlso c.Text.Trim() = button), Button).PerformClick()
                           End Sub, Function(f) TypeOf f Is LanroNo.frmMsgBoxEx OrElse f.GetType().Name = "MessageBoxForm")
    End Sub

    Public Sub ClickRibbon(id As String)
        Dim ribbon As Word.Ribbon = Host.Addins.First(Function(a) TypeOf a.Instance Is LanroNo.AddinModule).Ribbon
        ribbon.Click(ribbon.Find(id))
    End Sub

    Public Function Ctl(Of T As Control)(f As Control, controlName As String) As T
        Return CType(f.Controls.Find(controlName, True).Single(), T)
    End Function

    ''' <summary>Word's exit (AddinBeginShutdown, disconnection); drops timers of forms that never came; fails on a host error that the add-in swallowed.</summary>
    Public Sub Shutdown()
        timers.ForEach(Sub(t) t.Dispose())
        timers.Clear()
        Host.Shutdown()
        If errors.Count > 0 Then Throw New Xunit.Sdk.XunitException(String.Join(vbLf, errors))
    End Sub

    ''' <summary>Removes the add-in's settings (section DranoNia\WdFLAss), if any.</summary>
    Public Sub ResetSettings()
        If GetAllSettings("DranoNia", "WdFLAss") IsNot Nothing Then DeleteSetting("DranoNia", "WdFLAss")
    End Sub
End Module
