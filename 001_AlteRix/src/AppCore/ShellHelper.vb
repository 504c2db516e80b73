' Shared application helpers: OS version checks, registration of shell entries that launch the
' program, cleanup of leftover settings and registry values, and closing of forms that may sit
' inside a slide panel. AddToContextMenu fills the OS name that OsName returns, so OsName stays
' Nothing until it has run. AddToContextMenu also calls AddUninstallCommandToContextMenu before it
' registers the .smlicense file type. CloseForm needs the shared UninstallForm field to be set
' before it can animate a slide panel; otherwise it closes the form directly. AddToContextMenu,
' CheckAssociationKey and CloseForm pass failures to ErrorLog.Handle instead of throwing, while
' AddUninstallCommandToContextMenu and CheckOldSettings let exceptions reach their caller.
Imports AlteRix

Namespace AppCore
Module ShellHelper
    Public IsBusy As Boolean = False
    ''' <summary>
    ''' Shared form reference read by CloseForm. While it is Nothing, forms inside a slide panel are
    ''' closed directly, without the panel animation.
    ''' </summary>
    Public UninstallForm As FrmUninstall

    Private currentUiCultureValue As Globalization.CultureInfo
    Private reservedValue As String
    ''' <summary>
    ''' Set only by AddToContextMenu, so it stays Nothing before that call.
    ''' </summary>
    Private osNameValue As String

    '''<summary>
    ''' Current UI culture of the application
    '''</summary>
    Public Property CurrentUiCulture As Globalization.CultureInfo
        Get
            Return currentUiCultureValue
        End Get
        Set(ByVal value As Globalization.CultureInfo)
            currentUiCultureValue = value
        End Set
    End Property

    ''' <summary>
    ''' Get os Name
    ''' </summary>
    Public ReadOnly Property OsName As String
        Get
            Return osNameValue
        End Get
    End Property

    ''' <summary>
    ''' Windows XP, XP64.
    ''' </summary>
    Public ReadOnly Property IsWindowsXP As Boolean
        Get
            ' True for versions 5.1 and 5.2 only. Version 5.0 and every 6.x or later give False,
            ' so this is not an "XP or newer" test.
            Return Environment.OSVersion.Version.Major = 5 AndAlso Environment.OSVersion.Version.Minor >= 1
        End Get
    End Property

    ''' <summary>
    ''' Windows 8
    ''' </summary>
    Public ReadOnly Property IsWindows8OrBetter As Boolean
        Get
            ' The second clause covers majors above 6 whose minor is below 2. For example, 10.0
            ' fails the first test (minor 0 < 2) but passes through Major > 6, while 6.1 gives
            ' False.
            Return (Environment.OSVersion.Version.Major >= 6 AndAlso Environment.OSVersion.Version.Minor >= 2) OrElse Environment.OSVersion.Version.Major > 6
        End Get
    End Property

    ''' <summary>
    ''' Windows 11 or higher
    ''' </summary>
    Public ReadOnly Property IsWindows11OrBetter As Boolean
        Get
            ' Windows 11 still reports major 10, so the build number decides: 10.0.19045 gives
            ' False and 10.0.22000 or higher gives True.
            Return (Environment.OSVersion.Version.Major = 10 AndAlso Environment.OSVersion.Version.Build >= 22000)
        End Get
    End Property

    ''' <summary>
    ''' Windows 10 or higher
    ''' </summary>
    Public ReadOnly Property IsWindows10OrBetter As Boolean
        Get
            Return Environment.OSVersion.Version.Major >= 10
        End Get
    End Property

    ''' <summary>
    ''' Windows 7. 
    ''' </summary>
    Public ReadOnly Property IsWindows7OrBetter As Boolean
        Get
            ' Same pattern as the Windows 8 check: 6.0 gives False, 6.1 gives True, and 10.0
            ' passes through Major > 6 even though its minor is 0.
            Return (Environment.OSVersion.Version.Major >= 6 AndAlso Environment.OSVersion.Version.Minor >= 1) OrElse Environment.OSVersion.Version.Major > 6
        End Get
    End Property

    ''' <summary>
    ''' Windows Vista, Windows 7, 8, 8.1. 
    ''' </summary>
    Public ReadOnly Property IsWindowsVistaOrBetter As Boolean
        Get
            ' Minor >= 0 holds for any version, so the result is simply Major >= 6.
            Return (Environment.OSVersion.Version.Major >= 6 AndAlso Environment.OSVersion.Version.Minor >= 0) OrElse Environment.OSVersion.Version.Major > 6
        End Get
    End Property


    ''' <summary>
    ''' Adds element Uninstall with AlteRix to contextMenuItem
    ''' </summary>
    ''' <param name="updateText">Update text</param>
    Public Sub AddUninstallCommandToContextMenu(Optional updateText As Boolean = False)
        ' Read once up front; this one result decides both whether the caption is written and
        ' whether the command is rewritten.
        Dim commandExists = SmartyRegistry.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command")

        ' The caption is written when the command key is missing or the caller forces it with
        ' updateText; otherwise an existing caption is left as it is.
        If Not commandExists OrElse updateText Then
            'set the text
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4", "", My.Resources.Uninstall_with_Smarty_Uninstal, SmartyRegistry.RegistryTypes.REG_SZ)
        End If

        ' Built from the running program's folder, so an install that has moved produces a
        ' different string and triggers a rewrite below.
        Dim regCommand = My.Application.Info.DirectoryPath & "\AlteRix.exe ""%L"""
        ' A missing value comes back as the empty default, which never equals regCommand, so the
        ' command gets written.
        Dim regValue = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command", String.Empty, "", False)

        ' The comparison ignores case, so a stored path that differs only in letter case is kept.
        If Not commandExists OrElse Not regCommand.Equals(regValue, StringComparison.InvariantCultureIgnoreCase) Then
            SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command", "", regCommand, SmartyRegistry.RegistryTypes.REG_SZ)
        End If
    End Sub

    Public Sub AddToContextMenu()
        Try
            Dim versionKeyPath = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
            ' Both values are read with Nothing as the default, and a Nothing argument formats as
            ' empty text, giving "Windows  ()" when both are missing.
            Dim DisplayVersion = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, versionKeyPath, "DisplayVersion", Nothing, False)
            Dim CurrentBuild = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, versionKeyPath, "CurrentBuild", Nothing, False)
            osNameValue = String.Format("Windows {0} ({1})", DisplayVersion, CurrentBuild)

            ' Runs inside this Try, so registry failures while adding the uninstall verb are
            ' logged here instead of reaching the caller.
            AddUninstallCommandToContextMenu()

            'Check for standart file association
            If Not (SmartyRegistry.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense") AndAlso SmartyRegistry.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\shell\open\command")) Then
                ' The extension key and the open command are both rewritten whenever either one is
                ' absent, so a half-registered association is repaired as a whole.
                SmartyRegistry.CreateKey(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense")
                SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense", String.Empty, "SmartyLicenseFile", SmartyRegistry.RegistryTypes.REG_SZ)
                SmartyRegistry.CreateKey(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\shell\open\command")
                ' The trailing space after "%l" becomes part of the stored command string.
                SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\shell\open\command", String.Empty, Application.ExecutablePath & " ""%l"" ", SmartyRegistry.RegistryTypes.REG_SZ)
            End If

            ' Checked separately from the association, and written only when DefaultIcon is
            ' missing. The ",1" suffix selects the icon at index 1 inside the executable.
            If Not SmartyRegistry.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\DefaultIcon") Then
                SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\DefaultIcon", String.Empty, Application.ExecutablePath & ",1", SmartyRegistry.RegistryTypes.REG_SZ)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    '''  Removes old settings
    ''' </summary>
    Public Sub CheckOldSettings()
        'Old "Fullrefresh" settings
        If SmartySettings.GetSetting(SmartySettings.SettingScope.GlobalUser, "fullrefresh") = "1" Then
            ' When the data file is absent, the flag stays "1", so this check repeats on the next
            ' call.
            If SmartyFiles.PathExists(AlteRix.Data.ApplicationsRepository.ApplicationDataFile) Then
                SmartyFiles.RemoveFile(AlteRix.Data.ApplicationsRepository.ApplicationDataFile)
                SmartySettings.SaveSetting(SmartySettings.SettingScope.GlobalUser, "fullrefresh", "0")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Check for FileAssociation key and remove all keys with Install. string
    ''' </summary>
    Public Sub CheckAssociationKey()
        Try
            'Check the key
            Dim regValue As Object = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileAssociation", "AddRemoveNames", "", False)

            If regValue IsNot Nothing Then
                Dim sRegValue = regValue.ToString()

                ' The test ignores case, but Replace is case-sensitive and removes only exact
                ' "Install;" entries. For example, "Setup;Install;Uninstall;" becomes
                ' "Setup;Uninstall;", while a value whose only match is "install;" or a final
                ' "Install" with no semicolon is written back unchanged.
                If SmartyUtils.ContainsNoCase(sRegValue, "Install") Then
                    SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileAssociation", "AddRemoveNames", sRegValue.Replace("Install;", String.Empty), SmartyRegistry.RegistryTypes.REG_SZ)
                End If
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Close form. If form is in slide panel, animates the close
    ''' </summary>
    ''' <param name="form">to close</param>
    Public Sub CloseForm(form As Form, Optional dontKeepSlideOpen As Boolean = False)
        Try
            Dim inSlidePanel As Boolean = False

            If form.Parent IsNot Nothing Then
                ' Only a form whose direct parent is a slide panel counts; a form nested deeper is
                ' closed normally.
                inSlidePanel = TypeOf form.Parent Is DevComponents.DotNetBar.Controls.SlidePanel
            End If

            ' CBool throws on a Tag that cannot convert to Boolean; the catch logs the error and
            ' the form stays open.
            Dim tagged As Boolean = form.Tag IsNot Nothing AndAlso CBool(form.Tag) AndAlso form.DialogResult = DialogResult.OK

            If inSlidePanel AndAlso UninstallForm IsNot Nothing Then
                ' The keep-open flag is passed only when the form is tagged, closed with OK, and
                ' the caller did not set dontKeepSlideOpen.
                UninstallForm.CloseSlidePanelAndForm(form, tagged AndAlso Not dontKeepSlideOpen)
            Else
                form.Close()
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Module
End Namespace
