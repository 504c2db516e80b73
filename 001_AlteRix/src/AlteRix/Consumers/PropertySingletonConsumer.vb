' Supplies shared aspect getters, group-key makers and group-title converters for SmartyApp list
' columns. Each key maker reduces an app to a coarse value: a drive root, a size bucket index, the
' first day of a month or a group id. The matching KeyToTitle function turns that key back into a
' heading. It falls back to FacadeCollection.RemoveItem() when the key is missing or conversion
' throws, after passing the exception to AlgoSingletonProducer.Handle.
Imports BrightIdeasSoftware
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties

Namespace AlteRix.Consumers
Public Class PropertySingletonConsumer
    ''' <summary>
    ''' Ascending upper bounds used by GetSize, where a bucket index is the position of the first
    ''' bound the size is below.
    ''' </summary>
    Private Shared ReadOnly byteSizes As Long()

    Shared Sub New()
        RequestSingletonConsumer.SetPublisher()
        byteSizes = {10485760L, 52428800L, 262144000L, 1310720000L, 2097156000L}
    End Sub

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Shared Function FormatString(s As Object) As String
        If s Is Nothing Then Return My.Resources.n_a
        Dim text = s.ToString()
        Return If(String.IsNullOrEmpty(text), My.Resources.n_a, text)
    End Function

    Public Shared Function GetDrivePath(o As Object) As String
        Dim app = CType(o, SmartyApp)
        ' A missing location gives a Nothing key, which InstallLocationGroupKeyToTitle turns into
        ' the fallback title; for example "c:\Program Files\X" becomes "C:\".
        If app.InstallLocation Is Nothing OrElse String.IsNullOrEmpty(app.InstallLocation) Then Return Nothing

        ' Keeps the drive root, or the whole location when it is shorter than three characters.
        Return app.InstallLocation.Substring(0, Math.Min(3, app.InstallLocation.Length)).ToUpperInvariant()
    End Function

    Public Shared Function GetFormattedSize(o As Object) As String
        ' The input must be Nothing or a Long, and Nothing yields the n_a text instead of a size.
        Dim n As Long? = CType(o, Long?)
        If Not n.HasValue Then Return My.Resources.n_a
        Return ListenerSingletonConsumer.FormatByteSize(n.Value, "")
    End Function

    Public Shared Function GetSize(o As Object) As Long
        Dim app = CType(o, SmartyApp)
        ' -1 marks an unknown size, which SizeGroupKeyToTitle maps to the fallback title.
        If Not app.Size.HasValue Then Return -1

        Dim size As IComparable = CType(app.Size.Value, IComparable)
        ' Example: 60,000,000 is not below the first two bounds but is below 262144000, so the
        ' index is 2; sizes at or above the last bound get byteSizes.Length, which is 5.
        For i As Integer = 0 To byteSizes.Length - 1
            If size.CompareTo(byteSizes(i)) < 0 Then
                Return i
            End If
        Next

        Return byteSizes.Length
    End Function

    Public Shared Function GetInstalledMonthAndYear(o As Object) As Date?
        Dim app = CType(o, SmartyApp)
        If Not app.InstalledDate.HasValue Then Return Nothing
        ' Pinning the day to 1 gives all apps from one month the same key, so 17 March and 2 March
        ' both map to 1 March; DateGroupKeyToTitle later shows only month and year.
        Return New Date(app.InstalledDate.Value.Year, app.InstalledDate.Value.Month, 1)
    End Function

    Public Shared Function GetAccessedMonthAndYear(o As Object) As Date?
        Dim app = CType(o, SmartyApp)
        If Not app.AccessedDate.HasValue Then Return Nothing
        Return New Date(app.AccessedDate.Value.Year, app.AccessedDate.Value.Month, 1)
    End Function

    Public Shared Function GetGroup(app As Object) As String
        Return CType(app, SmartyApp).GroupId
    End Function

    Public Shared Function InstallLocationGroupKeyToTitle(groupKey As Object) As String
        ' The key is the drive root made by GetDrivePath, and any exception while reading that
        ' drive is handled and ends in the fallback title.
        If groupKey Is Nothing Then Return FacadeCollection.RemoveItem()

        Try
        Dim drive As New System.IO.DriveInfo(groupKey.ToString())
        Dim name As String = drive.Name
        If Not String.IsNullOrEmpty(drive.VolumeLabel) Then name = name + " (" + drive.VolumeLabel + ")"

        Return String.Format("{0} " + My.Resources._0_Total_Size_1_Free_Space_2, name,
                             ListenerSingletonConsumer.FormatByteSize(drive.TotalSize, ""),
                             ListenerSingletonConsumer.FormatByteSize(drive.AvailableFreeSpace, ""))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return FacadeCollection.RemoveItem()
    End Function

    Public Shared Function SizeGroupKeyToTitle(groupKey As Object) As String
        Try
            ' The key is GetSize's bucket index, parsed back from its string form before the
            ' lookup.
            Dim n = Integer.Parse(groupKey.ToString())
            If n = -1 Then Return FacadeCollection.RemoveItem()

            Return FacadeCollection.m_MethodItem(n)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return FacadeCollection.RemoveItem()
    End Function

    Public Shared Function DateGroupKeyToTitle(groupKey As Object) As String
        Try
            Dim dt As DateTime
            If groupKey Is Nothing OrElse Not DateTime.TryParse(groupKey.ToString, dt) Then _
                Return FacadeCollection.RemoveItem()
            ' TryParse screens the key first, so only keys that read as dates reach this format;
            ' the month name follows the current culture.
            Return Date.Parse(groupKey.ToString).ToString("MMMM yyyy")
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return FacadeCollection.RemoveItem()
    End Function

    Public Shared Function GroupKeyToTitle(groupKey As Object) As String
        Try
            ' The lookup uses the group id from GetGroup, and an unknown id yields an empty title
            ' rather than the fallback.
            Dim group As SmartyGroup = TestCollectionDescriptor.GetById(groupKey.ToString())
            Return If(group Is Nothing, String.Empty, group.Name)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return FacadeCollection.RemoveItem()
    End Function

    Public Shared Sub InstallLocationColumnGroupFormatter(groupOlv As OLVGroup, params As GroupingParameters)
        ' Chooses the drive icon by whether the key starts, ignoring case, with the text from
        ' ListenerSingletonConsumer.ManageItem().
        If (groupOlv.Key IsNot Nothing) AndAlso
           groupOlv.Key.ToString().StartsWith(ListenerSingletonConsumer.ManageItem(),
                                              StringComparison.InvariantCultureIgnoreCase) Then
            groupOlv.TitleImage = "HardDriveWin"
        Else
            groupOlv.TitleImage = "HardDrive"
        End If
    End Sub
End Class
End Namespace
