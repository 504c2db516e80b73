' Records an uninstalled app as a serializable entry: FromApp copies an app's fields, stamps the
' current time and a new GUID Id, and stores both icons as PNG bytes. The byte arrays are what
' JSON serialization keeps, while the Image properties are excluded from JSON and decode those
' bytes lazily, caching only a successful decode.
Option Infer On

Imports System.Drawing
Imports System.Drawing.Imaging
Imports Newtonsoft.Json
Imports SmartyApp

Namespace AlteRix.Models
    <Serializable>
    Public Class UninstallHistoryEntry
        Implements IApp

        Public Property Id As String
        Public Property Key As String Implements IApp.Key
        Public Property Name As String Implements IApp.Name
        Public Property Publisher As String Implements IApp.Publisher
        Public Property Version As String Implements IApp.Version
        Public Property InstalledDate As DateTime? Implements IApp.InstalledDate
        Public Property UninstallDate As DateTime Implements IApp.UninstallDate

        Public Property InstallLocation As String Implements IApp.InstallLocation
        Public Property SmallIconBytes As Byte()
        Public Property BigIconBytes As Byte()
        Public Property WebInformationLink As String Implements IApp.WebInformationLink
        Public Property UninstallCommand As String Implements IApp.UninstallCommand
        ''' <summary>
        ''' Cache for Icon16; Nothing means either not yet decoded or decoding gave no image, so a
        ''' failed decode is retried on every read.
        ''' </summary>
        Private _icon16 As Image = Nothing

        <JsonIgnore()>
        Public Property Icon16 As Image Implements IApp.Icon16
            Get
                ' Decodes the bytes only on first read and returns the same Image until it is set.
                If _icon16 IsNot Nothing Then
                    Return _icon16
                End If
                _icon16 = ArrayToImage(SmallIconBytes)
                Return _icon16
            End Get
            Set(value As Image)
                ' Setting re-encodes the image to PNG bytes and drops the cache, so the next read
                ' decodes a fresh Image from those bytes instead of returning the value passed in;
                ' setting Nothing clears the bytes.
                SmallIconBytes = ImageToArray(value)
                _icon16 = Nothing
            End Set
        End Property

        Private _icon32 As Image = Nothing

        <JsonIgnore()>
        Public Property Icon32 As Image Implements IApp.Icon32
            Get
                ' Same lazy decode and cache as Icon16, over BigIconBytes.
                If _icon32 IsNot Nothing Then
                    Return _icon32
                End If
                _icon32 = ArrayToImage(BigIconBytes)
                Return _icon32
            End Get
            Set(value As Image)
                BigIconBytes = ImageToArray(value)
                _icon32 = Nothing
            End Set
        End Property

        ''' <summary>
        ''' Leaves Id and every other property unset, unlike the other constructor.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(appKey As String, name As String, publisher As String, version As String, installDate As Date?, uninstallDate As Date,
                       installLocation As String, smallIcon As Image, bigIcon As Image, webLink As String, appUninstallCommand As String)
            ' Each construction makes a new GUID string, so two entries for the same app Key still
            ' differ by Id.
            Me.Id = Guid.NewGuid().ToString()
            Me.Key = appKey
            Me.Name = name
            Me.Publisher = publisher
            Me.Version = version
            Me.InstalledDate = installDate
            Me.UninstallDate = uninstallDate

            Me.InstallLocation = installLocation
            Me.SmallIconBytes = ImageToArray(smallIcon)
            Me.BigIconBytes = ImageToArray(bigIcon)
            Me.WebInformationLink = webLink
            Me.UninstallCommand = appUninstallCommand
        End Sub

        ''' <summary>
        ''' Null or empty input returns Nothing without calling ImageTools, and any exception from
        ''' decoding is swallowed and also gives Nothing.
        ''' </summary>
        Private Function ArrayToImage(imageBytes As Byte()) As Image
            Try
                If imageBytes Is Nothing OrElse imageBytes.Length = 0 Then
                    Return Nothing
                End If
                Return ImageTools.ArrayToImage(imageBytes)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Always encodes as PNG, whatever the source format; a failure gives Nothing, so that icon
        ''' is silently dropped.
        ''' </summary>
        Private Function ImageToArray(image As Image) As Byte()
            Try
                If image Is Nothing Then
                    Return Nothing
                End If
                Return ImageTools.ImageToArray(image, ImageFormat.Png)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function FromApp(app As SmartyApp) As UninstallHistoryEntry
            If app Is Nothing Then
                Throw New ArgumentNullException("app")
            End If
            ' UninstallDate is the local time of this call, not a value taken from the app.
            Return New UninstallHistoryEntry(app.Key, app.Name, app.Publisher, app.Version, app.InstalledDate, DateTime.Now, app.InstallLocation,
                                            app.Icon16, app.Icon32, app.WebInformationLink, app.UninstallCommand)
        End Function

    End Class

End Namespace
