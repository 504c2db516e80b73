Imports AlteRix
Imports BrightIdeasSoftware

Public Class ObjectListViewTests

    ' The installed-programs search box: the program puts a ListViewAppSearchFilter on the list,
    ' which hides the apps whose name and publisher do not hold the text, and clears it again.
    <Fact>
    Public Sub AppSearchFilterHidesNonMatchingAppsAndClearingShowsThemAgain()
        Dim list As New ObjectListView()
        list.AllColumns.Add(New OLVColumn("Name", "Name"))
        list.AllColumns.Add(New OLVColumn("Publisher", "Publisher"))
        list.RebuildColumns()
        Dim editor As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Uninstall\Editor", "Editor", "Alpha Editor", "C:\Alpha") With {.Publisher = "Alpha Soft"}
        Dim game As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Uninstall\Game", "Game", "Beta Game", "C:\Beta") With {.Publisher = "Gamma Ltd"}
        list.SetObjects(New List(Of SmartyApp) From {editor, game})

        ' Matched on the publisher, whatever the case.
        list.ModelFilter = New ListViewAppSearchFilter("gamma", False, False, Nothing)
        Dim shown = list.Items.Cast(Of System.Windows.Forms.ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToList()
        Assert.Equal({"Beta Game|Gamma Ltd"}, shown)

        list.ModelFilter = Nothing
        Assert.Equal(2, list.Items.Count)
    End Sub

End Class
