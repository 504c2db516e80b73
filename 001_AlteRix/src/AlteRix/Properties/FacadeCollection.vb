Option Strict On
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Common

Namespace AlteRix.Properties


	''' <summary>
	''' Contains shared language strings.
	''' </summary>
	Public Class FacadeCollection

#Region "Items"

		''' <summary>
		''' 'B'
		''' </summary>
		Public Shared m_AccountCollection As String

		''' <summary>
		''' 'KB'
		''' </summary>
		Public Shared m_TagCollection As String

		''' <summary>
		''' 'MB'
		''' </summary>
		Public Shared filterCollection As String

		''' <summary>
		''' 'GB'
		''' </summary>
		Public Shared m_BroadcasterCollection As String

		''' <summary>
		''' 'GB, MB, KB'
		''' </summary>
		Public Shared m_InterceptorCollection As String()

		''' <summary>
		''' Translator text.
		''' </summary>
		Public Shared Property Language As String = String.Empty

		Public Shared Property LanguageId As Short

		''' <summary> Blank text. </summary>
		Public Shared Property EmptyText As String = String.Empty

		''' <summary>
		''' 'N/A'
		''' </summary>
		Public Shared Property NotAvailable As String = String.Empty

		Public Shared Property TextList As List(Of String) = New List(Of String)

		''' <summary>
		''' 'Newly Installed :'
		''' </summary>
		Public Shared m_ParamsCollection As String = String.Empty

		''' <summary>
		''' Possible Broken Installations
		''' </summary>
		Public Shared m_ConfigurationCollection As String = String.Empty

		''' <summary>
		''' Windows Updates
		''' </summary>
		Public Shared _RegCollection As String = String.Empty

		''' <summary>
		''' 'System hidden components'
		''' </summary>
		Public Shared m_ThreadCollection As String = String.Empty

		''' <summary>
		''' 'Installed Programs'
		''' </summary>
		Public Shared m_SchemaCollection As String = String.Empty

		''' <summary>
		''' 'Installed Programs (32-bit)'
		''' </summary>
		Public Shared procCollection As String = String.Empty

		''' <summary>
		''' 'Installed Programs (64-bit)'
		''' </summary>
		Public Shared specificationItem As String = String.Empty

		''' <summary>
		''' Available Snapshots
		''' </summary>
		Public Shared wrapperItem As String = String.Empty

		''' <summary>
		''' 'Installed'
		''' </summary>
		Public Shared m_CollectionItem As String = String.Empty

		''' <summary>
		''' 'Broken'
		''' </summary>
		Public Shared _ItemItem As String = String.Empty

		''' <summary>
		''' 'System'
		''' </summary>
		Public Shared _SingletonItem As String = String.Empty

		''' <summary>
		''' Size labels.
		''' </summary>
		Public Shared ReadOnly m_MethodItem As String() = {"XS", "S", "M", "L", "XL", "XXL"}

#End Region
#Region "Languages"

		''' <summary>
		''' Saved language name.
		''' </summary>
		Private Shared savedLanguageName As String = ""

		Private Shared savedCulture As CultureInfo

		'Gets or sets the available languages.
		Public Shared Property AvailableCultures As IEnumerable(Of CultureInfo)

		''' <summary>
		''' Holds the setting as read by the last GetCurrentUiCulture call; empty before that call.
		''' </summary>
		Public Shared ReadOnly Property SavedLanguage As String
			Get
				Return savedLanguageName
			End Get
		End Property

		''' <summary>
		''' Set only when the saved setting names a valid culture; the fallback choices do not
		''' update it.
		''' </summary>
		Public Shared ReadOnly Property LoadedCulture As CultureInfo
			Get
				Return savedCulture
			End Get
		End Property

		''' <summary>
		''' Reads each text through My.Resources, which uses the current UI culture at call time, so
		''' call this again after switching the culture.
		''' </summary>
		Public Shared Sub SetSharedLanguageStrings()
			m_AccountCollection = My.Resources.bytes
			m_TagCollection = My.Resources.KB
			filterCollection = My.Resources.MB
			m_BroadcasterCollection = My.Resources.GB
			' Units run from largest to smallest: GB, MB, KB.
			m_InterceptorCollection = {
				m_BroadcasterCollection, filterCollection, m_TagCollection}
			NotAvailable = My.Resources.n_a
			m_ParamsCollection = ""
			m_ConfigurationCollection = My.Resources.Possible_Broken_Installations
			_RegCollection = My.Resources.Windows_Updates
			m_ThreadCollection = My.Resources.System_hidden_Components
			m_SchemaCollection = My.Resources.Installed_Programs
			' Joined with one space; the 64-bit text below is built the same way.
			procCollection = My.Resources.Installed_Programs & " " & My.Resources._32_bit
			specificationItem = My.Resources.Installed_Programs & " " & My.Resources._64_bit
			wrapperItem = My.Resources.Available_Snapshots
			m_ParamsCollection = My.Resources.Newly_Installed
			m_CollectionItem = My.Resources.Installed
			_ItemItem = My.Resources.Broken
			_SingletonItem = My.Resources.System
			Language = My.Resources.Default_Translator
		End Sub

		''' <summary>
		''' Order of choice: saved setting, installer language, exact UI culture, same two-letter
		''' language, then "en". Every choice except the saved one is written back, so the next
		''' start takes the first path.
		''' </summary>
		Public Shared Function GetCurrentUiCulture() As CultureInfo

			Try

				' Get language list
				If AvailableCultures Is Nothing Then
					' Filled once and kept; satellite folders added later are not seen by this
					' process.
					AvailableCultures = EnumSatelliteLanguages.ToList
				End If

				' Try to load our saved language.
				savedLanguageName = GetUiLanguage()

				If Not String.IsNullOrEmpty(savedLanguageName) Then

					Try

						' An unknown name throws CultureNotFoundException; it is handled and the
						' search goes on with the installer language. A valid saved name is
						' returned even if no satellite folder exists for it.
						savedCulture = CultureInfo.GetCultureInfo(savedLanguageName)

						If savedCulture IsNot Nothing Then
							Return savedCulture
						End If
					Catch ex As Exception
						ex.Handle(Nothing, True, Nothing)
					End Try

				End If

				Dim cultureInfos As List(Of CultureInfo) = AvailableCultures.ToList

				' Determine using the installer language name.
				Dim osLanguageName As String = GetInstallerLanguage()

				If Not String.IsNullOrEmpty(osLanguageName) Then
					Try
						' The installer may store a display, native or culture name, so all three
						' are compared, ignoring case.
						Dim requestedCulture As CultureInfo = cultureInfos.FirstOrDefault(
							Function(c) c.DisplayName.Equals(osLanguageName, StringComparison.CurrentCultureIgnoreCase) OrElse
								   c.Name.Equals(osLanguageName, StringComparison.CurrentCultureIgnoreCase) OrElse
								   c.NativeName.Equals(osLanguageName, StringComparison.CurrentCultureIgnoreCase))

						If requestedCulture IsNot Nothing Then
							SaveUiLanguage(requestedCulture)
							Return requestedCulture
						End If
					Catch ex As Exception
						ex.Handle(Nothing, True, Nothing)
					End Try
				End If

				' Try simpler match.
				Dim requestedCulture2 As CultureInfo = cultureInfos.
					SingleOrDefault(Function(cultureInfo) cultureInfo.Equals(CultureInfo.CurrentUICulture))

				' Falls back to the neutral language, e.g. UI culture "de-AT" picks the first "de"
				' entry such as "de" or "de-DE". SingleOrDefault above throws if two entries
				' match; the outer handler then leads to "en".
				If requestedCulture2 Is Nothing Then
					requestedCulture2 = cultureInfos.FirstOrDefault(Function(cultureInfo) cultureInfo.TwoLetterISOLanguageName.Equals(CultureInfo.CurrentUICulture.TwoLetterISOLanguageName))
				End If

				If requestedCulture2 IsNot Nothing Then
					SaveUiLanguage(requestedCulture2)
					Return requestedCulture2
				End If

			Catch ex As Exception
				ex.Handle(Nothing, True, Nothing)
			End Try

			' Set default language.
			Dim defaultCulture As CultureInfo = CultureInfo.GetCultureInfo("en")
			' Saved so the next start takes the saved-setting path.
			SaveUiLanguage(defaultCulture)
			Return defaultCulture
		End Function

		Public Shared Sub SaveUiLanguage(culture As CultureInfo)
			' Stores culture.Name, e.g. "de-DE", which GetUiLanguage returns and GetCultureInfo
			' reads back. culture must not be Nothing.
			ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "Language", culture.Name)
		End Sub

		Public Shared Function GetUiLanguage() As String
			Return ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "Language")
		End Function

		Public Shared Function GetInstallerLanguage() As String
			Return ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "InstallerLanguage")
		End Function

		''' <summary>
		''' Loads all languages (.resources.dll) into a combobox.
		''' </summary>
		''' <param name="comboLanguage">Combobox to fill with loaded languages.</param>
		Public Shared Sub LoadLanguages(comboLanguage As ComboBoxEx)
			' Items are appended without clearing, so a second call lists each language twice.
			' AvailableCultures must be filled first; a null list throws here, and this overload
			' does not catch it.
			GetLanguageComboItems().ToList().ForEach(Sub(language)
														 comboLanguage.Items.Add(language)
													 End Sub)

			' Select appropriate culture info automatically with used language (in that language).
			Dim itemToSelect As ComboBoxItem = comboLanguage.Items.
				Cast(Of ComboBoxItem)().
				FirstOrDefault(Function(item) item.Name = MethodSerializer.AwakeRecord.ThreeLetterISOLanguageName)

			' Item names are three-letter codes, so "en-US" and "en-GB" both match "eng" and the
			' first listed wins; with no match the selection is left as it was.
			If itemToSelect IsNot Nothing Then
				comboLanguage.SelectedItem = itemToSelect
			End If
		End Sub

		''' <summary>
		''' Loads all languages (.resources.dll) into a combobox.
		''' </summary>
		''' <param name="comboLanguage">Combobox to fill with loaded languages.</param>
		Public Shared Sub LoadLanguages(comboLanguage As ComboBoxItem)

			Try

				' Cleared first so repeated calls do not duplicate entries.
				comboLanguage.Items.Clear()

				GetLanguageComboItems().ToList().ForEach(Sub(language)
															 comboLanguage.Items.Add(language)
														 End Sub)

				' Select appropriate culture info automatically with used language (in that language).
				Dim itemToSelect As ComboBoxItem = comboLanguage.Items.
					Cast(Of ComboBoxItem)().
					FirstOrDefault(Function(item) item.Name = MethodSerializer.AwakeRecord.ThreeLetterISOLanguageName)

				If itemToSelect IsNot Nothing Then
					comboLanguage.SelectedItem = itemToSelect
				End If

			Catch ex As Exception
				ex.Handle(Nothing, True, Nothing)
			End Try

		End Sub

		''' <summary>
		''' Enumerates the language assemblies within applications output folder to detect the available languages.
		''' </summary>
		Public Shared Iterator Function EnumSatelliteLanguages() As IEnumerable(Of CultureInfo)
			Dim baseDirectory As String = AppDomain.CurrentDomain.BaseDirectory

			' Enumerate subfolders in the base directory
			For Each folder As String In Directory.GetDirectories(baseDirectory)

				' Returns the last path segment; culture names contain no dot, so nothing is cut
				' off.
				Dim folderName As String = Path.GetFileNameWithoutExtension(folder)

				' Store the major language part (if any).
				If folderName.Length <= 5 AndAlso
				  (folderName.Length <= 2 Or folderName.Contains("-")) Then

					' Accepts names like "de" or "pt-BR" (at most 5 characters, two letters or
					' hyphenated); "zh-Hans" and "fil" are skipped.
					Dim currentLanguage As CultureInfo = Nothing

					Try
						currentLanguage = CultureInfo.GetCultureInfo(folderName)
					Catch
					End Try

					' Check if the subfolder contains a resource assembly.
					Dim resourceAssemblyName As String = Path.GetFileNameWithoutExtension(Assembly.GetExecutingAssembly.Location) & ".resources.dll"

					' find language dll language name.
					If File.Exists(Path.Combine(Path.Combine(baseDirectory, folderName), resourceAssemblyName)) Then
						' Yields Nothing when the folder name is no known culture but the folder
						' holds the resource assembly.
						Yield currentLanguage
					End If
				End If
			Next
		End Function

		''' <summary>
		''' Get all languages that have a resource set.
		''' </summary>
		Public Shared Iterator Function GetAvailableLanguages() As IEnumerable(Of String)
			' With tryParents False only cultures with their own resources are yielded; the
			' invariant culture also yields, since it maps to the main assembly resources. Errors
			' for single cultures are skipped.
			Dim rm = New ResourceManager(GetType(My.Resources.Resources))

			' compile list of culture with string table.
			For Each culture As CultureInfo In CultureInfo.GetCultures(CultureTypes.AllCultures)

				Try

					Dim rs = rm.GetResourceSet(culture, True, False)

					If rs IsNot Nothing Then
						' rs non-null => has a resource set
						Yield culture.DisplayName
					End If

				Catch ex As Exception
				End Try
			Next
		End Function

		''' <summary>
		''' Loads the available languages (.resources.dll) into an enumerable.
		''' </summary>
		Private Shared Iterator Function GetLanguageComboItems() As IEnumerable(Of ComboBoxItem)
			' AvailableCultures must be filled (by GetCurrentUiCulture) before enumerating, or
			' this throws.
			For Each cultureInfo As CultureInfo In FacadeCollection.AvailableCultures
				Dim name As String = cultureInfo.ThreeLetterISOLanguageName
				' Title-cased with the current culture, e.g. native name "español (España)"
				' becomes "Español (España)".
				Dim title As String = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(cultureInfo.NativeName)

				' Hardcoded correction for languages that are only available usually as English name.
				If name.Equals("ukr") Then
					title = "Українська"
				End If

				' Name carries the three-letter code used for selection; Tag keeps the full
				' culture name, e.g. "en-GB", which the three-letter code alone cannot tell apart.
				Dim comboItem As New ComboBoxItem(name, title) With {
					.Tag = cultureInfo.Name}

				Yield comboItem
			Next
		End Function

#End Region

	End Class

End Namespace
