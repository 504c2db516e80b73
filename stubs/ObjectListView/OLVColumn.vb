' Stand-in for BrightIdeasSoftware.OLVColumn, written from the program's calls: a ColumnHeader that
' reads its cell value from each model object through AspectGetter or, by reflection, AspectName.
Imports System.Reflection

Namespace BrightIdeasSoftware

    Public Class OLVColumn
        Inherits ColumnHeader

        Public Sub New()
        End Sub

        Public Sub New(title As String, aspectName As String)
            Me.Text = title
            Me.AspectName = aspectName
        End Sub

        ''' <summary>Name of the property, field or parameterless method (dotted path allowed) that gives the value.</summary>
        Public Property AspectName As String
        Public Property AspectGetter As AspectGetterDelegate
        Public Property AspectToStringConverter As AspectToStringConverterDelegate
        ''' <summary>A composite format such as "{0:d}" applied to the value.</summary>
        Public Property AspectToStringFormat As String
        Public Property ImageGetter As ImageGetterDelegate
        Public Property GroupKeyGetter As GroupKeyGetterDelegate
        Public Property GroupKeyToTitleConverter As GroupKeyToTitleConverterDelegate
        Public Property GroupFormatter As GroupFormatterDelegate
        Public Property MinimumWidth As Integer
        Public Property FillsFreeSpace As Boolean
        Public Property FreeSpaceProportion As Integer = 1
        Public Property Groupable As Boolean = True
        Public Property Sortable As Boolean = True
        Public Property IsTileViewColumn As Boolean
        Public Property Hyperlink As Boolean
        ''' <summary>Groups by the first letter of the text instead of by the whole value.</summary>
        Public Property UseInitialLetterForGroup As Boolean
        Public Property DataType As Type
        Public Property IsEditable As Boolean
        ''' <summary>A Boolean value is shown as a check box that the user can toggle when IsEditable.</summary>
        Public Property CheckBoxes As Boolean

        ''' <summary>The value of this column for the model object.</summary>
        Public Function GetValue(rowObject As Object) As Object
            If rowObject Is Nothing Then Return Nothing
            If AspectGetter IsNot Nothing Then Return AspectGetter(rowObject)
            If String.IsNullOrEmpty(AspectName) Then Return Nothing
            Dim value As Object = rowObject
            For Each part In AspectName.Split("."c)
                If value Is Nothing Then Return Nothing
                value = GetMemberValue(value, part)
            Next
            Return value
        End Function

        ''' <summary>The text shown in this column for the model object.</summary>
        Public Function GetStringValue(rowObject As Object) As String
            Return ValueToString(GetValue(rowObject))
        End Function

        Friend Function ValueToString(value As Object) As String
            If CheckBoxes AndAlso TypeOf value Is Boolean Then Return If(CBool(value), "[x]", "[ ]")
            If AspectToStringConverter IsNot Nothing Then Return AspectToStringConverter(value)
            If value Is Nothing Then Return String.Empty
            If Not String.IsNullOrEmpty(AspectToStringFormat) Then Return String.Format(AspectToStringFormat, value)
            Return value.ToString()
        End Function

        Friend Function GetGroupKey(rowObject As Object) As Object
            If GroupKeyGetter IsNot Nothing Then Return GroupKeyGetter(rowObject)
            Dim value = GetValue(rowObject)
            If UseInitialLetterForGroup Then
                Dim text = ValueToString(value)
                Return If(String.IsNullOrEmpty(text), String.Empty, Char.ToUpper(text(0)).ToString())
            End If
            Return value
        End Function

        Friend Function GetGroupTitle(groupKey As Object) As String
            If GroupKeyToTitleConverter IsNot Nothing Then Return GroupKeyToTitleConverter(groupKey)
            If GroupKeyGetter IsNot Nothing OrElse UseInitialLetterForGroup Then Return If(groupKey Is Nothing, String.Empty, groupKey.ToString())
            Return ValueToString(groupKey)
        End Function

        ''' <summary>Sets the member named by AspectName (a single name) on the model object.</summary>
        Friend Sub PutValue(rowObject As Object, value As Object)
            If rowObject Is Nothing OrElse String.IsNullOrEmpty(AspectName) Then Return
            PutMemberValue(rowObject, AspectName, value)
        End Sub

        Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase

        Friend Shared Function GetMemberValue(target As Object, name As String) As Object
            Dim t = target.GetType()
            Dim prop = FindProperty(t, name)
            If prop IsNot Nothing Then Return prop.GetValue(target, Nothing)
            Dim field = t.GetField(name, Flags)
            If field IsNot Nothing Then Return field.GetValue(target)
            Dim method = t.GetMethod(name, Flags, Nothing, Type.EmptyTypes, Nothing)
            If method IsNot Nothing Then Return method.Invoke(target, Nothing)
            Return Nothing
        End Function

        ' A property redeclared in a derived class is found once, the most derived one first.
        Private Shared Function FindProperty(t As Type, name As String) As PropertyInfo
            Dim candidates = t.GetProperties(Flags).Where(Function(p) p.GetIndexParameters().Length = 0 AndAlso String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(candidates.FirstOrDefault(Function(p) p.Name = name), candidates.FirstOrDefault())
        End Function

        Friend Shared Sub PutMemberValue(target As Object, name As String, value As Object)
            Dim t = target.GetType()
            Dim prop = FindProperty(t, name)
            If prop IsNot Nothing AndAlso prop.CanWrite Then
                prop.SetValue(target, value, Nothing)
                Return
            End If
            Dim field = t.GetField(name, Flags)
            If field IsNot Nothing Then field.SetValue(target, value)
        End Sub
    End Class

End Namespace
