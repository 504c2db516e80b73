Namespace AlteRix

    ''' <summary>The license kinds the About box names; anything else is shown as trial.</summary>
    Public Enum LicenseType
        Trial
        Standard
        Lifetime
    End Enum

    Public NotInheritable Class SmartyIo

        ' The license Licensing2 accepted; Nothing while the program is unlicensed.
        Private Shared _license As Licensing.LicenseCodec.LicenseData

        ''' <summary>
        ''' Looks for the license through the library's provider (GetLicense) unless one is already
        ''' held.
        ''' </summary>
        Public Shared Sub Init()
            If _license IsNot Nothing Then Return
            Dim provider As New Licensing2.FileLicenseProvider()
            If provider.GetLicense(Nothing, GetType(SmartyIo), Nothing, False) IsNot Nothing Then
                _license = provider.AcceptedLicense
            End If
        End Sub

        ''' <summary>
        ''' Reads the file and hands its bytes to Licensing2; the license is kept only when the
        ''' library accepts it. An unreadable or refused file leaves the state as it was. The program
        ''' passes True from the open-file dialog and False from the command line; the check is the
        ''' same for both.
        ''' </summary>
        Public Shared Function LoadLicense(ByVal path As String, ByVal fromDialog As Boolean) As Boolean
            Dim bytes As Byte()
            Try
                bytes = IO.File.ReadAllBytes(path)
            Catch ex As Exception
                Return False
            End Try
            Dim provider As New Licensing2.FileLicenseProvider()
            If provider.DusZeJ6mvO(bytes) Is Nothing Then Return False
            _license = provider.AcceptedLicense
            Return True
        End Function

        ''' <summary>A registered, non-evaluation license that covers this build.</summary>
        Public Shared Function IsValid() As Boolean
            Return _license IsNot Nothing AndAlso _license.IsRegistered AndAlso Not _license.IsEvaluation AndAlso Not IsUpgradeRequired
        End Function

        ''' <summary>An evaluation license whose days have not run out.</summary>
        Public Shared Function IsValidDays() As Boolean
            Return _license IsNot Nothing AndAlso _license.IsEvaluation AndAlso DateTime.Now < _license.RegistrationDate.AddDays(_license.EvaluationDays)
        End Function

        Public Shared ReadOnly Property Type As LicenseType
            Get
                If _license Is Nothing OrElse _license.IsEvaluation Then Return LicenseType.Trial
                Select Case _license.EvaluationKind
                    Case Licensing.LicenseCodec.License.EvaluationType.Standard
                        Return LicenseType.Standard
                    Case Licensing.LicenseCodec.License.EvaluationType.Lifetime
                        Return LicenseType.Lifetime
                    Case Else
                        Return LicenseType.Trial
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Owner and order details of the accepted license: RegName, Company and Date from its own
        ''' fields, the others (Email, OrderId, Seller, Quantity) from its stored data. "" without.
        ''' </summary>
        Public Shared Function GetAdvancedInfo(ByVal name As String) As String
            If _license Is Nothing Then Return ""
            Select Case name
                Case "RegName"
                    Return _license.RegisteredName
                Case "Company"
                    Return _license.RegisteredCompany
                Case "Date"
                    Return _license.RegistrationDate.ToShortDateString()
                Case Else
                    If _license.StoreData Is Nothing OrElse Not _license.StoreData.ContainsKey(name) Then Return ""
                    Return CStr(_license.StoreData(name))
            End Select
        End Function

        ''' <summary>
        ''' Whether a release of this date needs a new license: always without one; a Lifetime
        ''' license covers every release, any other only those released by its registration date.
        ''' </summary>
        Public Shared Function IsNewLicenseRequired(ByVal releaseDate As Date) As Boolean
            If _license Is Nothing Then Return True
            Return Type <> LicenseType.Lifetime AndAlso releaseDate > _license.RegistrationDate
        End Function

        ''' <summary>The held license does not cover this build's release date (when it is known).</summary>
        Public Shared ReadOnly Property IsUpgradeRequired As Boolean
            Get
                Return _license IsNot Nothing AndAlso VersionInfo.ReleaseDate.HasValue AndAlso IsNewLicenseRequired(VersionInfo.ReleaseDate.Value)
            End Get
        End Property

    End Class

End Namespace
