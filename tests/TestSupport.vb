Imports AlteRix
Imports AlteRix.Data
Imports DevComponents.DotNetBar

' The helpers the main-window tests share: the settings each test starts with, starting the window,
' waiting for its work, and reaching its private members, buttons and the dialogs of its slide panel.
Friend Module TestSupport

    ''' <summary>
    ''' No update check (it would call out), no thank-you prompt on closing, no registry watcher
    ''' unless a test asks for it; each test starts without the program's cached list.
    ''' </summary>
    Friend Sub SaveQuietSettings()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "CheckUpdates", False)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "DetectApps", False)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}", True)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}_Date", DateTimeOffset.UtcNow.AddDays(1).ToUnixTimeSeconds())
        ApplicationsRepository.DeleteDataFile()
    End Sub

    ''' <summary>
    ''' Starts the main window and waits until the list, the sizes and the license check are done.
    ''' The test runner's own arguments reach the window as its command line, a path of no program:
    ''' the "not found" message this gives is closed as a user would.
    ''' </summary>
    Friend Function OpenMainWindow(forms As List(Of FrmUninstall)) As FrmUninstall
        Dim form As New FrmUninstall()
        forms.Add(form)
        form.Show()
        WaitUntilIdle(form)
        Dim message = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormError", message.Name)
        message.ButtonOK.PerformClick()
        WaitFor(Function() Not SlidePanel(form).IsOpen)
        Return form
    End Function

    Friend Sub CloseAll(forms As IEnumerable(Of Form))
        For Each form In forms
            If Not form.IsDisposed Then form.Close()
            form.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Waits until the main window has started and its history, snapshot and license-check workers
    ''' are done, and its last-use worker too unless the caller leaves it out.
    ''' </summary>
    Friend Sub WaitUntilIdle(form As FrmUninstall, Optional withLoadWorker As Boolean = True)
        WaitFor(Function() CBool(Member(form, "_isInitialized")) AndAlso
                           IsDone(Member(form, "_historyWorker")) AndAlso
                           IsDone(Member(form, "_snapshotWorker")) AndAlso
                           IsDone(Member(form, "_checkWorker")) AndAlso
                           (Not withLoadWorker OrElse IsDone(Member(form, "_loadWorker"))))
    End Sub

    Friend Function IsDone(worker As Object) As Boolean
        Return worker IsNot Nothing AndAlso Not DirectCast(worker, BackgroundWorker).IsBusy
    End Function

    Friend Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > deadline Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Application.DoEvents()
    End Sub

    ''' <summary>A private field or property, or the control behind a WithEvents name, of an object or its base types.</summary>
    Friend Function Member(target As Object, name As String) As Object
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly
        Dim type = target.GetType()
        Do While type IsNot Nothing
            Dim prop = type.GetProperty(name, flags)
            If prop IsNot Nothing Then Return prop.GetValue(target)
            Dim field = type.GetField(name, flags)
            If field IsNot Nothing Then Return field.GetValue(target)
            type = type.BaseType
        Loop
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    Friend Function Item(form As FrmUninstall, name As String) As ButtonItem
        Return DirectCast(Member(form, name), ButtonItem)
    End Function

    Friend Function Click(target As Object, name As String) As Button
        Dim button = DirectCast(Member(target, name), Button)
        button.PerformClick()
        Application.DoEvents()
        Return button
    End Function

    Friend Function SlidePanel(form As FrmUninstall) As Controls.SlidePanel
        Return DirectCast(Member(form, "SlidePanel"), Controls.SlidePanel)
    End Function

    ''' <summary>The dialog the slide panel shows now.</summary>
    Friend Function Hosted(Of T As Form)(form As FrmUninstall) As T
        Return SlidePanel(form).Controls.OfType(Of T)().Single()
    End Function

    Friend Function Setting(name As String) As String
        Return SmartySettings.GetSetting(SmartySettings.SettingScope.Current, name)
    End Function

End Module
