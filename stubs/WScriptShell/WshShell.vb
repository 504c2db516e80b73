' Stand-in for the COM object "WScript.Shell" (Windows Script Host), written from its callers in
' AlteRix/SmartyFiles.vb: CreateObject("WScript.Shell").CreateShortcut(path) and the shortcut's
' TargetPath, Arguments, WorkingDirectory, WindowStyle, Description, IconLocation and Save.
' There is no COM under Mono: CreateObject finds this class by its ProgId. A shortcut is a .lnk
' file in the Shell Link binary format.

<ComVisible(True), ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(pathLink As String) As WshShortcut
        Return New WshShortcut(pathLink)
    End Function
End Class

''' <summary>
''' Loads the .lnk when it exists; Save writes it. Only the parts the callers use are read: the local
''' target path (LinkInfo), the strings (description, working folder, arguments, icon) and the show
''' command.
''' </summary>
Public Class WshShortcut
    Private Const HasLinkTargetIDList As Integer = &H1, HasLinkInfo As Integer = &H2, HasName As Integer = &H4
    Private Const HasRelativePath As Integer = &H8, HasWorkingDir As Integer = &H10, HasArguments As Integer = &H20
    Private Const HasIconLocation As Integer = &H40, IsUnicode As Integer = &H80
    Private Shared ReadOnly LinkClsid As New Guid("00021401-0000-0000-C000-000000000046")

    Private ReadOnly _file As String

    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Description As String = ""
    Public Property IconLocation As String = ""
    Public Property WindowStyle As Integer = 1

    Friend Sub New(pathLink As String)
        ' Callers build paths with "\"; here that is the directory separator.
        _file = pathLink.Replace("\"c, Path.DirectorySeparatorChar)
        If File.Exists(_file) Then Load(File.ReadAllBytes(_file))
    End Sub

    Private Sub Load(data As Byte())
        If data.Length < &H4C OrElse BitConverter.ToInt32(data, 0) <> &H4C Then Return
        Dim flags = BitConverter.ToInt32(data, &H14)
        Dim iconIndex = BitConverter.ToInt32(data, &H38)
        WindowStyle = BitConverter.ToInt32(data, &H3C)
        Dim pos = &H4C
        If (flags And HasLinkTargetIDList) <> 0 Then pos += 2 + BitConverter.ToUInt16(data, pos)
        If (flags And HasLinkInfo) <> 0 Then
            Dim headerSize = BitConverter.ToInt32(data, pos + 4)
            If (BitConverter.ToInt32(data, pos + 8) And 1) <> 0 Then
                If headerSize >= &H24 Then
                    TargetPath = ReadZ(data, pos + BitConverter.ToInt32(data, pos + &H1C), True) & ReadZ(data, pos + BitConverter.ToInt32(data, pos + &H20), True)
                Else
                    TargetPath = ReadZ(data, pos + BitConverter.ToInt32(data, pos + &H10), False) & ReadZ(data, pos + BitConverter.ToInt32(data, pos + &H18), False)
                End If
            End If
            pos += BitConverter.ToInt32(data, pos)
        End If
        For Each flag In {HasName, HasRelativePath, HasWorkingDir, HasArguments, HasIconLocation}
            If (flags And flag) = 0 Then Continue For
            Dim count As Integer = BitConverter.ToUInt16(data, pos)
            Dim size = If((flags And IsUnicode) <> 0, count * 2, count)
            Dim text = If((flags And IsUnicode) <> 0, Encoding.Unicode, Encoding.Default).GetString(data, pos + 2, size)
            pos += 2 + size
            Select Case flag
                Case HasName : Description = text
                Case HasWorkingDir : WorkingDirectory = text
                Case HasArguments : Arguments = text
                Case HasIconLocation : IconLocation = text & "," & iconIndex
            End Select
        Next
    End Sub

    Private Shared Function ReadZ(data As Byte(), start As Integer, unicode As Boolean) As String
        Dim [end] = start
        If unicode Then
            While [end] + 1 < data.Length AndAlso (data([end]) <> 0 OrElse data([end] + 1) <> 0)
                [end] += 2
            End While
            Return Encoding.Unicode.GetString(data, start, [end] - start)
        End If
        While [end] < data.Length AndAlso data([end]) <> 0
            [end] += 1
        End While
        Return Encoding.Default.GetString(data, start, [end] - start)
    End Function

    Public Sub Save()
        Dim icon = If(IconLocation, "")
        Dim iconIndex = 0
        Dim comma = icon.LastIndexOf(","c)
        If comma >= 0 AndAlso Integer.TryParse(icon.Substring(comma + 1), iconIndex) Then icon = icon.Substring(0, comma)
        Dim strings As New List(Of (Flag As Integer, Text As String)) From {
            (HasName, Description), (HasWorkingDir, WorkingDirectory), (HasArguments, Arguments), (HasIconLocation, icon)}
        Dim flags = IsUnicode Or If(String.IsNullOrEmpty(TargetPath), 0, HasLinkInfo)
        For Each s In strings
            If Not String.IsNullOrEmpty(s.Text) Then flags = flags Or s.Flag
        Next
        Using ms As New MemoryStream(), w As New BinaryWriter(ms)
            w.Write(&H4C) : w.Write(LinkClsid.ToByteArray()) : w.Write(flags)
            w.Write(New Byte(31) {}) ' attributes, three file times, file size
            w.Write(iconIndex) : w.Write(WindowStyle) : w.Write(New Byte(11) {}) ' hot key, reserved
            If (flags And HasLinkInfo) <> 0 Then
                Dim ansi = Encoding.Default.GetBytes(TargetPath & vbNullChar)
                Dim wide = Encoding.Unicode.GetBytes(TargetPath & vbNullChar)
                ' Header of 0x24 bytes, a VolumeID of 0x11 bytes (fixed drive, empty label), then
                ' the base path and an empty suffix, in ANSI and in Unicode.
                Dim basePath = &H24 + &H11
                Dim suffix = basePath + ansi.Length
                Dim basePathW = suffix + 1
                Dim suffixW = basePathW + wide.Length
                w.Write(suffixW + 2) : w.Write(&H24) : w.Write(1) : w.Write(&H24) : w.Write(basePath) : w.Write(0)
                w.Write(suffix) : w.Write(basePathW) : w.Write(suffixW)
                w.Write(&H11) : w.Write(3) : w.Write(0) : w.Write(&H10) : w.Write(CByte(0))
                w.Write(ansi) : w.Write(CByte(0)) : w.Write(wide) : w.Write(CShort(0))
            End If
            For Each s In strings
                If (flags And s.Flag) = 0 Then Continue For
                w.Write(CUShort(s.Text.Length)) : w.Write(Encoding.Unicode.GetBytes(s.Text))
            Next
            w.Write(0)
            File.WriteAllBytes(_file, ms.ToArray())
        End Using
    End Sub
End Class
