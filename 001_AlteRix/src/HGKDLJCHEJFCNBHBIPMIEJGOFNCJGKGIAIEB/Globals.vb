Imports System.Globalization
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Friend Module Globals
    ''' <summary>
    ''' True if we're going to do basic scan
    ''' </summary>
    ''' <remarks></remarks>
    Public IsBasicScan As Boolean = False

    Public MainWindow As MainForm
    Private m_Culture As CultureInfo
    Private m_OSName As String

    Public Property CurrentCulture As CultureInfo
        Get
            Return m_Culture
        End Get
        Set(ByVal value As CultureInfo)
            m_Culture = value
        End Set
    End Property

    Public ReadOnly Property OSName As String
        Get
            Return m_OSName
        End Get
    End Property

    Public ReadOnly Property IsXP As Boolean
        Get
            ' Minor 1 and 2 both match, so 5.1 and 5.2 count as XP and 5.0 does not.
            Return (Environment.OSVersion.Version.Major = 5 AndAlso ((Environment.OSVersion.Version.Minor >= 1))) 'XP
        End Get
    End Property

    ''' <summary>Detects if we running on win 8 and above.</summary>
    Public ReadOnly Property IsWin8OrAbove As Boolean
        Get
            ' The second clause covers majors above 6, for example 10.0, where Minor 0 would fail
            ' the first clause; 6.1 gives False.
            Return ((Environment.OSVersion.Version.Major >= 6 AndAlso ((Environment.OSVersion.Version.Minor >= 2))) OrElse ((Environment.OSVersion.Version.Major > 6)))
        End Get
    End Property

    Public ReadOnly Property IsWin7OrAbove As Boolean
        Get
            Return ((Environment.OSVersion.Version.Major >= 6 AndAlso ((Environment.OSVersion.Version.Minor >= 1))) OrElse ((Environment.OSVersion.Version.Major > 6)))
        End Get
    End Property

    Public ReadOnly Property IsVistaOrAbove As Boolean
        Get
            ' Minor is never negative, so this is True for any major version of 6 or later.
            Return ((Environment.OSVersion.Version.Major >= 6 AndAlso ((Environment.OSVersion.Version.Minor >= 0))) OrElse ((Environment.OSVersion.Version.Major > 6)))
        End Get
    End Property

    Sub AddShellMenuEntry(ByVal Optional AddThanksLink As Boolean = False)
        ' This one check on the command key drives both writes below.
        Dim Exists As Boolean = RegistryHelper.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command")

        ' An existing label is only rewritten when AddThanksLink is set.
        If (Not Exists OrElse AddThanksLink) Then
            RegistryHelper.SetValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4", "", My.Resources.Uninstall_with_Smarty_Uninstal, RegistryHelper.RegistryValueKind.String)
        End If


        ' Quoting %L keeps a path with spaces as a single argument.
        Dim cmd As String = (My.Application.Info.DirectoryPath & "\AlteRix.exe ""%L""")

        Dim proposedString As String = RegistryHelper.GetValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command", String.Empty, "", False)

        ' Only overwrite it if the entry is not present or doesn't match
        If ((Not Exists) OrElse (Not cmd.Equals(proposedString, StringComparison.OrdinalIgnoreCase))) Then
            RegistryHelper.SetValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command", "", cmd, RegistryHelper.RegistryValueKind.String)
        End If

    End Sub

    ''' <summary>
    ''' Makes sure license files and their format are associated
    ''' </summary>
    ''' <remarks></remarks>
    Sub AssociateLicense()
        Try

            ' Because this runs inside the Try, a failure here is reported and skips the
            ' association steps.
            AddShellMenuEntry()

            Const ASSOCIATION_NAME_ID As String = "SmartyLicenseFile"

            'check and fix for extension and associations.
            If (RegistryHelper.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense") AndAlso RegistryHelper.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, ASSOCIATION_NAME_ID & "\shell\open\command")) Then
                'if everything is in order -> leave as it is

            Else
                'extension is wrong -> redo everything

                RegistryHelper.DeleteKey(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense")
                ' The default value names the ProgID; it must equal ASSOCIATION_NAME_ID or the
                ' open command below is never found.
                RegistryHelper.SetValue(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense", String.Empty, "SmartyLicenseFile", RegistryHelper.RegistryValueKind.String)

                'brute force-y deleting entire command key and creating it again.
                RegistryHelper.DeleteKey(RegistryClasses.HKEY_CLASSES_ROOT, ASSOCIATION_NAME_ID & "\shell\open\command")
                RegistryHelper.SetValue(RegistryClasses.HKEY_CLASSES_ROOT, ASSOCIATION_NAME_ID & "\shell\open\command", String.Empty, Application.ExecutablePath & " ""%l"" ", RegistryHelper.RegistryValueKind.String)

            End If

            ' This is checked outside the repair branch, so an existing icon survives a repair.
            If (Not RegistryHelper.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, ASSOCIATION_NAME_ID & "\DefaultIcon")) Then
                ' ",1" selects icon index 1 in the executable, not the first icon.
                RegistryHelper.SetValue(RegistryClasses.HKEY_CLASSES_ROOT, ASSOCIATION_NAME_ID & "\DefaultIcon", String.Empty, Application.ExecutablePath & ",1", RegistryHelper.RegistryValueKind.String)
            End If

        Catch ex As Exception
            ErrorReporter.Instance.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes settings
    ''' </summary>
    ''' <remarks></remarks>
    Sub RefreshSettingsIfNeeded()
        ' Only the exact value "1" triggers a reload; a missing or other value skips it.
        If SettingsStore.GetSetting(SettingsStore.StoreSection.Secondary, "fullrefresh") = "1" Then
            ' If the settings file is missing, the flag is left unchanged and the check repeats on
            ' the next call.
            If SettingsManager.FileExists(AppPaths.Current.SettingsFilePath) Then
                Dim currentPath As String = (AppPaths.Current.SettingsFilePath)
                Dim ex As Exception = Nothing
                ' The error returned in ex is not checked, so the flag is reset whether the load
                ' succeeded or not.
                SettingsManager.LoadSettings(currentPath, ex)
                SettingsStore.SetSetting(SettingsStore.StoreSection.Secondary, "fullrefresh", "0")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fetches the name of the operating system
    ''' </summary>
    ''' <remarks></remarks>
    Sub RecongnizeOS()
        Dim computerInfo As New Microsoft.VisualBasic.Devices.Computer
        m_OSName = computerInfo.Info.OSFullName
    End Sub

    ''' <summary>
    ''' Removes the installer entry from the AddRemoveNames list.
    ''' </summary>
    ''' <remarks></remarks>
    Sub PurgeThatVolatileTable()
        Try
            Dim proposedString As Object = RegistryHelper.GetValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileAssociation", "AddRemoveNames", "", False)
            If proposedString IsNot Nothing Then
                Dim ctaleStr As String = proposedString.ToString
                If (ctaleStr.ICTContains("Install")) Then
                    ' Only "Install;" with its semicolon is removed, case-sensitive and at every
                    ' occurrence: "A;Install;B;" becomes "A;B;".
                    RegistryHelper.SetValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileAssociation", "AddRemoveNames", ctaleStr.Replace("Install" + ";", String.Empty), RegistryHelper.RegistryValueKind.String)
                End If
            End If

        Catch ex As Exception
            ErrorReporter.Instance.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the given form and also tries to figure out if we're running as a forced scan, and if so
    ''' set the active application's state accordingly.
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <param name="ForceClose"></param>
    ''' <remarks></remarks>
    Sub SafelyCloseForm(ByVal frm As Form, ByVal Optional ForceClose As Boolean = False)
        Try

            ' Check if we're a child
            Dim isChild As Boolean = False
            ' Only a SlidePanel parent counts; forms with any other parent are closed directly.
            If (frm.Parent IsNot Nothing) Then isChild = (TypeOf frm.Parent Is DevComponents.DotNetBar.Controls.SlidePanel)

            ' Checks if we need to set as existing
            Dim DoingForcedScan As Boolean = ((frm.Tag IsNot Nothing) AndAlso CBool(frm.Tag) AndAlso (frm.DialogResult = Windows.Forms.DialogResult.OK))

            ' If a Tag can't be converted by CBool, it throws above; the Catch reports it and the
            ' form stays open.
            If ((isChild) AndAlso (MainWindow IsNot Nothing)) Then
                ' ForceClose suppresses the forced-scan state even when the dialog returned OK.
                MainWindow.CloseChild(frm, (DoingForcedScan AndAlso (Not ForceClose)))
            Else
                frm.Close()
            End If

        Catch ex As Exception
            ErrorReporter.Instance.Handle(ex)
        End Try
    End Sub


End Module
End Namespace
