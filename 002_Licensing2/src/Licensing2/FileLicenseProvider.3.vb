Imports System.ComponentModel
Imports System.IO
Imports Licensing

Namespace Licensing2
Partial Friend Class FileLicenseProvider
    Inherits LicenseProvider

    ''' <summary>
    ''' The license currently accepted by ValidateLicense. Each successful validation calls Release
    ''' on the previous value before replacing it, so only the newest accepted LicenseData stays
    ''' live here.
    ''' </summary>
    Private _currentLicense As New LicenseCodec.LicenseData
    Private Shared _checkState As Integer = 0
    Private Shared _checkInterval As Integer = 1
    Private Shared _attemptCount As Integer = 1
    Private Shared _errorCount As Integer = 1
    ''' <summary>
    ''' Shared candidate keys that ValidateLicense recomputes from the loaded file's name, company,
    ''' product code and serial number whenever a file requires validation. A stored LicenseKey
    ''' equal to any of them is accepted, as is one that passes VerifyKey.
    ''' </summary>
    Private Shared _identityPart1 As String = ""
    Private Shared _identityPart2 As String = ""
    Private Shared _identityPart3 As String = ""
    Private Shared _identityPart4 As String = ""
    Private Shared _identityPart5 As String = ""
    Private Shared _companyName As String = ""
    Private Shared _identityPart7 As String = ""
    Private Shared _identityPart8 As String = ""
    Private Shared _identityPart9 As String = ""
    Private Shared _bestScore As Integer = Integer.MaxValue
    Private Shared _attemptCount2 As Integer = 0
    Private Shared _lastMessage As String = ""
    Private Shared _issueDate As DateTime = DateTime.Now
    Private Shared _expiryDate As DateTime = DateTime.Now
    Private Shared _isLicensed As Boolean = False
    Private Shared _isRefreshing As Boolean = False
    Private Shared _isActivated As Boolean = False
    Private Shared _lockObject As New Object
    Private Shared _cacheLock As New Object
    ''' <summary>
    ''' Raw bytes of the last accepted license file. It starts as an empty array and keeps its
    ''' previous contents if rereading the file fails.
    ''' </summary>
    Private Shared _licenseBytes As Byte() = New Byte(-1) {}

    ''' <summary>
    ''' Returns True and installs the license when a file's signature matches v.Signature and its
    ''' key or machine data checks out. A named, non-pattern LicenseFileName is checked as a single
    ''' file; otherwise the matching files in the resolved folder are tried in turn.
    ''' </summary>
    Private Function ValidateLicense(ByVal v As LicenseCodec.LicenseData) As Boolean
        ' Takes the single-file branch only when a name is given and it does not contain the
        ' resource 15210 string. Any other name, including an empty one, goes to the folder search
        ' below.
        If v.LicenseFileName.Length > 0 AndAlso v.LicenseFileName.IndexOf(StringResources.GetString(15210)) < 0 Then
            Dim FilePath As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
            Dim FileName As String = v.LicenseFileName
            ' A name starting with the resource 13870 marker is rooted in an
            ' Environment.SpecialFolder instead of the executable's folder. If any step of that
            ' parsing throws, the Catch keeps the executable folder and the raw name.
            If FileName.StartsWith(StringResources.GetString(13870)) Then
                Try
                    Dim idx As Integer = FileName.IndexOf(StringResources.GetString(3826)) + 1
                    ' The prefix up to and including the first resource 3826 string is stripped of
                    ' the marker strings. What remains must parse case-insensitively as a
                    ' SpecialFolder name, or Enum.Parse throws into the empty Catch.
                    Dim envRoot As String = FileName.Substring(0, idx).Replace(StringResources.GetString(13928), "").Replace(StringResources.GetString(3820), "").Replace(StringResources.GetString(3826), "")
                    Dim rootType As Environment.SpecialFolder = CType(System.Enum.Parse(GetType(Environment.SpecialFolder), envRoot, True), System.Environment.SpecialFolder)
                    Dim strPath As String = System.Environment.GetFolderPath(rootType).ToString & FileName.Substring(idx)

                    ' Splits the combined path at its last resource 596 separator into folder and
                    ' file name. The separator is rejoined with the same string when testing
                    ' existence and loading.
                    FilePath = strPath.Substring(0, strPath.LastIndexOf(StringResources.GetString(596)))
                    FileName = strPath.Substring(strPath.LastIndexOf(StringResources.GetString(596)) + 1)
                Catch

                End Try
            End If

            If System.IO.File.Exists(FilePath & StringResources.GetString(596) & FileName) Then

                Dim stg As LicenseCodec.LicenseData
                Try
                    stg = New LicenseCodec.LicenseData
                    ' Decryption uses v.EncryptionKey, and v is passed along as the reference
                    ' license. Any exception from loading or from the checks below reaches the
                    ' outer Catch and returns False.
                    stg.LoadFromFile(FilePath & StringResources.GetString(596) & FileName, v.EncryptionKey, v)

                    ' Compares every byte without stopping early. The loop runs over the loaded
                    ' signature's length, so a v.Signature shorter than that throws, and the outer
                    ' Catch turns that into False.
                    Dim passed As Boolean = True
                    Dim idx As Integer
                    For idx = 0 To stg.Signature.GetBytes().Length - 1
                        If v.Signature.GetBytes()(idx) <> stg.Signature.GetBytes()(idx) Then
                            passed = False
                        End If
                    Next
                    ' A loaded signature under 32 bytes is rejected even when all its bytes
                    ' matched. This also covers an empty signature, for which the loop above runs
                    ' zero times.
                    If stg.Signature.GetBytes().Length < 32 Then
                        passed = False
                    End If
                    If Not passed Then
                        stg.Release()
                        Return False
                    End If

                    ' When RequiresValidation is False, a matching signature alone is enough, and
                    ' control jumps to the acceptance block at the end.
                    If stg.RequiresValidation Then
                        'by this point we found out that we can read a lic file
                        _identityPart1 = LicenseCodec.ValueCodec.GetBaseKey()
                        _identityPart2 = LicenseCodec.ValueCodec.ComputeKey1(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart3 = LicenseCodec.ValueCodec.ComputeKey2(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart4 = LicenseCodec.ValueCodec.ComputeKey3(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart5 = LicenseCodec.ValueCodec.ComputeKey4(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _companyName = LicenseCodec.ValueCodec.ComputeKey5(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart7 = LicenseCodec.ValueCodec.ComputeKey6(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart8 = LicenseCodec.ValueCodec.ComputeKey7(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart9 = LicenseCodec.ValueCodec.GetAlternateKey()
                        ' If the alternate key equals the resource 2184 string, the seventh
                        ' computed key takes its place. This keeps that string itself from ever
                        ' being a matching candidate.
                        If _identityPart9 = StringResources.GetString(2184) Then
                            _identityPart9 = _identityPart7
                        End If
                        ' Without machine data, the file must carry a non-empty key. That key must
                        ' either pass VerifyKey or equal one of the nine cached candidates,
                        ' otherwise the license is released and False is returned.
                        If stg.MachineDocument Is Nothing Then
                            If stg.LicenseKey.Length > 0 Then
                                If LicenseCodec.ValueCodec.VerifyKey(stg.LicenseKey, stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber) _
                                    OrElse _identityPart1.ToString = stg.LicenseKey.ToString OrElse _identityPart2.ToString = stg.LicenseKey.ToString OrElse _identityPart3.ToString = stg.LicenseKey.ToString OrElse _identityPart4.ToString = stg.LicenseKey.ToString OrElse _identityPart5.ToString = stg.LicenseKey.ToString OrElse _companyName.ToString = stg.LicenseKey.ToString OrElse _identityPart7.ToString = stg.LicenseKey.ToString OrElse _identityPart8.ToString = stg.LicenseKey.ToString OrElse _identityPart9.ToString = stg.LicenseKey.ToString Then
                                    ' Releases the previously accepted license before taking
                                    ' ownership of stg, so the old object is not left live.
                                    If Not _currentLicense Is Nothing Then
                                        _currentLicense.Release()
                                    End If
                                    _currentLicense = stg

                                    ' Failure to reread the bytes is swallowed: the license still
                                    ' counts as valid and _licenseBytes keeps its old value.
                                    Try
                                        _licenseBytes = ReadLicenseBytes(FilePath & StringResources.GetString(596) & FileName)

                                    Catch

                                    End Try

                                    Return True
                                Else
                                    stg.Release()
                                    Return False
                                End If
                            Else
                                stg.Release()
                                Return False
                            End If
                        End If
                        ' With machine data present, a non-empty key is decisive by itself and the
                        ' machine document is not compared. The machine comparison below runs only
                        ' when the key is empty.
                        If stg.LicenseKey.Length > 0 Then
                            If LicenseCodec.ValueCodec.VerifyKey(stg.LicenseKey, stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber) _
                                    OrElse _identityPart1.ToString = stg.LicenseKey.ToString OrElse _identityPart2.ToString = stg.LicenseKey.ToString OrElse _identityPart3.ToString = stg.LicenseKey.ToString OrElse _identityPart4.ToString = stg.LicenseKey.ToString OrElse _identityPart5.ToString = stg.LicenseKey.ToString OrElse _companyName.ToString = stg.LicenseKey.ToString OrElse _identityPart7.ToString = stg.LicenseKey.ToString OrElse _identityPart8.ToString = stg.LicenseKey.ToString OrElse _identityPart9.ToString = stg.LicenseKey.ToString Then
                                If Not _currentLicense Is Nothing Then
                                    _currentLicense.Release()
                                End If
                                _currentLicense = stg

                                Try
                                    _licenseBytes = ReadLicenseBytes(FilePath & StringResources.GetString(596) & FileName)

                                Catch

                                End Try

                                Return True
                            Else
                                stg.Release()
                                Return False
                            End If
                        Else
                            ' Builds the current machine's document and compares it with the
                            ' stored one position by position. The element count, each element's
                            ' value count and each trimmed name must all be equal.
                            Dim objhash As LicenseCodec.LicenseDocument = LicenseCodec.BuildMachineDocument()
                            If objhash.GetElements().Count <> stg.MachineDocument.GetElements().Count Then
                                stg.Release()
                                Return False
                            End If
                            Dim i As Integer
                            For i = 0 To objhash.GetElements().Count - 1
                                Dim t1 As LicenseCodec.LicenseElement = objhash.GetElements().GetItem(i)
                                Dim t2 As LicenseCodec.LicenseElement = stg.MachineDocument.GetElements().GetItem(i)
                                If t1.GetValueCount() <> t2.GetValueCount() Then
                                    stg.Release()
                                    Return False
                                End If
                                If t1.Name.Trim.ToString <> t2.Name.Trim.ToString Then
                                    stg.Release()
                                    Return False
                                End If
                                Dim x As Integer
                                For x = 0 To t1.GetValueCount() - 1
                                    ' A value is compared only when both sides have non-null text.
                                    ' A Nothing on either side is skipped rather than treated as a
                                    ' mismatch, so, for example, a stored value of Nothing matches
                                    ' any current value.
                                    If t1.GetValue(x).GetText() IsNot Nothing AndAlso t2.GetValue(x).GetText() IsNot Nothing AndAlso t1.GetValue(x).GetText().Trim.ToString <> t2.GetValue(x).GetText().Trim.ToString Then
                                        stg.Release()
                                        Return False
                                    End If
                                Next

                            Next

                        End If

                    End If

                    ' Reached when RequiresValidation is False or when the machine comparison
                    ' passed. The license is installed the same way as in the key-based branches.
                    If Not _currentLicense Is Nothing Then
                        _currentLicense.Release()
                    End If
                    _currentLicense = stg

                    Try
                        _licenseBytes = ReadLicenseBytes(FilePath & StringResources.GetString(596) & FileName)

                    Catch

                    End Try

                    Return True

                Catch
                    Return False
                End Try
            Else
                Return False
            End If
        Else
            'See if the config file is in the same folder as the EXE and try all like files if set FileName
            Dim FileName As String = StringResources.GetString(426)
            ' The resource 426 string is the default search pattern. A non-empty LicenseFileName,
            ' which reaches here only when it contains the resource 15210 string, is used as the
            ' pattern instead.
            If v.LicenseFileName.Length > 0 Then
                FileName = v.LicenseFileName
            End If
            Dim FilePath As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
            Dim FileNameEX As String = v.LicenseFileName
            ' Same special-folder resolution as in the single-file branch. On success the resolved
            ' file name also becomes the search pattern.
            If FileNameEX.StartsWith(StringResources.GetString(13870)) Then
                Try
                    Dim idx As Integer = FileNameEX.IndexOf(StringResources.GetString(3826)) + 1
                    Dim envRoot As String = FileNameEX.Substring(0, idx).Replace(StringResources.GetString(13928), "").Replace(StringResources.GetString(3820), "").Replace(StringResources.GetString(3826), "")
                    Dim rootType As Environment.SpecialFolder = CType(System.Enum.Parse(GetType(Environment.SpecialFolder), envRoot, True), System.Environment.SpecialFolder)
                    Dim strPath As String = System.Environment.GetFolderPath(rootType).ToString & FileNameEX.Substring(idx)

                    FilePath = strPath.Substring(0, strPath.LastIndexOf(StringResources.GetString(596)))
                    FileNameEX = strPath.Substring(strPath.LastIndexOf(StringResources.GetString(596)) + 1)
                    FileName = FileNameEX
                Catch

                End Try

            End If
            ' Each file matching the pattern in FilePath is tried in the order GetFiles returns
            ' them. An exception thrown by GetFiles itself is not caught inside this method.
            For Each file As String In System.IO.Directory.GetFiles(FilePath, FileName)
                Try

                    Dim stg As LicenseCodec.LicenseData
                    stg = New LicenseCodec.LicenseData
                    stg.LoadFromFile(file, v.EncryptionKey, v)

                    Dim passed As Boolean = True
                    Dim idx As Integer
                    For idx = 0 To stg.Signature.GetBytes().Length - 1
                        If v.Signature.GetBytes()(idx) <> stg.Signature.GetBytes()(idx) Then
                            passed = False
                        End If
                    Next
                    If stg.Signature.GetBytes().Length < 32 Then
                        passed = False
                    End If
                    ' A signature mismatch moves on to the next file, but a file that matches the
                    ' signature and then fails a key or machine check returns False at once,
                    ' without trying the remaining files.
                    If Not passed Then
                        stg.Release()
                        Continue For
                    End If
                    If stg.RequiresValidation Then
                        'by this point we found out that we can read a lic file
                        _identityPart1 = LicenseCodec.ValueCodec.GetBaseKey()
                        _identityPart2 = LicenseCodec.ValueCodec.ComputeKey1(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart3 = LicenseCodec.ValueCodec.ComputeKey2(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart4 = LicenseCodec.ValueCodec.ComputeKey3(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart5 = LicenseCodec.ValueCodec.ComputeKey4(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _companyName = LicenseCodec.ValueCodec.ComputeKey5(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart7 = LicenseCodec.ValueCodec.ComputeKey6(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart8 = LicenseCodec.ValueCodec.ComputeKey7(stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber)
                        _identityPart9 = LicenseCodec.ValueCodec.GetAlternateKey()
                        If _identityPart9 = StringResources.GetString(2184) Then
                            _identityPart9 = _identityPart7
                        End If
                        If stg.MachineDocument Is Nothing Then
                            If stg.LicenseKey.Length > 0 Then
                                If LicenseCodec.ValueCodec.VerifyKey(stg.LicenseKey, stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber) _
                                    OrElse _identityPart1.ToString = stg.LicenseKey.ToString OrElse _identityPart2.ToString = stg.LicenseKey.ToString OrElse _identityPart3.ToString = stg.LicenseKey.ToString OrElse _identityPart4.ToString = stg.LicenseKey.ToString OrElse _identityPart5.ToString = stg.LicenseKey.ToString OrElse _companyName.ToString = stg.LicenseKey.ToString OrElse _identityPart7.ToString = stg.LicenseKey.ToString OrElse _identityPart8.ToString = stg.LicenseKey.ToString OrElse _identityPart9.ToString = stg.LicenseKey.ToString Then
                                    If Not _currentLicense Is Nothing Then
                                        _currentLicense.Release()
                                    End If
                                    _currentLicense = stg

                                    Try
                                        _licenseBytes = ReadLicenseBytes(file)

                                    Catch

                                    End Try

                                    Return True
                                Else
                                    stg.Release()
                                    Return False
                                End If
                            Else
                                stg.Release()
                                Return False
                            End If
                        End If
                        If stg.LicenseKey.Length > 0 Then
                            If LicenseCodec.ValueCodec.VerifyKey(stg.LicenseKey, stg.RegisteredName, stg.RegisteredCompany, stg.ProductCode, stg.SerialNumber) _
                                    OrElse _identityPart1.ToString = stg.LicenseKey.ToString OrElse _identityPart2.ToString = stg.LicenseKey.ToString OrElse _identityPart3.ToString = stg.LicenseKey.ToString OrElse _identityPart4.ToString = stg.LicenseKey.ToString OrElse _identityPart5.ToString = stg.LicenseKey.ToString OrElse _companyName.ToString = stg.LicenseKey.ToString OrElse _identityPart7.ToString = stg.LicenseKey.ToString OrElse _identityPart8.ToString = stg.LicenseKey.ToString OrElse _identityPart9.ToString = stg.LicenseKey.ToString Then
                                If Not _currentLicense Is Nothing Then
                                    _currentLicense.Release()
                                End If
                                _currentLicense = stg

                                Try
                                    _licenseBytes = ReadLicenseBytes(file)

                                Catch

                                End Try

                                Return True
                            Else
                                stg.Release()
                                Return False
                            End If
                        Else
                            ' Same machine comparison as in the single-file branch, applied to the
                            ' current candidate file.
                            Dim objhash As LicenseCodec.LicenseDocument = LicenseCodec.BuildMachineDocument()
                            If objhash.GetElements().Count <> stg.MachineDocument.GetElements().Count Then
                                stg.Release()
                                Return False
                            End If
                            Dim i As Integer
                            For i = 0 To objhash.GetElements().Count - 1
                                Dim t1 As LicenseCodec.LicenseElement = objhash.GetElements().GetItem(i)
                                Dim t2 As LicenseCodec.LicenseElement = stg.MachineDocument.GetElements().GetItem(i)
                                If t1.GetValueCount() <> t2.GetValueCount() Then
                                    stg.Release()
                                    Return False
                                End If
                                If t1.Name.Trim.ToString <> t2.Name.Trim.ToString Then
                                    stg.Release()
                                    Return False
                                End If
                                Dim x As Integer
                                For x = 0 To t1.GetValueCount() - 1
                                    If t1.GetValue(x).GetText() IsNot Nothing AndAlso t2.GetValue(x).GetText() IsNot Nothing AndAlso t1.GetValue(x).GetText().Trim.ToString <> t2.GetValue(x).GetText().Trim.ToString Then
                                        stg.Release()
                                        Return False
                                    End If
                                Next

                            Next

                        End If
                    End If

                    If Not _currentLicense Is Nothing Then
                        _currentLicense.Release()
                    End If
                    _currentLicense = stg

                    Try
                        _licenseBytes = ReadLicenseBytes(file)

                    Catch

                    End Try

                    ' The first file that passes all checks wins; later matches are never loaded.
                    Return True
                Catch
                    ' A file that cannot be loaded or checked is skipped. This differs from the
                    ' single-file branch, where such an exception means False.
                    Continue For
                End Try
            Next
            ' Also reached when the pattern matched no files.
            Return False 'no file
        End If
    End Function

    ''' <summary>
    ''' Reads the whole file into an array sized from the stream's length, using a single Read call.
    ''' Callers wrap this in Try, so a failure leaves the cached bytes unchanged.
    ''' </summary>
    Private Function ReadLicenseBytes(ByVal fullFilePath As String) As Byte()

        Dim fs As FileStream = File.OpenRead(fullFilePath)
        Dim bytes(CInt(fs.Length) - 1) As Byte
        fs.Read(bytes, 0, bytes.Length)
        fs.Close()

        Return bytes
    End Function

    ''' <summary>
    ''' A xorshift128 generator over four 32-bit words. Every method advances the state with the
    ''' same shift triple 11, 8 and 19 before shaping the new D word into its result, so all methods
    ''' draw from one shared sequence.
    ''' </summary>
    Friend NotInheritable Class XorShiftRandom
        Private _stateA As UInteger
        Private _stateB As UInteger
        Private _stateC As UInteger
        Private _stateD As UInteger
        Private _bitBuffer As UInteger
        ''' <summary>
        ''' Starting at 32 forces the first NextBit call to draw a fresh word.
        ''' </summary>
        Private _bitCount As Integer = 32

        Public Sub New()
            Me.Seed(System.Environment.TickCount)
        End Sub

        Public Sub New(ByVal nSeedValue As Integer)
            Me.Seed(nSeedValue)
        End Sub

        ''' <summary>
        ''' Only A depends on the seed; B, C and D are fixed, so equal seeds give equal sequences.
        ''' Because the fixed words are non-zero, seed 0 does not leave the state all zero.
        ''' </summary>
        Public Sub Seed(ByVal nSeedValue As Integer)
            ' Masking through Long keeps the seed's bit pattern, so a seed of -1 becomes A =
            ' 4294967295.
            _stateA = CUInt(CLng(nSeedValue) And &HFFFFFFFFL)
            _stateB = 842502087UI
            _stateC = 3579807591UI
            _stateD = 273326509UI
        End Sub

        ''' <summary>
        ''' Returns the full 32-bit new D word.
        ''' </summary>
        Public Function NextUInt() As UInteger
            Dim s As UInteger = _stateA Xor (_stateA << 11)
            _stateA = _stateB
            _stateB = _stateC
            _stateC = _stateD

            _stateD = (_stateD Xor (_stateD >> 19)) Xor (s Xor (s >> 8))
            Return _stateD
        End Function

        ''' <summary>
        ''' Clears the top bit, so the result is always in 0 to Integer.MaxValue.
        ''' </summary>
        Public Function NextInt() As Integer
            Dim s As UInteger = _stateA Xor (_stateA << 11)
            _stateA = _stateB
            _stateB = _stateC
            _stateC = _stateD

            _stateD = (_stateD Xor (_stateD >> 19)) Xor (s Xor (s >> 8))
            Return CInt(_stateD And &H7FFFFFFFUI)
        End Function

        ''' <summary>
        ''' The scale factor equals 2^-31, so the 31-bit value becomes a fraction in [0, 1) and the
        ''' result lies in [0, nMax). For example, masked D = 1073741824 with nMax = 10 gives 0.5 ×
        ''' 10 = 5, and nMax = 0 always gives 0.
        ''' </summary>
        Public Function NextIntBelow(ByVal nMax As Integer) As Integer
            If nMax < 0 Then
                Throw New ArgumentOutOfRangeException(StringResources.GetString(15216), CObj(nMax), StringResources.GetString(15240))
            End If

            Dim s As UInteger = _stateA Xor (_stateA << 11)
            _stateA = _stateB
            _stateB = _stateC
            _stateC = _stateD

            _stateD = (_stateD Xor (_stateD >> 19)) Xor (s Xor (s >> 8))
            Return CInt(Fix(CDbl(4.6566128730773926E-10) * CInt(_stateD And &H7FFFFFFFUI) * CDbl(nMax)))
        End Function

        ''' <summary>
        ''' Returns a value in [nMin, nMax), for example nMin = 5, nMax = 15 and masked D =
        ''' 1073741824 gives 5 + 5 = 10. Equal bounds always return nMin.
        ''' </summary>
        Public Function NextIntRange(ByVal nMin As Integer, ByVal nMax As Integer) As Integer
            If nMin > nMax Then
                Throw New ArgumentOutOfRangeException(StringResources.GetString(15216), CObj(nMax), StringResources.GetString(15288))
            End If

            Dim s As UInteger = _stateA Xor (_stateA << 11)
            _stateA = _stateB
            _stateB = _stateC
            _stateC = _stateD

            Dim nRange As Integer = nMax - nMin
            ' When the Integer difference comes out negative, the width is recomputed in Long and
            ' scaled by the full unsigned D word, whose factor equals 2^-32.
            If (nRange < 0) Then
                _stateD = (_stateD Xor (_stateD >> 19)) Xor (s Xor (s >> 8))
                Return nMin + CInt(Fix(CDbl(2.3283064365386963E-10) * _stateD * (CLng(nMax) - CLng(nMin))))
            End If
            _stateD = (_stateD Xor (_stateD >> 19)) Xor (s Xor (s >> 8))
            Return nMin + CInt(Fix(CDbl(4.6566128730773926E-10) * CInt(_stateD And &H7FFFFFFFUI) * nRange))
        End Function

        ''' <summary>
        ''' The result lies in [0, 1): the largest 31-bit value, 2147483647, times 2^-31 stays just
        ''' below 1.
        ''' </summary>
        Public Function NextDouble() As Double
            Dim s As UInteger = _stateA Xor (_stateA << 11)
            _stateA = _stateB
            _stateB = _stateC
            _stateC = _stateD

            _stateD = (_stateD Xor (_stateD >> 19)) Xor (s Xor (s >> 8))
            Return (CDbl(4.6566128730773926E-10) * CInt(_stateD And &H7FFFFFFFUI))
        End Function

        ''' <summary>
        ''' Works on local copies of the state and writes them back at the end, filling the buffer
        ''' with the low byte of each generated word first. An empty buffer leaves the state
        ''' unchanged.
        ''' </summary>
        Public Sub NextBytes(ByVal buffer As Byte())
            Dim s As UInteger = _stateA
            Dim t As UInteger = _stateB
            Dim u As UInteger = _stateC
            Dim v As UInteger = _stateD

            Dim i As Integer = 0
            Dim temp As UInteger
            ' Whole words are written while at least four bytes remain. For a buffer of 6 bytes,
            ' one pass writes bytes 0 to 3, and the tail below writes bytes 4 and 5 from a second
            ' word.
            While i < buffer.Length - 3
                temp = s Xor (s << 11)
                s = t
                t = u
                u = v
                v = (v Xor (v >> 19)) Xor (temp Xor (temp >> 8))
                ' Interlocked.Increment returns the new i, and i - 1 is then read after the
                ' increment, so Math.Min yields the old index: the expression acts as a
                ' post-increment.
                buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte(v And &HFFUI)
                buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte((v And &HFF00UI) >> 8)
                buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte((v And &HFF0000UI) >> 16)
                buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte((v And &HFF000000UI) >> 24)
            End While

            ' Draws one more word for a trailing 1 to 3 bytes. Its unused high bytes are
            ' discarded, but the state still advances by a whole word.
            If i < buffer.Length Then
                temp = s Xor (s << 11)
                s = t
                t = u
                u = v
                v = v Xor (v >> 19) Xor (temp Xor (temp >> 8))

                buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte(v And &HFFUI)
                If i < buffer.Length Then
                    buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte((v And &HFF00UI) >> 8)
                    If i < buffer.Length Then
                        buffer(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)) = CByte((v And &HFF0000UI) >> 16)
                        If i < buffer.Length Then
                            ' The fourth tail byte would need i = Length - 1, which the loop
                            ' condition already covered, so this innermost write is never reached.
                            buffer(i) = CByte((v And &HFF000000UI) >> 24)
                        End If
                    End If
                End If
            End If

            ' Storing the locals back makes the next call continue after the last word consumed
            ' here.
            _stateA = s
            _stateB = t
            _stateC = u
            _stateD = v
        End Sub

        ''' <summary>
        ''' Returns bits of one 32-bit word from lowest to highest, drawing a new word only after 32
        ''' bits have been used.
        ''' </summary>
        Public Function NextBit() As Boolean
            If _bitCount = 32 Then
                Dim temp As UInteger = _stateA Xor (_stateA << 11)
                _stateA = _stateB
                _stateB = _stateC
                _stateC = _stateD
                _stateD = (_stateD Xor (_stateD >> 19)) Xor (temp Xor (temp >> 8))
                _bitBuffer = _stateD

                _bitCount = 1
                Return (_bitBuffer And &H1UI) = &H1UI
            End If

            ' Shifting the buffer right brings the next bit to position 0. Calls 2 to 32 after a
            ' refill return bits 1 to 31.
            _bitCount += 1
            _bitBuffer = _bitBuffer >> 1
            Return (_bitBuffer And &H1UI) = &H1UI
        End Function
    End Class

    ''' <summary>
    ''' The attribute binds this class to FileLicenseProvider, so LicenseManager consults that
    ''' provider for it.
    ''' </summary>
    <LicenseProvider(GetType(FileLicenseProvider))>
    Private Class LicenseValidator
        ''' <summary>
        ''' LicenseManager.Validate throws a LicenseException when the provider grants no valid
        ''' license.
        ''' </summary>
        Private Sub ValidateLicensing()
            LicenseManager.Validate(GetType(FileLicenseProvider))
        End Sub

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' A minimal License returned by the provider that carries an owner object and a key string.
    ''' </summary>
    Private Class ProviderLicense
        Inherits License

        Private _ownerObject As Object
        Private _keyText As String

        Public Sub New(ByVal owner As Object, ByVal key As String)
            _ownerObject = owner : _keyText = key
        End Sub

        Public Overrides ReadOnly Property LicenseKey As String
            Get
                Return _keyText
            End Get
        End Property

        ''' <summary>
        ''' Holds no resources, so disposal does nothing.
        ''' </summary>
        Public Overrides Sub Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Creating an instance arms a shared timer; a second instance overwrites the shared reference
    ''' to the earlier timer.
    ''' </summary>
    Private Class PeriodicRefresher
        Friend Shared _refreshTimer As Threading.Timer

        Public Sub New()
            ' First fires after 90000 ms and every 30000 ms after that, on a thread-pool thread.
            _refreshTimer = New Threading.Timer(AddressOf OnRefresh, Nothing, 90000, 30000)
        End Sub

        Friend Sub OnRefresh(ByVal state As Object)
            ' Disposing the timer at the start of the first callback stops any later periodic
            ' firing.
            _refreshTimer.Dispose()
            Try
                ' Passes GetCurrentProcess() and exit code 1 to TerminateProcess; any exception
                ' from either call is swallowed.
                Call FileLicenseProvider.TerminateProcess(FileLicenseProvider.GetCurrentProcess(), 1)
            Catch

            End Try

        End Sub

    End Class
End Class
End Namespace
