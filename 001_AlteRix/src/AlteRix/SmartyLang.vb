' Chooses and saves the UI culture, fills shared display strings from the resource file, and
' builds language pickers from satellite resource folders. GetCurrentUiCulture fills
' AvailableCultures once through EnumSatelliteLanguages. It then tries the saved "Language"
' setting, the installer language, the system UI culture and finally "en", saving the winner back
' to settings. LoadLanguages and GetLanguageComboItems read AvailableCultures, so
' GetCurrentUiCulture or a direct assignment must run first. SetSharedLanguageStrings copies
' resource strings into the shared fields used as group names and size units.
Imports System.Globalization
Imports System.Runtime.CompilerServices

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

Namespace AlteRix
Public Class SmartyLang
    Public Shared ByteText As String
    Public Shared KilobyteText As String
    Public Shared MegabyteText As String
    Public Shared GigabyteText As String
    ''' <summary>
    ''' Stays Nothing until SetSharedLanguageStrings runs, then holds the gigabyte, megabyte and
    ''' kilobyte labels in that order.
    ''' </summary>
    Public Shared SizeUnits() As String
    Public Shared Property TranslatorName As String = String.Empty

    Public Shared Property CurrFontChar As Short
    Public Shared Property GlobalLanguage As String = String.Empty
    Public Shared Property NaMessage As String = String.Empty
    Public Shared Property ListLanguages As New List(Of String)
    Public Shared GroupNameNewlyInstalled As String = String.Empty
    Public Shared GroupNameBroken As String = String.Empty
    Public Shared GroupNameWinUpdate As String = String.Empty
    Public Shared GroupNameSystem As String = String.Empty
    Public Shared GroupNameRegular As String = String.Empty
    Public Shared GroupNameRegular32 As String = String.Empty
    Public Shared GroupNameRegular64 As String = String.Empty
    Public Shared GroupNameSnapshots As String = String.Empty
    Public Shared Installed As String = String.Empty
    Public Shared Broken As String = String.Empty
    Public Shared System As String = String.Empty
    Public Shared ReadOnly SizeSymbols() As String = {"XS", "S", "M", "L", "XL", "XXL"}

    ''' <summary>
    ''' Every label is read from My.Resources at call time, so the fields follow the resource
    ''' culture current then; call it again after switching culture to refresh them.
    ''' </summary>
    Public Shared Sub SetSharedLanguageStrings()
        ByteText = My.Resources.bytes
        KilobyteText = My.Resources.KB
        MegabyteText = My.Resources.MB
        GigabyteText = My.Resources.GB
        SizeUnits = {GigabyteText, MegabyteText, KilobyteText}
        NaMessage = My.Resources.n_a
        GroupNameNewlyInstalled = ""
        GroupNameBroken = My.Resources.Possible_Broken_Installations
        GroupNameWinUpdate = My.Resources.Windows_Updates
        GroupNameSystem = My.Resources.System_hidden_Components
        GroupNameRegular = My.Resources.Installed_Programs
        ' The bitness group names are the installed-programs label, a space, then the 32-bit or
        ' 64-bit label.
        GroupNameRegular32 = My.Resources.Installed_Programs + " " + My.Resources._32_bit
        GroupNameRegular64 = My.Resources.Installed_Programs + " " + My.Resources._64_bit
        GroupNameSnapshots = My.Resources.Available_Snapshots


        GroupNameNewlyInstalled = My.Resources.Newly_Installed
        Installed = My.Resources.InstalledApps
        Broken = My.Resources.Broken
        System = My.Resources.System
        TranslatorName = My.Resources.Default_Translator
    End Sub

    ''' <summary>
    ''' Raw value of the saved "Language" setting, kept even when it is not a valid culture name.
    ''' </summary>
    Private Shared _customLanguageTwoLetterFormat As String = ""
    Private Shared _customUiCulture As CultureInfo

    Public Shared ReadOnly Property CustomLanguageTwoLetterFormat As String
        Get
            Return _customLanguageTwoLetterFormat
        End Get
    End Property

    Public Shared ReadOnly Property CustomUiCulture As CultureInfo
        Get
            Return _customUiCulture
        End Get
    End Property

    Public Shared Property AvailableCultures As IEnumerable(Of CultureInfo)

    ''' <summary>
    ''' Each source is tried in turn. A saved name that is not a known culture makes GetCultureInfo
    ''' throw, which is logged before the next source is tried. Any exception outside the inner
    ''' blocks skips straight to the "en" fallback.
    ''' </summary>
    Public Shared Function GetCurrentUiCulture() As CultureInfo
        Try
            ' Enumerated once and cached as a list, so folders added later are not seen until
            ' AvailableCultures is set back to Nothing.
            If AvailableCultures Is Nothing Then AvailableCultures = EnumSatelliteLanguages().ToList()

            _customLanguageTwoLetterFormat = GetUiLanguage()
            If Not String.IsNullOrEmpty(_customLanguageTwoLetterFormat) Then
                Try
                    _customUiCulture = CultureInfo.GetCultureInfo(_customLanguageTwoLetterFormat)
                    ' The saved culture is returned without checking it against AvailableCultures.
                    If _customUiCulture IsNot Nothing Then Return _customUiCulture
                Catch ex As Exception
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try
            End If

            Dim supportedCultures = AvailableCultures.ToList()


            Dim installerLang = GetInstallerLanguage()
            If Not String.IsNullOrEmpty(installerLang) Then
                Try

                    ' The installer setting may hold a display name, a culture name such as
                    ' "de-DE" or a native name, and all three are compared ignoring case.
                    Dim installerLanguage = supportedCultures.FirstOrDefault(Function(c) c.DisplayName.Equals(installerLang, StringComparison.CurrentCultureIgnoreCase) OrElse c.Name.Equals(installerLang, StringComparison.CurrentCultureIgnoreCase) OrElse c.NativeName.Equals(installerLang, StringComparison.CurrentCultureIgnoreCase))


                    If installerLanguage IsNot Nothing Then
                        ' Once saved under "Language", the next call returns at the first step and
                        ' no longer consults the installer setting.
                        SaveUiLanguage(installerLanguage)
                        Return installerLanguage
                    End If
                Catch ex As Exception
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try
            End If

            ' An exact match comes first. Otherwise any culture with the same two-letter code is
            ' used, so a "de-AT" system falls back to whichever of "de" or "de-DE" is listed
            ' first.
            Dim culture = supportedCultures.SingleOrDefault(Function(candidate) candidate.Equals(CultureInfo.CurrentUICulture))
            If culture Is Nothing Then culture = supportedCultures.FirstOrDefault(Function(candidate) candidate.TwoLetterISOLanguageName.Equals(CultureInfo.CurrentUICulture.TwoLetterISOLanguageName))

            If culture IsNot Nothing Then
                SaveUiLanguage(culture)
                Return culture
            End If

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        ' Reached when no source matched or an outer exception occurred, and "en" is saved so
        ' later calls start from it.
        Dim result = CultureInfo.GetCultureInfo("en")
        SaveUiLanguage(result)

        Return result
    End Function

    Public Shared Sub SaveUiLanguage(culture As CultureInfo)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "Language", culture.Name)
    End Sub

    Public Shared Function GetUiLanguage() As String
        Dim language As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "Language")

        Return language
    End Function

    Public Shared Function GetInstallerLanguage() As String
        Dim language As String = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "InstallerLanguage")

        Return language
    End Function

    Public Shared Sub LoadLanguages(comboLanguage As DevComponents.DotNetBar.Controls.ComboBoxEx)
        GetLanguageComboItems().ToList().ForEach(Sub(language) comboLanguage.Items.Add(language))
        ' Items are named by three-letter ISO code, so selection compares that code and leaves the
        ' selection unchanged on no match. This overload adds without clearing.
        Dim item = comboLanguage.Items.Cast(Of DevComponents.DotNetBar.ComboBoxItem).FirstOrDefault(Function(i) i.Name = AppCore.ShellHelper.CurrentUiCulture.ThreeLetterISOLanguageName)
        If item IsNot Nothing Then comboLanguage.SelectedItem = item
    End Sub

    Public Shared Sub LoadLanguages(comboLanguage As DevComponents.DotNetBar.ComboBoxItem)
        Try
            comboLanguage.Items.Clear()
            GetLanguageComboItems().ToList().ForEach(Sub(language) comboLanguage.Items.Add(language))
            Dim item = comboLanguage.Items.Cast(Of DevComponents.DotNetBar.ComboBoxItem).FirstOrDefault(Function(i) i.Name = AppCore.ShellHelper.CurrentUiCulture.ThreeLetterISOLanguageName)
            If item IsNot Nothing Then comboLanguage.SelectedItem = item
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Iterator Function EnumSatelliteLanguages() As IEnumerable(Of CultureInfo)
        For Each d In Directory.GetDirectories(AppDomain.CurrentDomain.BaseDirectory)
            Dim folder As String = Path.GetFileNameWithoutExtension(d)
            ' And binds tighter than OrElse, so names of up to two characters are kept, three to
            ' five only with a hyphen, and longer ones are skipped. For example, "de" and "pt-BR"
            ' pass, while "bin" and "zh-Hans" do not.
            If folder.Length > 5 OrElse folder.Length > 2 And Not folder.Contains("-") Then Continue For
            Dim culture As CultureInfo = Nothing

            Try
                culture = CultureInfo.GetCultureInfo(folder)
            Catch
            End Try

            ' A folder counts only if it holds "<assembly name>.resources.dll" named after the
            ' executing assembly.
            Dim mainResource As String = Path.GetFileNameWithoutExtension(Assembly.GetExecutingAssembly().Location) + ".resources.dll"
            If Not File.Exists(Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder), mainResource)) Then Continue For
            Yield culture
        Next
    End Function
    Public Shared Iterator Function GetAvailableLanguages() As IEnumerable(Of String)
        ' Every known culture is probed. With tryParents False a culture is yielded only when it
        ' has its own resource set, and lookups that throw are skipped.
        Dim mgr As New Resources.ResourceManager(GetType(My.Resources.Resources))
        For Each culture As CultureInfo In CultureInfo.GetCultures(CultureTypes.AllCultures)
            Try
                If mgr.GetResourceSet(culture, True, False) IsNot Nothing Then Yield culture.DisplayName
            Catch ex As Exception
                'Satellite resources for this culture is not available.
            End Try
        Next
    End Function
    ''' <summary>
    ''' Iterates AvailableCultures directly, so this throws if it is still Nothing. Each item's name
    ''' is the three-letter ISO code, its text the title-cased native name, and its Tag the full
    ''' culture name.
    ''' </summary>
    Private Shared Iterator Function GetLanguageComboItems() As IEnumerable(Of DevComponents.DotNetBar.ComboBoxItem)
        For Each availableCulture In AvailableCultures
            Dim twoLetter = availableCulture.ThreeLetterISOLanguageName
            Dim nativeName = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(availableCulture.NativeName)
            If twoLetter.Equals("ukr") Then nativeName = "Українська"
            Dim rItem As New DevComponents.DotNetBar.ComboBoxItem(twoLetter, nativeName) With {.Tag = availableCulture.Name}
            Yield rItem
        Next
    End Function
End Class
End Namespace
