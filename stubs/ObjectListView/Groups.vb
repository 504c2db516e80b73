' Stand-in for the BrightIdeasSoftware grouping and event types (OLVGroup, GroupingParameters,
' OLVListItem, HeaderFormatStyle and the event args), written from the program's calls.
Namespace BrightIdeasSoftware

    ''' <summary>A row of an ObjectListView: a ListViewItem that knows the model object it shows.</summary>
    Public Class OLVListItem
        Inherits ListViewItem

        Private ReadOnly _rowObject As Object

        Public Sub New(rowObject As Object)
            _rowObject = rowObject
        End Sub

        Public ReadOnly Property RowObject As Object
            Get
                Return _rowObject
            End Get
        End Property
    End Class

    ''' <summary>A group of rows that share a group key; GroupFormatter may change how it shows.</summary>
    Public Class OLVGroup
        Public Sub New(key As Object, header As String)
            Me.Key = key
            Me.Header = header
        End Sub

        Public ReadOnly Property Key As Object
        Public Property Header As String
        Public Property Subtitle As String
        ''' <summary>An image key (String) or index (Integer) in the list's GroupImageList.</summary>
        Public Property TitleImage As Object
        Public Property SortValue As IComparable
        Public Property Collapsible As Boolean
        Public Property Collapsed As Boolean
        Public ReadOnly Property Items As New List(Of OLVListItem)
        ''' <summary>True once the group has been put into the list view.</summary>
        Public Property Created As Boolean
        Friend Property ListViewGroup As ListViewGroup
    End Class

    ''' <summary>How groups are built: the grouping column and the sort of groups and of rows inside them.</summary>
    Public Class GroupingParameters
        Public Sub New(groupByColumn As OLVColumn, primarySortOrder As SortOrder, secondarySort As OLVColumn, secondarySortOrder As SortOrder)
            Me.GroupByColumn = groupByColumn
            Me.PrimarySortOrder = primarySortOrder
            Me.SecondarySort = secondarySort
            Me.SecondarySortOrder = secondarySortOrder
        End Sub

        Public ReadOnly Property GroupByColumn As OLVColumn
        Public Property PrimarySortOrder As SortOrder
        Public Property SecondarySort As OLVColumn
        Public Property SecondarySortOrder As SortOrder
    End Class

    Public Class CreateGroupsEventArgs
        Inherits EventArgs

        Public Sub New(parameters As GroupingParameters)
            Me.Parameters = parameters
        End Sub

        Public ReadOnly Property Parameters As GroupingParameters
    End Class

    Public Class AfterSortingEventArgs
        Inherits EventArgs
    End Class

    Public Class GroupExpandingCollapsingEventArgs
        Inherits EventArgs

        Public Sub New(group As OLVGroup, isExpanding As Boolean)
            Me.Group = group
            Me.IsExpanding = isExpanding
        End Sub

        Public ReadOnly Property Group As OLVGroup
        Public ReadOnly Property IsExpanding As Boolean
    End Class

    ''' <summary>Colours of the column headers in their normal, hot and pressed states.</summary>
    Public Class HeaderFormatStyle
        Public Property Normal As New HeaderStateStyle
        Public Property Hot As New HeaderStateStyle
        Public Property Pressed As New HeaderStateStyle
    End Class

    Public Class HeaderStateStyle
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property FrameColor As Color
        Public Property FrameWidth As Single
    End Class

End Namespace
