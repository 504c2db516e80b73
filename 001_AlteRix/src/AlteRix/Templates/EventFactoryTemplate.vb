' Shared helpers for ObjectListView columns that work on SmartyApp objects. Aspect and group-key
' getters pull values from an app and turn them into coarser keys: a drive prefix, a size bucket
' index, or the first day of a month. The matching title functions then turn those keys back into
' group headers. When a key is missing or cannot be handled, the titles fall back to
' ConfigurationAnnotationManager.ViewAttr or to the key's own text.
Imports BrightIdeasSoftware
Imports System.IO
Imports AlteRix.Common
Imports AlteRix.Managers

Namespace AlteRix.Templates
    Public Class EventFactoryTemplate
        ''' <summary>
        ''' Ascending byte thresholds. GetSize returns the index of the first limit the size is
        ''' below, so the order must stay ascending.
        ''' </summary>
        Private Shared ReadOnly m_SizeLimits As Long()

        Shared Sub New()
            MapFactoryTemplate.SetCollection()
            m_SizeLimits = {10485760, 52428800,
                            262144000, 1310720000, 2097156000
                           }
        End Sub

        Public Sub New()
            MapFactoryTemplate.SetCollection()
        End Sub

        ''' <summary>
        ''' Both Nothing and an empty ToString result give the n_a resource text.
        ''' </summary>
        Public Shared Function FormatString(s As Object) As String
            If s Is Nothing Then
                Return My.Resources.n_a
            End If
            Dim value = s.ToString()
            Return If(String.IsNullOrEmpty(value), My.Resources.n_a, value)
        End Function

        ''' <summary>
        ''' Returns the install location's first three characters in upper case. For example,
        ''' "c:\Apps\x" gives "C:\", and shorter strings come back whole. Apps with no location get
        ''' Nothing, which InstallLocationGroupKeyToTitle titles with ViewAttr.
        ''' </summary>
        Public Shared Function GetDrivePath(o As Object) As String
            Dim app = CType(o, SmartyApp)

            If app.InstallLocation Is Nothing OrElse
               String.IsNullOrEmpty(app.InstallLocation) Then
                Return Nothing
            End If
            Return app.InstallLocation.Substring(0, Math.Min(3, app.InstallLocation.Length)).ToUpperInvariant()
        End Function

        ''' <summary>
        ''' Expects a boxed Long? value, not a SmartyApp.
        ''' </summary>
        Public Shared Function GetFormattedSize(o As Object) As String
            Dim fSz = CType(o, Long?)
            If fSz Is Nothing Then Return My.Resources.n_a
            Dim size_s As String = ""
            Return CollectionThread.FormatByteSize(fSz.Value, size_s)
        End Function

        ''' <summary>
        ''' Example: a size of 60000000 is not below 10485760 or 52428800 but is below 262144000, so
        ''' it returns 2. A size at or above the last limit returns 5, and an unknown size returns
        ''' -1.
        ''' </summary>
        Public Shared Function GetSize(o As Object) As Long
            Dim app = CType(o, SmartyApp)

            If app.Size Is Nothing Then Return -1

            Dim value As IComparable = CType(app.Size.Value, IComparable)

            For i As Integer = 0 To m_SizeLimits.Length - 1
                If value.CompareTo(m_SizeLimits(i)) < 0 Then
                    Return i
                End If
            Next

            Return m_SizeLimits.Length
        End Function

        ''' <summary>
        ''' Every day of a month maps to day 1 of that month and year, so all apps installed in the
        ''' same month share one group key.
        ''' </summary>
        Public Shared Function GetInstalledMonthAndYear(o As Object) As DateTime?
            Dim app = CType(o, SmartyApp)

            If app.InstalledDate Is Nothing Then Return Nothing
            Return _
                New DateTime(
                    app.InstalledDate.Value.Year,
                      app.InstalledDate.Value.
                          Month,
                    1
                )
        End Function

        Public Shared Function GetAccessedMonthAndYear(o As Object) As DateTime?
            Dim app = CType(o, SmartyApp)

            If app.AccessedDate Is Nothing Then Return Nothing
            Return _
                New DateTime(
                    app.AccessedDate.Value.Year,
                      app.AccessedDate.Value.
                          Month,
                    1
                )
        End Function

        Public Shared Function GetGroup(app As Object) As String
            Return CType(app, SmartyApp).GroupId
        End Function

        ''' <summary>
        ''' The key is treated as a drive root. If building the DriveInfo or reading its label or
        ''' sizes throws, for example on a drive that is not ready, the raw key text is used as the
        ''' title.
        ''' </summary>
        Public Shared Function InstallLocationGroupKeyToTitle(groupKey As Object) As String
            If groupKey Is Nothing Then Return ConfigurationAnnotationManager.ViewAttr()
            Try
                Dim drive = New DriveInfo(groupKey.ToString())
                Dim title = drive.Name

                If Not String.IsNullOrEmpty(drive.VolumeLabel) Then _
                    title += " (" + drive.VolumeLabel + ")"
                Return String.Format("{0} " & My.Resources._0_Total_Size_1_Free_Space_2, title,
                                     CollectionThread.FormatByteSize(drive.TotalSize, ""),
                                     CollectionThread.FormatByteSize(drive.AvailableFreeSpace, ""))
            Catch ex As Exception
                Return groupKey.ToString()
            End Try
        End Function

        ''' <summary>
        ''' The key is a bucket index from GetSize. -1 means unknown size; any other index is looked
        ''' up through annotationFactory, and a parse or lookup failure is handled and falls back to
        ''' ViewAttr.
        ''' </summary>
        Public Shared Function SizeGroupKeyToTitle(groupKey As Object) As String
            Try
                Dim key As Integer = Integer.Parse(groupKey.ToString())

                If key = -1 Then Return ConfigurationAnnotationManager.ViewAttr()
                Return ConfigurationAnnotationManager.annotationFactory(key)
            Catch e As Exception
                AnnotationAnnotationManager.Handle(e, Nothing, True, Nothing)
            End Try
            Return ConfigurationAnnotationManager.ViewAttr()
        End Function

        ''' <summary>
        ''' TryParse screens out keys that are not dates. The valid ones are then re-parsed and
        ''' shown as the month name followed by the four-digit year.
        ''' </summary>
        Public Shared Function DateGroupKeyToTitle(groupKey As Object) As String
            Try
                Dim parsedDate As DateTime
                If groupKey Is Nothing OrElse Not DateTime.TryParse(
                                                  groupKey.ToString(),
                                                  parsedDate) Then Return ConfigurationAnnotationManager.ViewAttr()
                Return _
                    DateTime.Parse(groupKey.ToString()).ToString("MMMM yyyy")
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
            Return ConfigurationAnnotationManager.ViewAttr()
        End Function

        ''' <summary>
        ''' An unknown id gives an empty title rather than ViewAttr. A Nothing key throws on
        ''' ToString, which is handled, and the title falls back to ViewAttr.
        ''' </summary>
        Public Shared Function GroupKeyToTitle(groupKey As Object) As String
            Try
                Dim foundGroup As SmartyGroup = IndexerFactory.GetById(groupKey.ToString())

                Return If(foundGroup Is Nothing, String.Empty, foundGroup.Name)
            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
            Return ConfigurationAnnotationManager.ViewAttr()
        End Function

        ''' <summary>
        ''' Picks the "HardDriveWin" image when the key starts, ignoring case, with the text
        ''' returned by CollectionThread.InterruptFactory; every other key gets "HardDrive".
        ''' </summary>
        Public Shared Sub InstallLocationColumnGroupFormatter(groupOlv As _
                                                              OLVGroup, params As GroupingParameters)
            If groupOlv.Key IsNot Nothing AndAlso
               groupOlv.Key.ToString() _
               .StartsWith(CollectionThread.InterruptFactory(),
                           StringComparison.
                               InvariantCultureIgnoreCase) Then
                groupOlv.TitleImage = "HardDriveWin"
            Else
                groupOlv.TitleImage = "HardDrive"
            End If
        End Sub
    End Class

End Namespace
