Imports System.Reflection
Imports System.Threading
Imports Valvatec.SmartanalysisD.UploadClient
Imports Xunit
Imports ProgramSettings = Valvatec.SmartanalysisD.UploadClient.My.MySettings

''' <summary>
''' Runs the program's own Sub Main in the test process and drives its windows as a user does. Every
''' run uses one STA thread, because the program's single-instance mutex belongs to the thread that
''' first took it. A WinForms timer on that thread, which also ticks inside modal dialogs, hands the
''' topmost visible window to the test's driver until Sub Main returns.
''' </summary>
Friend Module ProgramRun
    Private ReadOnly Runs As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly UiThread As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim thread As New Thread(Sub()
                                     For Each body As Action In Runs.GetConsumingEnumerable()
                                         body()
                                     Next
                                 End Sub) With {.IsBackground = True}
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Return thread
    End Function

    ''' <summary>
    ''' Runs Sub Main with the settings as the App.config gives them (in demo mode if asked), and returns
    ''' the texts of the message boxes shown. The driver must answer each box (set its DialogResult).
    ''' </summary>
    Function Run(drive As Action(Of Form), Optional demo As Boolean = False) As List(Of String)
        Dim messages As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ended As New ManualResetEventSlim()
        ProgramSettings.Default.Reset()
        ' Mono's Reset keeps the user settings that the last run saved: each takes its default.
        For Each setting As Configuration.SettingsProperty In ProgramSettings.Default.Properties
            If setting.Attributes.ContainsKey(GetType(Configuration.UserScopedSettingAttribute)) Then
                ProgramSettings.Default(setting.Name) = If(setting.DefaultValue Is Nothing, Nothing, ComponentModel.TypeDescriptor.GetConverter(setting.PropertyType).ConvertFromInvariantString(CStr(setting.DefaultValue)))
            End If
        Next
        ProgramSettings.Default("demo") = demo
        Runs.Add(Sub()
                     Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
                     AddHandler timer.Tick, Sub()
                                                Dim window As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                                                If window Is Nothing Then Return
                                                If MessageText(window) IsNot Nothing Then messages.Add(MessageText(window))
                                                ' Mono holds a timer back while its Tick runs, so a dialog that the driver opens
                                                ' must run after it.
                                                window.BeginInvoke(Sub()
                                                                       Try
                                                                           drive(window)
                                                                       Catch ex As Exception
                                                                           failure = If(failure, ex)
                                                                           window.Close()
                                                                       End Try
                                                                   End Sub)
                                            End Sub
                     timer.Start()
                     Try
                         UploadClientApp.Main()
                         ' A program that ends before its main loop leaves the quit of Application.Exit
                         ' queued; a loop that the timer ends takes it, so the next run starts clean.
                         timer.Stop()
                         Dim drain As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                         AddHandler drain.Tick, Sub() Application.Exit()
                         Application.Run()
                         drain.Dispose()
                     Catch ex As Exception
                         failure = If(failure, ex)
                     End Try
                     ' The card reader is one object for the whole process: the ended run's controller lets go of it, as its process would.
                     If UploadClientApp.Controller IsNot Nothing Then GetType(Global.Controllers.MainController).GetProperty("mSmartcardReader", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(UploadClientApp.Controller, Nothing)
                     timer.Dispose()
                     ended.Set()
                 End Sub)
        Assert.True(ended.Wait(TimeSpan.FromMinutes(1)), "The program did not end: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & If(f.Visible, "+", "-"))) & " " & String.Join(" | ", messages))
        If failure IsNot Nothing Then Throw New Exception("The run failed.", failure)
        Return messages
    End Function

    ''' <summary>The text of a message box (Mono's MessageBox form gives it to accessibility clients), else Nothing.</summary>
    Function MessageText(window As Form) As String
        Dim text As PropertyInfo = window.GetType().GetProperty("UIAMessage", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(text Is Nothing, Nothing, CStr(text.GetValue(window)))
    End Function
End Module
