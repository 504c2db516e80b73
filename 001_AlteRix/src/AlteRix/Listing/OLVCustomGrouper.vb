' Shared helpers for list grouping. Key getters reduce a SmartyApp to a group key (drive, size
' bucket, month or group id), and matching title functions turn each key back into a display
' caption. Missing data yields a Nothing or -1 key, which the title functions map to fallback
' captions. Title functions that can fail pass the exception to ExceptionHandler and return
' Unknown.
Namespace AlteRix.Listing
Public Class OLVCustomGrouper
    Private Shared ReadOnly SizeCategories As Long() = {10485760, 52428800, 262144000, 1310720000, 2097156000}

    Public Shared Function KeyToTitle(rowObject As Object) As String
        If rowObject Is Nothing Then
            Return My.Resources.n_a
        End If

        Dim name As String = rowObject.ToString

        Return If(String.IsNullOrEmpty(name), My.Resources.n_a, name)
    End Function

    ''' <summary>
    ''' Only drive-letter paths give a key: "c:\Apps\Tool" becomes "C:\", while a UNC path or a path
    ''' shorter than three characters returns Nothing.
    ''' </summary>
    Public Shared Function GetDriveKey(rowObject As Object) As String
        Dim lpath As String = CType(rowObject, SmartyApp).InstallLocation
        If lpath Is Nothing OrElse String.IsNullOrEmpty(lpath) Then Return Nothing
        If lpath.Length < 3 OrElse lpath(1) <> ":"c Then Return Nothing
        Return lpath.Substring(0, 3).ToUpperInvariant()
    End Function

    Public Shared Function SizeToTitle(itm As Object) As String
        Dim i As Long? = CType(itm, Long?)
        If Not i.HasValue Then Return My.Resources.n_a
        Return Utilities.FormatSize(CLng(i.Value))
    End Function

    ' Return the max avail category in bytes for an application size
    Public Shared Function GetSizeCategory(itm As Object) As Long
        Dim app As SmartyApp = CType(itm, SmartyApp)
        If Not app.Size.HasValue Then Return -1

        Dim currentSize As IComparable = CType(app.Size.Value, IComparable)
        For i As Integer = 0 To SizeCategories.Length - 1
            If currentSize.CompareTo(SizeCategories(i)) < 0 Then
                Return i
            End If
        Next

        Return SizeCategories.Length
    End Function

    ''' <summary>
    ''' Truncating to the first day of the month gives every app installed in the same month one
    ''' shared key. GetAccessedMonth does the same for the access date.
    ''' </summary>
    Public Shared Function GetInstalledMonth(rowObject As Object) As Date?
        Dim app As SmartyApp = CType(rowObject, SmartyApp)
        If Not app.InstalledDate.HasValue Then Return Nothing
        Return New Date(app.InstalledDate.Value.Year, app.InstalledDate.Value.Month, 1)
    End Function

    Public Shared Function GetAccessedMonth(rowObject As Object) As Date?
        Dim app As SmartyApp = CType(rowObject, SmartyApp)
        If Not app.AccessedDate.HasValue Then Return Nothing
        Return New Date(app.AccessedDate.Value.Year, app.AccessedDate.Value.Month, 1)
    End Function

    Public Shared Function GetGroupKey(app As Object) As String
        Return CType(app, SmartyApp).GroupId
    End Function

    Public Shared Function DriveToTitle(a As Object) As String
        If a Is Nothing Then Return Captions.Unknown
        ' A drive that is not ready reports only its root name, because its label and sizes can't
        ' be read.
        Dim dri = New System.IO.DriveInfo(a.ToString)
        Dim volname As String = dri.Name
        If Not dri.IsReady Then Return volname
        If Not String.IsNullOrEmpty(dri.VolumeLabel) Then volname &= " (" & dri.VolumeLabel & ")"
        Return String.Format("{0} " & My.Resources._0_Total_Size_1_Free_Space_2, volname, Utilities.FormatSize(CLng(dri.TotalSize)), Utilities.FormatSize(CLng(dri.AvailableFreeSpace)))
    End Function

    Public Shared Function PriorityToTitle(a As Object) As String
        Try
            ' A value of -1 means no priority, and any other value indexes Captions.Priorities. A
            ' parse or lookup failure is handled and yields Unknown.
            Dim priority As Integer = Integer.Parse(a.ToString)
            If priority = -1 Then
                Return Captions.Unknown
            Else
                Return Captions.Priorities(priority)
            End If
        Catch ex As Exception
            ExceptionHandler.Instance.Handle(ex)
        End Try
        Return Captions.Unknown
    End Function

    Public Shared Function MonthToTitle(a As Object) As String
        Try
            Dim d As Date
            If a Is Nothing OrElse Not Date.TryParse(a.ToString, d) Then Return Captions.Unknown
            Return Date.Parse(a.ToString).ToString("MMMM yyyy")
        Catch ex As Exception
            ExceptionHandler.Instance.Handle(ex)
        End Try
        Return Captions.Unknown
    End Function

    Public Shared Function GroupToTitle(a As Object) As String
        Try
            ' An id with no matching group gives an empty title, not Unknown.
            Dim group = GroupManager.FindGroup(a.ToString)
            Return If(group Is Nothing, String.Empty, group.Name)
        Catch ex As Exception
            ExceptionHandler.Instance.Handle(ex)
        End Try
        Return Captions.Unknown
    End Function

    Public Shared Sub FormatDriveGroup(g As BrightIdeasSoftware.OLVGroup, p As BrightIdeasSoftware.GroupingParameters)
        ' The system drive gets its own group icon
        If g.Key IsNot Nothing AndAlso g.Key.ToString.StartsWith(Utilities.SystemDrive(), StringComparison.InvariantCultureIgnoreCase) Then
            g.TitleImage = "HardDriveWin"
        Else
            g.TitleImage = "HardDrive"
        End If
    End Sub

End Class
End Namespace
