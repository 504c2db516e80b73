' Detects the running Windows version from its major, minor and build numbers, and registers shell
' integration in the registry. It also clears a stale setting and closes forms that may sit inside
' a slide panel. AddToContextMenu builds the OS description that LoginRecord returns, so
' LoginRecord yields Nothing until that method has run. AddToContextMenu then calls
' AddUninstallCommandToContextMenu and registers the license-file extension. Every registry read
' and write goes through BridgeWrapperProperty. AddToContextMenu, CheckAssociationKey and
' CloseForm pass exceptions to AlgoSingletonProducer.Handle instead of throwing them.
Imports System.Globalization
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Strategies

Namespace AlteRix.Common
Friend Module MethodSerializer
    Public recordSerializer As Boolean = False

    Private m_IndexerSerializer As String

    Public Property SerializerSerializer As CultureInfo

    ''' <summary>
    ''' Assigned outside this module; while it is Nothing, CloseForm closes slide-panel forms
    ''' directly instead of delegating to it.
    ''' </summary>
    Public listenerSerializer As FacadeMethod

    ''' <summary>
    ''' Holds the OS description built by AddToContextMenu and stays Nothing until that method runs.
    ''' </summary>
    Private propertySerializer As String

    Public Function LoginRecord() As String
        Return propertySerializer
    End Function

    ''' <summary>
    ''' True only for major version 5 with minor 1 or higher, e.g. 5.1 and 5.2; 6.0 gives False
    ''' because the major must equal 5.
    ''' </summary>
    Public Function PatchRecord() As Boolean
        Return (Environment.OSVersion.Version.Major = 5 _
               AndAlso Environment.OSVersion.Version.Minor >= 1)
    End Function

    ''' <summary>
    ''' True from version 6.2 upward: 6.1 fails the minor check, 6.2 and 6.3 pass it, and any major
    ''' above 6 passes regardless of minor, so 10.0 is True even though its minor is 0.
    ''' </summary>
    Public Function ManageRecord() As Boolean
        Return ((Environment.OSVersion.Version.Major >= 6 _
               AndAlso Environment.OSVersion.Version.Minor >= 2) _
               OrElse
               Environment.OSVersion.Version.Major > 6)
    End Function

    ''' <summary>
    ''' Requires major 10 and a build of 22000 or higher; e.g. 10.0.19045 gives False and 10.0.22631
    ''' gives True.
    ''' </summary>
    Public Function RestartRecord() As Boolean
        Return (Environment.OSVersion.Version.Major = 10 _
               AndAlso Environment.OSVersion.Version.Build >= 22000)
    End Function

    ''' <summary>
    ''' Compares only the major number, so any 10.x or later version is True.
    ''' </summary>
    Public Function NewRecord() As Boolean
        Return Environment.OSVersion.Version.Major >= 10
    End Function

    ''' <summary>
    ''' Same shape as ManageRecord with a lower minor threshold: 6.0 is False, while 6.1 and every
    ''' later version are True.
    ''' </summary>
    Public Function StartRecord() As Boolean
        Return ((Environment.OSVersion.Version.Major >= 6 _
                AndAlso Environment.OSVersion.Version.Minor >= 1) _
                OrElse
                Environment.OSVersion.Version.Major > 6)
    End Function

    ''' <summary>
    ''' The minor test is always satisfied, so this reduces to major 6 or higher; 5.1 is False and
    ''' 6.0 is True.
    ''' </summary>
    Public Function VisitRecord() As Boolean
        Return ((Environment.OSVersion.Version.Major >= 6 _
                AndAlso Environment.OSVersion.Version.Minor >= 0) _
                OrElse
                Environment.OSVersion.Version.Major > 6)
    End Function

    ''' <summary>
    ''' The caption is written only when the command key is missing or updateText is True. The
    ''' command itself is rewritten whenever it differs, ignoring case, from the one built from the
    ''' current install directory, so a moved install is repaired on the next call.
    ''' </summary>
    Public Sub AddUninstallCommandToContextMenu(Optional updateText As Boolean = False)
        Dim exists = BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4\command")
        If Not exists OrElse updateText Then
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "exefile\shell\smarty4", "", My.Resources.Uninstall_with_Smarty_Uninstal, BridgeWrapperProperty.TextFlowDirection.String)
        End If
        ' %L is the shell placeholder for the clicked file's path; the surrounding quotes keep a
        ' path with spaces as one argument.
        Dim uninstallCommandValue = Status.ViewSpecification.Info.DirectoryPath & "\AlteRix.exe ""%L"""
        Dim uninstallCommandValueInRegistry = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_CLASSES_ROOT,
                                "exefile\shell\smarty4\command", String.Empty, "", False)

        If Not exists OrElse Not uninstallCommandValue.Equals(uninstallCommandValueInRegistry,
                                                              StringComparison.InvariantCultureIgnoreCase) Then
            BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT,
                                "exefile\shell\smarty4\command", "",
                                uninstallCommandValue, BridgeWrapperProperty.TextFlowDirection.String)
        End If
    End Sub

    Public Sub AddToContextMenu()
        Try
            Dim componentsSubKey As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
            ' Both values are read and stored before any writes, so LoginRecord has its text even
            ' if a later registry write throws; e.g. DisplayVersion X with CurrentBuild 123 gives
            ' "Windows X (123)".
            Dim version = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, componentsSubKey, "DisplayVersion", Nothing, False)
            Dim buildNumber = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, componentsSubKey, "CurrentBuild", Nothing, False)

            propertySerializer = String.Format("Windows {0} ({1})", version, buildNumber)

            AddUninstallCommandToContextMenu(False)

            ' The extension and its open command are written together whenever either key is
            ' missing, so a half-registered association is fully rewritten.
            Dim smlicenseKeyExists = BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense") AndAlso
                                   BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\shell\open\command")

            If Not smlicenseKeyExists Then
                BridgeWrapperProperty.CreateKey(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense")
                BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, ".smlicense", String.Empty, "SmartyLicenseFile", BridgeWrapperProperty.TextFlowDirection.String)
                BridgeWrapperProperty.CreateKey(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\shell\open\command")

                ' Unlike the uninstall verb, this command uses Application.ExecutablePath and is
                ' not refreshed once both keys exist.
                BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\shell\open\command",
                                          String.Empty, Application.ExecutablePath & " ""%l"" ", BridgeWrapperProperty.TextFlowDirection.String)
            End If

            ' Checked separately so the icon is added even when the association already existed;
            ' ",1" selects the icon at index 1 inside the executable.
            If Not BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT,
                                           "SmartyLicenseFile\DefaultIcon") Then
                BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, "SmartyLicenseFile\DefaultIcon",
                                          String.Empty, Application.ExecutablePath & ",1", BridgeWrapperProperty.TextFlowDirection.String)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The file in Struct.m_Queue is removed only when the fullrefresh option is "1" and the path
    ''' exists, and the option is then reset to "0"; there is no Catch here, so errors reach the
    ''' caller.
    ''' </summary>
    Public Sub CheckOldSettings()
        If ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.Options, "fullrefresh") = "1" AndAlso
           ListenerSingletonConsumer.PathExists(Struct.m_Queue) Then
            ListenerSingletonConsumer.RemoveFile(Struct.m_Queue, Nothing)

            ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.Options, "fullrefresh", "0")
        End If
    End Sub

    Public Sub CheckAssociationKey()
        Try
            Dim regValue As Object = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                                              "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileAssociation",
                                              "AddRemoveNames", "", False)

            If regValue IsNot Nothing Then
                Dim value = regValue.ToString()
                ' The check ignores case, but Replace is case-sensitive and removes only
                ' "Install;" with its semicolon: "A;Install;B" becomes "A;B", while a value
                ' lacking that exact form is written back unchanged.
                If MappingItemStrategy.ContainsNoCase(value, "Install") Then
                    BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                                         "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileAssociation",
                                         "AddRemoveNames",
                                         value.Replace("Install;", String.Empty), BridgeWrapperProperty.TextFlowDirection.String)
                End If
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Tag must be Nothing or convertible to Boolean; any other Tag makes CBool throw, and the
    ''' Catch hands that to the error handler without closing the form.
    ''' </summary>
    Public Sub CloseForm(form As Form, Optional dontKeepSlideOpen As Boolean = False)
        Try
            Dim parentIsSlidePanel = False
            If form.Parent IsNot Nothing Then
                parentIsSlidePanel = TypeOf form.Parent Is DevComponents.DotNetBar.Controls.SlidePanel
            End If

            ' A form counts as saved only when its Tag is True and its DialogResult is OK.
            Dim saved = form.Tag IsNot Nothing AndAlso CBool(form.Tag) _
                        AndAlso form.DialogResult = DialogResult.OK

            If parentIsSlidePanel AndAlso listenerSerializer IsNot Nothing Then
                ' The second argument is True only for a saved form when dontKeepSlideOpen is
                ' False; forms outside a slide panel, or with no listener set, are closed
                ' directly.
                listenerSerializer.CloseSlidePanelAndForm(form, saved AndAlso Not dontKeepSlideOpen)
            Else
                form.Close()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Module
End Namespace
