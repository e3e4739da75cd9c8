' Shows the first table of an XML document as rows in a details-view ListView. Load parses the
' XML, wraps that table in a DataView with the current row filter and rebuilds the columns, then
' FillTable copies the view's rows into items. Setting RowFilter or clicking a column header
' changes the same view and refills the list.
Imports System.IO
Imports System.Xml

Public Class DataListView

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		SetupControl()
	End Sub

#Region "Class variables"
	Private m_data As DataTable = Nothing
	Private m_viewOfData As DataView = Nothing
	''' <summary>
	''' -1 means the next header click on any column sorts ascending.
	''' </summary>
	Private m_columnSorted As Integer = -1
	''' <summary>
	''' Kept apart from the view so a filter set before Load is applied when Load creates the view.
	''' </summary>
	Private m_rowFilter As String = ""
#End Region

#Region "Properities"
	Public Property RowFilter() As String
		Get
			Return Me.m_rowFilter
		End Get
		Set(ByVal Value As String)
			Me.m_rowFilter = Value
			If Me.m_viewOfData IsNot Nothing Then
				Me.m_viewOfData.RowFilter = Me.m_rowFilter
			End If
			Me.FillTable()
		End Set
	End Property
#End Region

#Region "Public Methods"
	Public Sub Load(ByVal xmldata As String)
		Dim ds As DataSet = New DataSet
		Dim Ctr As Integer

		Dim settings As XmlReaderSettings = New XmlReaderSettings
		settings.DtdProcessing = DtdProcessing.Ignore
		' With DTDs ignored and no resolver, DTD references and external entities are not fetched.
		settings.XmlResolver = Nothing
		Dim reader As StringReader = New StringReader(xmldata)
		Using safeReader As XmlReader = XmlReader.Create(reader, settings)
			ds.ReadXml(safeReader)
		End Using
		reader.Close()

		' Only the first table is shown; XML that yields no table makes this throw.
		Me.m_data = ds.Tables(0)
		Me.m_viewOfData = New DataView(Me.m_data)
		Me.m_viewOfData.RowFilter = Me.m_rowFilter
		' A new load starts unsorted, so the first click always sorts ascending.
		Me.m_columnSorted = -1

		'Define columns
		Me.Columns.Clear()
		Dim Wid As Integer
		For Ctr = 0 To Me.m_data.Columns.Count - 1
			Wid = 130
			Me.Columns.Add(Me.m_data.Columns(Ctr).ColumnName, Wid, HorizontalAlignment.Left)
		Next

		Me.FillTable()
	End Sub
#End Region

#Region "Private Methods"
	Protected Sub SetupControl()
		Me.View = View.Details
		Me.Font = New Font("Verdana", 8)
		Me.FullRowSelect = True
		Me.BackColor = Color.Aqua

		'What to do when a column head is clicked
		AddHandler Me.ColumnClick, AddressOf Me.SortData
	End Sub

	Private Sub SortData(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
		PrepareSortedDataView(e.Column)
		Me.FillTable()
	End Sub

	Private Sub PrepareSortedDataView(ByVal colPos As Integer)
		Me.m_viewOfData.Sort = Me.m_data.Columns(colPos).ColumnName

		' A second click on the sorted column sorts descending and stores -1, so the next click
		' sorts ascending.
		If Me.m_columnSorted = colPos Then
			Me.m_viewOfData.Sort = Me.m_viewOfData.Sort & " DESC"
			Me.m_columnSorted = -1
		Else
			Me.m_columnSorted = colPos
		End If
	End Sub

	Private Sub FillTable()
		' Any error, including filling before Load, is discarded and leaves the items added so
		' far.
		Try
			Dim Rno As Integer
			Dim Cno As Integer
			Dim val As String
			Dim lvi As ListViewItem = Nothing
			Me.Items.Clear()
			For Rno = 0 To Me.m_viewOfData.Count - 1
				For Cno = 0 To Me.m_viewOfData.Table.Columns.Count - 1
					val = Me.m_viewOfData.Item(Rno).Item(Cno).ToString
					If Cno = 0 Then
						' Column 0 becomes the item text, and each later column adds a subitem to
						' that same item.
						lvi = Me.Items.Add(val)
					Else
						lvi.SubItems.Add(val)
					End If
				Next
			Next
		Catch
		End Try
	End Sub
#End Region

End Class
