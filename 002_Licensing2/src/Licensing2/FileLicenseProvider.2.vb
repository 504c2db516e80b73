' Accepts or rejects a license for this provider, either from raw bytes or from a file found in a
' directory. Each candidate is decrypted with the template's encryption key, its public key token
' must match the template's, and, if the license is hardware-locked, its machine id or hardware
' document must match values computed on this machine. On success the accepted license replaces
' `_currentLicense`, whose previous value is cleared first, and its raw bytes go into
' `_licenseBytes`. The hardware identity fields are recomputed for every hardware-locked
' candidate, so they hold the last candidate's values even when validation fails.
Imports System.ComponentModel
Imports System.IO
Imports Licensing
Imports Licensing.LicenseCodec
Imports hsnLdkMtt9W3LiVovy

Namespace Licensing2
Partial Friend Class FileLicenseProvider
    Inherits LicenseProvider

    ''' <summary>
    ''' Decrypts `licenseBytes` with the template's key and settings, then applies the key token
    ''' check and the optional hardware lock; returns True only after storing the license as
    ''' current. Any exception thrown along the way, including one from decryption or from indexing
    ''' the template token, is caught by the outer handler and becomes False.
    ''' </summary>
    Private Function ValidateLicense(ByVal template As LicenseData, ByVal licenseBytes() As Byte) As Boolean
        Try
            Dim license As New LicenseData
            ' The template supplies both the decryption key and the defaults used while loading,
            ' so a template with a different key makes this call fail and the method return False.
            license.LoadFromBytes(licenseBytes, template.EncryptionKey, template)
            Dim keyMatches As Boolean = True
            Dim keyIndex As Integer
            ' Compares the license's token byte by byte with the template's token at the same
            ' index; there is no early exit, so every byte is checked. If the license token is
            ' longer than the template's, indexing the template throws and the outer Catch returns
            ' False.
            For keyIndex = 0 To license.KeyInfo.GetPublicKeyToken().Length - 1
                If license.KeyInfo.GetPublicKeyToken()(keyIndex) <> template.KeyInfo.GetPublicKeyToken()(keyIndex) Then
                    keyMatches = False
                End If
            Next
            ' A token shorter than 32 bytes is rejected even when every byte matched; for example,
            ' a 16-byte token equal to the first 16 bytes of the template token still fails here.
            If license.KeyInfo.GetPublicKeyToken().Length < 32 Then
                keyMatches = False
            End If
            If keyMatches = False Then
                ' The rejected license is cleared before returning, and the same is done on every
                ' failure path below, so a rejected candidate is never left holding loaded data.
                license.Clear()
                Return False
            End If
            ' Licenses without a hardware lock skip all machine checks and go straight to being
            ' stored as current.
            If license.UseHardwareLock = True Then
                ' The identity values are stored in shared fields rather than locals, so they stay
                ' set after this call whether or not the license is accepted. Most of them are
                ' derived from the license's four hardware options, which means two licenses with
                ' different options yield different values on the same machine.
                _identityPart1 = ValueCodec.GetIdentityPart1()
                _identityPart2 = ValueCodec.GetIdentityPart2(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _identityPart3 = ValueCodec.GetIdentityPart3(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _identityPart4 = ValueCodec.GetIdentityPart4(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _identityPart5 = ValueCodec.GetIdentityPart5(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _companyName = ValueCodec.GetCompanyName(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _identityPart7 = ValueCodec.GetIdentityPart7(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _identityPart8 = ValueCodec.GetIdentityPart8(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                _identityPart9 = ValueCodec.GetIdentityPart9()
                ' When the ninth identity value equals resource string 2184, it is replaced by the
                ' seventh value, so the later machine id comparison checks the seventh value
                ' twice.
                If _identityPart9 = StringResources.GetString(2184) Then _identityPart9 = _identityPart7
                ' Without a hardware document, a hardware-locked license can only be accepted
                ' through its machine id; an empty machine id is a rejection.
                If license.HardwareDocument Is Nothing Then
                    If license.MachineId.Length > 0 Then
                        ' Accepted when `MatchesMachineId` agrees or when the machine id's text
                        ' equals any one of the nine computed values; `OrElse` stops at the first
                        ' match, so later identity values are not compared once one succeeds.
                        If ValueCodec.MatchesMachineId(license.MachineId, license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4) OrElse _identityPart1.ToString = license.MachineId.ToString OrElse _identityPart2.ToString = license.MachineId.ToString OrElse _identityPart3.ToString = license.MachineId.ToString OrElse _identityPart4.ToString = license.MachineId.ToString OrElse _identityPart5.ToString = license.MachineId.ToString OrElse _companyName.ToString = license.MachineId.ToString OrElse _identityPart7.ToString = license.MachineId.ToString OrElse _identityPart8.ToString = license.MachineId.ToString OrElse _identityPart9.ToString = license.MachineId.ToString Then
                            ' The previous current license is cleared before it is replaced, so
                            ' callers holding a reference to it will see cleared data.
                            If Not _currentLicense Is Nothing Then
                                _currentLicense.Clear()
                            End If
                            _currentLicense = license
                            Try
                                _licenseBytes = licenseBytes
                            Catch
                            End Try
                            ' Returns here, so the hardware document is never examined on this
                            ' path.
                            Return True
                        Else
                            license.Clear()
                            Return False
                        End If
                    Else
                        license.Clear()
                        Return False
                    End If
                Else
                    ' With a hardware document present, a non-empty machine id alone decides the
                    ' result: a match accepts and a mismatch rejects, and in both cases the
                    ' document comparison below is skipped.
                    If license.MachineId.Length > 0 Then
                        If ValueCodec.MatchesMachineId(license.MachineId, license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4) OrElse _identityPart1.ToString = license.MachineId.ToString OrElse _identityPart2.ToString = license.MachineId.ToString OrElse _identityPart3.ToString = license.MachineId.ToString OrElse _identityPart4.ToString = license.MachineId.ToString OrElse _identityPart5.ToString = license.MachineId.ToString OrElse _companyName.ToString = license.MachineId.ToString OrElse _identityPart7.ToString = license.MachineId.ToString OrElse _identityPart8.ToString = license.MachineId.ToString OrElse _identityPart9.ToString = license.MachineId.ToString Then
                            If Not _currentLicense Is Nothing Then
                                _currentLicense.Clear()
                            End If
                            _currentLicense = license
                            Try
                                _licenseBytes = licenseBytes
                            Catch
                            End Try
                            Return True
                        Else
                            license.Clear()
                            Return False
                        End If
                    End If

                    ' Reached only when the machine id is empty; the document built for this
                    ' machine must then agree with the license's document element by element.
                    Dim hardwareDocument As LicenseDocument = LicenseCodec.GetHardwareDocument()
                    ' Element counts must be equal first, which also keeps the indexed loop below
                    ' from reading past the end of the license's elements.
                    If hardwareDocument.GetElements().Count <> license.HardwareDocument.GetElements().Count Then
                        license.Clear()
                        Return False
                    End If
                    Dim elementIndex As Integer
                    ' Elements are paired by position, not by name, so the same elements in a
                    ' different order are rejected by the name check.
                    For elementIndex = 0 To hardwareDocument.GetElements().Count - 1
                        Dim expectedElement As LicenseElement = hardwareDocument.GetElements().GetElement(elementIndex)
                        Dim licensedElement As LicenseElement = license.HardwareDocument.GetElements().GetElement(elementIndex)
                        ' Value counts must match before values are read by index, for the same
                        ' bounds reason as the element count check.
                        If expectedElement.GetValueCount() <> licensedElement.GetValueCount() Then
                            license.Clear()
                            Return False
                        End If
                        ' Names are compared after trimming, so leading or trailing whitespace
                        ' differences are tolerated.
                        If expectedElement.Name.Trim.ToString <> licensedElement.Name.Trim.ToString Then
                            license.Clear()
                            Return False
                        End If
                        Dim valueIndex As Integer
                        For valueIndex = 0 To expectedElement.GetValueCount() - 1
                            ' A value whose text is Nothing on either side is skipped and counts
                            ' as a match; only values present on both sides are compared, again
                            ' after trimming.
                            If expectedElement.GetValue(valueIndex).GetText() IsNot Nothing AndAlso licensedElement.GetValue(valueIndex).GetText() IsNot Nothing Then
                                If expectedElement.GetValue(valueIndex).GetText().Trim.ToString <> licensedElement.GetValue(valueIndex).GetText().Trim.ToString Then
                                    license.Clear()
                                    Return False
                                End If
                            End If
                        Next
                    Next
                End If
            End If
            ' Common success path for licenses without a hardware lock and for those whose
            ' hardware document fully matched.
            If Not _currentLicense Is Nothing Then
                _currentLicense.Clear()
            End If
            _currentLicense = license
            Try
                _licenseBytes = licenseBytes
            Catch
            End Try
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses a specific license file when the template names one without resource string 15210;
    ''' otherwise it searches `directoryPath` and accepts the first file that loads and passes the
    ''' same checks as `ValidateLicense`. `_licenseBytes` is filled by re-reading the accepted file
    ''' through `ReadLicenseBytes`.
    ''' </summary>
    Private Function ValidateLicenseFile(ByVal template As LicenseData, ByVal directoryPath As String) As Boolean
        ' An empty `LicenseFileName`, or one containing resource string 15210, skips this block
        ' and falls through to the directory search below.
        If template.LicenseFileName.Length > 0 AndAlso template.LicenseFileName.IndexOf(StringResources.GetString(15210)) < 0 Then
            ' The full path is the directory, resource string 596 and the file name joined in that
            ' order; the same expression is rebuilt each time the file is opened or read again
            ' below.
            If System.IO.File.Exists(directoryPath & StringResources.GetString(596) & template.LicenseFileName) Then
                ' A named file that is missing returns False at once, without falling back to the
                ' directory search.
                Try
                    Dim license As New LicenseData
                    license.LoadFromFile(directoryPath & StringResources.GetString(596) & template.LicenseFileName, template.EncryptionKey, template)
                    Dim keyMatches As Boolean = True
                    Dim keyIndex As Integer
                    ' Same token check as in `ValidateLicense`: every byte is compared by index,
                    ' then a token shorter than 32 bytes is rejected.
                    For keyIndex = 0 To license.KeyInfo.GetPublicKeyToken().Length - 1
                        If license.KeyInfo.GetPublicKeyToken()(keyIndex) <> template.KeyInfo.GetPublicKeyToken()(keyIndex) Then
                            keyMatches = False
                        End If
                    Next
                    If license.KeyInfo.GetPublicKeyToken().Length < 32 Then
                        keyMatches = False
                    End If
                    If keyMatches = False Then
                        license.Clear()
                        Return False
                    End If
                    ' The hardware lock handling below repeats `ValidateLicense` step for step;
                    ' only the source of the stored bytes differs.
                    If license.UseHardwareLock = True Then
                        _identityPart1 = ValueCodec.GetIdentityPart1()
                        _identityPart2 = ValueCodec.GetIdentityPart2(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _identityPart3 = ValueCodec.GetIdentityPart3(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _identityPart4 = ValueCodec.GetIdentityPart4(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _identityPart5 = ValueCodec.GetIdentityPart5(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _companyName = ValueCodec.GetCompanyName(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _identityPart7 = ValueCodec.GetIdentityPart7(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _identityPart8 = ValueCodec.GetIdentityPart8(license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4)
                        _identityPart9 = ValueCodec.GetIdentityPart9()
                        If _identityPart9 = StringResources.GetString(2184) Then _identityPart9 = _identityPart7
                        ' No hardware document means the machine id must be non-empty and must
                        ' match, or the file is rejected.
                        If license.HardwareDocument Is Nothing Then
                            If license.MachineId.Length > 0 Then
                                If ValueCodec.MatchesMachineId(license.MachineId, license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4) OrElse _identityPart1.ToString = license.MachineId.ToString OrElse _identityPart2.ToString = license.MachineId.ToString OrElse _identityPart3.ToString = license.MachineId.ToString OrElse _identityPart4.ToString = license.MachineId.ToString OrElse _identityPart5.ToString = license.MachineId.ToString OrElse _companyName.ToString = license.MachineId.ToString OrElse _identityPart7.ToString = license.MachineId.ToString OrElse _identityPart8.ToString = license.MachineId.ToString OrElse _identityPart9.ToString = license.MachineId.ToString Then
                                    If Not _currentLicense Is Nothing Then
                                        _currentLicense.Clear()
                                    End If
                                    _currentLicense = license
                                    Try
                                        ' The bytes are re-read from disk after the license was
                                        ' accepted; if this read fails, the error is swallowed,
                                        ' True is still returned, and `_licenseBytes` keeps
                                        ' whatever value it held before.
                                        _licenseBytes = ReadLicenseBytes(directoryPath & StringResources.GetString(596) & template.LicenseFileName)
                                    Catch
                                    End Try
                                    Return True
                                Else
                                    license.Clear()
                                    Return False
                                End If
                            Else
                                license.Clear()
                                Return False
                            End If
                        Else
                            ' A non-empty machine id settles the outcome here, and the hardware
                            ' document below is compared only when the machine id is empty.
                            If license.MachineId.Length > 0 Then
                                If ValueCodec.MatchesMachineId(license.MachineId, license.HardwareOption1, license.HardwareOption2, license.HardwareOption3, license.HardwareOption4) OrElse _identityPart1.ToString = license.MachineId.ToString OrElse _identityPart2.ToString = license.MachineId.ToString OrElse _identityPart3.ToString = license.MachineId.ToString OrElse _identityPart4.ToString = license.MachineId.ToString OrElse _identityPart5.ToString = license.MachineId.ToString OrElse _companyName.ToString = license.MachineId.ToString OrElse _identityPart7.ToString = license.MachineId.ToString OrElse _identityPart8.ToString = license.MachineId.ToString OrElse _identityPart9.ToString = license.MachineId.ToString Then
                                    If Not _currentLicense Is Nothing Then
                                        _currentLicense.Clear()
                                    End If
                                    _currentLicense = license
                                    Try
                                        _licenseBytes = ReadLicenseBytes(directoryPath & StringResources.GetString(596) & template.LicenseFileName)
                                    Catch
                                    End Try
                                    Return True
                                Else
                                    license.Clear()
                                    Return False
                                End If
                            End If

                            ' Builds this machine's hardware document and requires the same
                            ' element count, names, value counts and trimmed value texts as the
                            ' license's document.
                            Dim hardwareDocument As LicenseDocument = LicenseCodec.GetHardwareDocument()
                            If hardwareDocument.GetElements().Count <> license.HardwareDocument.GetElements().Count Then
                                license.Clear()
                                Return False
                            End If
                            Dim elementIndex As Integer
                            For elementIndex = 0 To hardwareDocument.GetElements().Count - 1
                                Dim expectedElement As LicenseElement = hardwareDocument.GetElements().GetElement(elementIndex)
                                Dim licensedElement As LicenseElement = license.HardwareDocument.GetElements().GetElement(elementIndex)
                                If expectedElement.GetValueCount() <> licensedElement.GetValueCount() Then
                                    license.Clear()
                                    Return False
                                End If
                                If expectedElement.Name.Trim.ToString <> licensedElement.Name.Trim.ToString Then
                                    license.Clear()
                                    Return False
                                End If
                                Dim valueIndex As Integer
                                For valueIndex = 0 To expectedElement.GetValueCount() - 1
                                    ' As in `ValidateLicense`, a value whose text is Nothing on
                                    ' either side is not compared.
                                    If expectedElement.GetValue(valueIndex).GetText() IsNot Nothing AndAlso licensedElement.GetValue(valueIndex).GetText() IsNot Nothing Then
                                        If expectedElement.GetValue(valueIndex).GetText().Trim.ToString <> licensedElement.GetValue(valueIndex).GetText().Trim.ToString Then
                                            license.Clear()
                                            Return False
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                    ' Reached for files without a hardware lock or with a fully matching hardware
                    ' document; the old current license is cleared, then replaced.
                    If Not _currentLicense Is Nothing Then
                        _currentLicense.Clear()
                    End If
                    _currentLicense = license
                    Try
                        _licenseBytes = ReadLicenseBytes(directoryPath & StringResources.GetString(596) & template.LicenseFileName)
                    Catch
                    End Try
                    Return True
                Catch
                    Return False
                End Try
            Else
                Return False
            End If

        End If

        ' The default search pattern is resource string 426, used only when the template names no
        ' file.
        Dim searchPattern As String = StringResources.GetString(426)
        ' A non-empty name that reached this point contains resource string 15210 and is passed to
        ' `Directory.GetFiles` as the search pattern itself.
        If template.LicenseFileName.Length > 0 Then
            searchPattern = template.LicenseFileName
        End If

        ' This call sits outside any Try, so a missing or unreadable directory raises an exception
        ' to the caller instead of returning False. The order of the returned files is not
        ' guaranteed, and it decides which acceptable file wins.
        Dim licenseFiles() As String = Directory.GetFiles(directoryPath, searchPattern)
        Dim fileIndex As Integer
        For fileIndex = 0 To licenseFiles.Length - 1
            ' Each file has its own Try, so a file that fails to load or throws during checking is
            ' skipped and the next one is tried.
            Try
                Dim candidate As New LicenseData
                ' Every file is decrypted with the same template key; files made for another key
                ' fail here and are skipped by the per-file Catch.
                candidate.LoadFromFile(licenseFiles(fileIndex), template.EncryptionKey, template)
                Dim candidateKeyMatches As Boolean = True
                Dim candidateKeyIndex As Integer
                ' In this loop the template token is read at the candidate's indexes, so a
                ' candidate with a longer token throws and is skipped like any unreadable file.
                For candidateKeyIndex = 0 To candidate.KeyInfo.GetPublicKeyToken().Length - 1
                    If template.KeyInfo.GetPublicKeyToken()(candidateKeyIndex) <> candidate.KeyInfo.GetPublicKeyToken()(candidateKeyIndex) Then
                        candidateKeyMatches = False
                    End If
                Next
                If candidate.KeyInfo.GetPublicKeyToken().Length < 32 Then
                    candidateKeyMatches = False
                End If
                If candidateKeyMatches = False Then
                    candidate.Clear()
                    ' A token mismatch or a token under 32 bytes moves on to the next file and
                    ' does not end the search.
                    Continue For
                End If
                ' Unlike a token mismatch, a hardware lock failure below returns False for the
                ' whole search, so files later in the list are never tried once a hardware-locked
                ' candidate is rejected.
                If candidate.UseHardwareLock = True Then
                    _identityPart1 = ValueCodec.GetIdentityPart1()
                    _identityPart2 = ValueCodec.GetIdentityPart2(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _identityPart3 = ValueCodec.GetIdentityPart3(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _identityPart4 = ValueCodec.GetIdentityPart4(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _identityPart5 = ValueCodec.GetIdentityPart5(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _companyName = ValueCodec.GetCompanyName(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _identityPart7 = ValueCodec.GetIdentityPart7(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _identityPart8 = ValueCodec.GetIdentityPart8(candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4)
                    _identityPart9 = ValueCodec.GetIdentityPart9()
                    If _identityPart9 = StringResources.GetString(2184) Then _identityPart9 = _identityPart7
                    If candidate.HardwareDocument Is Nothing Then
                        If candidate.MachineId.Length > 0 Then
                            ' Same nine-value machine id match as above; on success the candidate
                            ' becomes current and its own file is re-read for `_licenseBytes`.
                            If ValueCodec.MatchesMachineId(candidate.MachineId, candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4) OrElse _identityPart1.ToString = candidate.MachineId.ToString OrElse _identityPart2.ToString = candidate.MachineId.ToString OrElse _identityPart3.ToString = candidate.MachineId.ToString OrElse _identityPart4.ToString = candidate.MachineId.ToString OrElse _identityPart5.ToString = candidate.MachineId.ToString OrElse _companyName.ToString = candidate.MachineId.ToString OrElse _identityPart7.ToString = candidate.MachineId.ToString OrElse _identityPart8.ToString = candidate.MachineId.ToString OrElse _identityPart9.ToString = candidate.MachineId.ToString Then
                                If Not _currentLicense Is Nothing Then
                                    _currentLicense.Clear()
                                End If
                                _currentLicense = candidate
                                Try
                                    _licenseBytes = ReadLicenseBytes(licenseFiles(fileIndex))
                                Catch
                                End Try
                                Return True
                            Else
                                candidate.Clear()
                                ' A machine id mismatch stops the search here rather than
                                ' continuing to the next file.
                                Return False
                            End If
                        Else
                            candidate.Clear()
                            ' A hardware-locked candidate with neither a hardware document nor a
                            ' machine id also ends the search with False.
                            Return False
                        End If
                    Else
                        ' A non-empty machine id decides the result without reaching the hardware
                        ' document comparison.
                        If candidate.MachineId.Length > 0 Then
                            If ValueCodec.MatchesMachineId(candidate.MachineId, candidate.HardwareOption1, candidate.HardwareOption2, candidate.HardwareOption3, candidate.HardwareOption4) OrElse _identityPart1.ToString = candidate.MachineId.ToString OrElse _identityPart2.ToString = candidate.MachineId.ToString OrElse _identityPart3.ToString = candidate.MachineId.ToString OrElse _identityPart4.ToString = candidate.MachineId.ToString OrElse _identityPart5.ToString = candidate.MachineId.ToString OrElse _companyName.ToString = candidate.MachineId.ToString OrElse _identityPart7.ToString = candidate.MachineId.ToString OrElse _identityPart8.ToString = candidate.MachineId.ToString OrElse _identityPart9.ToString = candidate.MachineId.ToString Then
                                If Not _currentLicense Is Nothing Then
                                    _currentLicense.Clear()
                                End If
                                _currentLicense = candidate
                                Try
                                    _licenseBytes = ReadLicenseBytes(licenseFiles(fileIndex))
                                Catch
                                End Try
                                Return True
                            Else
                                candidate.Clear()
                                Return False
                            End If
                        End If

                        ' Reached only for a hardware-locked candidate with an empty machine id;
                        ' any difference in element count, names, value counts or trimmed value
                        ' text ends the search.
                        Dim candidateHardwareDocument As LicenseDocument = LicenseCodec.GetHardwareDocument()
                        If candidateHardwareDocument.GetElements().Count <> candidate.HardwareDocument.GetElements().Count Then
                            candidate.Clear()
                            Return False
                        End If
                        Dim candidateElementIndex As Integer
                        For candidateElementIndex = 0 To candidateHardwareDocument.GetElements().Count - 1
                            Dim expectedCandidateElement As LicenseElement = candidateHardwareDocument.GetElements().GetElement(candidateElementIndex)
                            Dim licensedCandidateElement As LicenseElement = candidate.HardwareDocument.GetElements().GetElement(candidateElementIndex)
                            If expectedCandidateElement.GetValueCount() <> licensedCandidateElement.GetValueCount() Then
                                candidate.Clear()
                                Return False
                            End If
                            If expectedCandidateElement.Name.Trim.ToString <> licensedCandidateElement.Name.Trim.ToString Then
                                candidate.Clear()
                                Return False
                            End If
                            Dim candidateValueIndex As Integer
                            ' Values are paired by index, and values whose text is Nothing on
                            ' either side are not compared.
                            For candidateValueIndex = 0 To expectedCandidateElement.GetValueCount() - 1
                                If expectedCandidateElement.GetValue(candidateValueIndex).GetText() IsNot Nothing AndAlso licensedCandidateElement.GetValue(candidateValueIndex).GetText() IsNot Nothing Then
                                    If expectedCandidateElement.GetValue(candidateValueIndex).GetText().Trim.ToString <> licensedCandidateElement.GetValue(candidateValueIndex).GetText().Trim.ToString Then
                                        candidate.Clear()
                                        Return False
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
                ' The first candidate that gets here wins; later files in the list are not
                ' examined.
                If Not _currentLicense Is Nothing Then
                    _currentLicense.Clear()
                End If
                _currentLicense = candidate
                Try
                    ' The accepted candidate's own path is re-read; a failed read is ignored, so
                    ' the method still returns True and `_licenseBytes` keeps its previous value.
                    _licenseBytes = ReadLicenseBytes(licenseFiles(fileIndex))
                Catch
                End Try
                Return True
            Catch
            End Try
        Next
        ' Reached when no file matched the pattern or every file was skipped for a load error or a
        ' key token mismatch.
        Return False
    End Function

End Class
End Namespace
