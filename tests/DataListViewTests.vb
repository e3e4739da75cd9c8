Imports Xunit

Public Class DataListViewTests

	Private Const People As String = "<people><person><name>Carol</name><city>Oslo</city><age>41</age></person>" &
		"<person><name>Alice</name><city>Lyon</city><age>25</age></person>" &
		"<person><name>Bob</name><city>Porto</city><age>33</age></person></people>"

	''' <summary>
	''' Exposes the protected OnColumnClick so tests can simulate a header click without a visible
	''' form.
	''' </summary>
	Private Class HeaderClickList
		Inherits DataListView

		Public Sub ClickHeader(ByVal column As Integer)
			Me.OnColumnClick(New ColumnClickEventArgs(column))
		End Sub
	End Class

	Private Shared Function Names(ByVal list As DataListView) As String
		' Joins the first-column text of the items in display order, such as "Carol,Alice,Bob".
		Return String.Join(",", list.Items.Cast(Of ListViewItem).Select(Function(item) item.Text))
	End Function

	<Fact>
	Public Sub LoadListsFieldsAsColumnsAndRecordsAsItems()
		Dim list As New DataListView
		list.Load(People)
		Assert.Equal({"name", "city", "age"}, list.Columns.Cast(Of ColumnHeader).Select(Function(column) column.Text))
		Assert.Equal("Carol,Alice,Bob", Names(list))
		Assert.Equal({"Carol", "Oslo", "41"}, list.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(subItem) subItem.Text))

		' A root with no record elements is expected to throw rather than yield an empty list.
		Assert.Throws(Of IndexOutOfRangeException)(Sub() list.Load("<empty/>"))
	End Sub

	<Fact>
	Public Sub HeaderClicksSortAscendingThenDescending()
		Dim list As New HeaderClickList
		list.Load(People)
		list.ClickHeader(0)
		Assert.Equal("Alice,Bob,Carol", Names(list))
		' A second click on the same column reverses the order.
		list.ClickHeader(0)
		Assert.Equal("Carol,Bob,Alice", Names(list))
		' A different column starts ascending again: cities Lyon, Oslo, Porto give Alice, Carol,
		' Bob.
		list.ClickHeader(1)
		Assert.Equal("Alice,Carol,Bob", Names(list))
		' After reloading, the first click on a column must still sort ascending.
		list.Load(People)
		list.ClickHeader(1)
		Assert.Equal("Alice,Carol,Bob", Names(list))
	End Sub

	<Fact>
	Public Sub RowFilterListsOnlyMatchingRecords()
		Dim list As New DataListView
		list.Load(People)
		list.RowFilter = "age > 30"
		Assert.Equal("Carol,Bob", Names(list))
		' An empty filter restores every record in load order.
		list.RowFilter = ""
		Assert.Equal("Carol,Alice,Bob", Names(list))

		' A filter set before Load must still apply to the loaded records.
		Dim filteredFirst As New DataListView
		filteredFirst.RowFilter = "age > 30"
		filteredFirst.Load(People)
		Assert.Equal("Carol,Bob", Names(filteredFirst))
	End Sub

End Class
