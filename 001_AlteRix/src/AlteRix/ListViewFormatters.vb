' Shared helpers shaped as ObjectListView callbacks. The getters reduce a SmartyApp to a grouping
' key (upper-cased drive root, size bucket index, first day of a month, group id), and the
' matching KeyToTitle functions turn those keys back into group headings. Missing data becomes
' Nothing or -1 and is titled with the n/a text. The SmartyApp getters cast their argument and
' throw for any other object.
Imports System.IO

Namespace AlteRix
Public Class ListViewFormatters
    ''' <summary>
    ''' Ascending upper bounds of the size buckets. Bucket i holds sizes below entry i, and anything
    ''' at or above the last entry lands in bucket 5, giving six buckets numbered 0 to 5. The values
    ''' must stay ascending for the first-match search in GetSize.
    ''' </summary>
    Private Shared ReadOnly sizeGroupValues As Long() = {10 * 1024 * 1024, 50 * 1024 * 1024, 250 * 1024 * 1024, 1250 * 1024 * 1024, 2097156000L}

    Public Shared Function FormatString(s As Object) As String
        ' Both Nothing and text that renders empty show the n/a resource.
        If s Is Nothing Then
            Return My.Resources.n_a
        End If
        Dim txt As String = s.ToString()
        If String.IsNullOrEmpty(txt) Then
            Return My.Resources.n_a
        Else
            Return txt
        End If
    End Function

    Public Shared Function GetDrivePath(ByVal o As Object) As String
        Dim app As SmartyApp = CType(o, SmartyApp)
        If app.InstallLocation Is Nothing OrElse String.IsNullOrEmpty(app.InstallLocation) Then
            ' InstallLocationGroupKeyToTitle titles a Nothing key with the n/a message.
            Return Nothing
        Else
            ' At most the first three characters are kept as the drive root, e.g.
            ' "c:\Games\X" gives "C:\".
            Return app.InstallLocation.Substring(0, Math.Min(3, app.InstallLocation.Length)).ToUpperInvariant()
        End If
    End Function

    Public Shared Function GetFormattedSize(o As Object) As String
        ' Expects a boxed Long? or Nothing; both Nothing and a missing value give the n/a text.
        Dim Size As Long? = CType(o, Long?)
        If Not Size.HasValue Then
            Return My.Resources.n_a
        Else
            Return SmartyFiles.FormatByteSize(Size.Value, "")
        End If
    End Function

    Public Shared Function GetSize(ByVal o As Object) As Long
        Dim app As SmartyApp = CType(o, SmartyApp)
        If app.Size.HasValue Then
            Dim existingValue As IComparable = CType(app.Size.Value, IComparable)
            ' Returns the first bucket whose bound exceeds the size. 60 MiB is not below 10 or 50
            ' MiB but is below 250 MiB, so it gets 2, and exactly 10 MiB gets 1. An unknown size
            ' gives -1, which SizeGroupKeyToTitle turns into n/a.
            For i = 0 To sizeGroupValues.Length - 1
                If existingValue.CompareTo(sizeGroupValues(i)) < 0 Then
                    Return i
                End If
            Next
            Return sizeGroupValues.Length
        Else
            Return -1
        End If
    End Function

    Public Shared Function GetInstalledMonthAndYear(o As Object) As Date?
        Dim app As SmartyApp = CType(o, SmartyApp)
        If app.InstalledDate.HasValue Then
            ' Dropping the day and the time makes every date in the same month share one key.
            Return New Date(app.InstalledDate.Value.Year, app.InstalledDate.Value.Month, 1)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetAccessedMonthAndYear(o As Object) As Date?
        Dim app As SmartyApp = CType(o, SmartyApp)
        If app.AccessedDate.HasValue Then
            Return New Date(app.AccessedDate.Value.Year, app.AccessedDate.Value.Month, 1)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetGroup(app As Object) As String
        Return CType(app, SmartyApp).GroupId
    End Function

    Public Shared Function InstallLocationGroupKeyToTitle(groupKey As Object) As String
        If groupKey Is Nothing Then
            Return SmartyLang.NaMessage
        Else
            ' DriveInfo reads live volume data. A key that is no drive, or a drive that is not
            ' ready, throws, and the key itself becomes the title.
            Try
                Dim d = New DriveInfo(groupKey.ToString())
                Dim driveName As String = d.Name

                If Not String.IsNullOrEmpty(d.VolumeLabel) Then
                    driveName += " (" & d.VolumeLabel & ")"
                End If

                ' The prepended "{0} " puts the drive name first, and total and free space fill
                ' {1} and {2}. A format error is caught below and leaves the raw key as the title.
                Return String.Format("{0} " & My.Resources._0_Total_Size_1_Free_Space_2, driveName, SmartyFiles.FormatByteSize(d.TotalSize, ""), SmartyFiles.FormatByteSize(d.AvailableFreeSpace, ""))
            Catch ex As Exception
                Return groupKey.ToString()
            End Try
        End If
    End Function

    Public Shared Function SizeGroupKeyToTitle(groupKey As Object) As String
        Try
            ' Keys arrive as text from GetSize. An unparsable index, or one out of range for
            ' SizeSymbols, ends in the catch, is logged and gives n/a.
            Dim keyIndex As Integer = Integer.Parse(groupKey.ToString())
            If keyIndex = -1 Then
                Return SmartyLang.NaMessage
            End If
            Return SmartyLang.SizeSymbols(keyIndex)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return SmartyLang.NaMessage
    End Function

    Public Shared Function DateGroupKeyToTitle(groupKey As Object) As String
        Try
            Dim d As Date
            ' A Nothing or unparsable key gives n/a without logging; a valid key shows the month
            ' name and year in the current culture.
            If groupKey Is Nothing OrElse Not Date.TryParse(groupKey.ToString(), d) Then Return SmartyLang.NaMessage
            Return Date.Parse(groupKey.ToString()).ToString("MMMM yyyy")
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return SmartyLang.NaMessage
    End Function

    Public Shared Function GroupKeyToTitle(groupKey As Object) As String
        Try
            ' A Nothing key throws here and is logged before n/a is returned, whereas an unknown
            ' id gives an empty title.
            Dim group As SmartyGroup = SmartyGroups.GetById(groupKey.ToString())
            If group Is Nothing Then
                Return String.Empty
            Else
                Return group.Name
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return SmartyLang.NaMessage
    End Function

    Public Shared Sub InstallLocationColumnGroupFormatter(groupOlv As BrightIdeasSoftware.OLVGroup, params As BrightIdeasSoftware.GroupingParameters)
        ' Keys from GetDrivePath are upper-cased, so the comparison ignores case; groups on the
        ' system drive get their own icon.
        If groupOlv.Key IsNot Nothing AndAlso groupOlv.Key.ToString().StartsWith(SmartyFiles.SystemDrive, StringComparison.InvariantCultureIgnoreCase) Then
            groupOlv.TitleImage = "HardDriveWin"
        Else
            groupOlv.TitleImage = "HardDrive"
        End If
    End Sub

End Class
End Namespace
