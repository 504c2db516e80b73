' Stand-in for the BrightIdeasSoftware delegate types behind OLVColumn's getter and formatter
' properties, written from the handlers the program gives them.
Namespace BrightIdeasSoftware

    Public Delegate Function AspectGetterDelegate(rowObject As Object) As Object
    Public Delegate Function AspectToStringConverterDelegate(value As Object) As String
    ''' <summary>Returns an image key (String) or an image index (Integer) for the row.</summary>
    Public Delegate Function ImageGetterDelegate(rowObject As Object) As Object
    Public Delegate Function GroupKeyGetterDelegate(rowObject As Object) As Object
    Public Delegate Function GroupKeyToTitleConverterDelegate(groupKey As Object) As String
    Public Delegate Sub GroupFormatterDelegate(group As OLVGroup, parms As GroupingParameters)

End Namespace
