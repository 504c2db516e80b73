Imports AlteRix

Public Class ResourcesTests

    ' The analysis window's "Add to Exclude list" dialog: its designer reads texts and layout
    ' through ComponentResourceManager.ApplyResources from the form's own .resx.
    <Fact>
    Public Sub ExcludeListDialogTakesItsTextsAndLayoutFromItsResources()
        Using form As New FrmAddToExcludeList()
            Assert.Equal("Path or registry entry to add:", form._lblEdit_1.Text)
            Assert.Equal("Add", form.buttonAdd.Text)
            Assert.Equal("Cancel", form.buttonCancel.Text)
            ' The buttons lie inside the dialog, below the text box.
            Assert.False(form.buttonAdd.Size.IsEmpty)
            Assert.True(form.ClientRectangle.Contains(form.buttonCancel.Bounds))
            Assert.True(form.buttonAdd.Top > form.txtName.Bottom)
        End Using
    End Sub

    ' The installed-programs list shows a missing value (publisher, version ...) as the
    ' n_a string resource.
    <Fact>
    Public Sub ListShowsAMissingValueWithTheNotAvailableText()
        Assert.Equal("n/a", ListViewFormatters.FormatString(Nothing))
        Assert.Equal("n/a", ListViewFormatters.FormatString(""))
        Assert.Equal("Alpha Soft", ListViewFormatters.FormatString("Alpha Soft"))
    End Sub

End Class
