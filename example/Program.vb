Module Program

	' Hosts a DataListView on a form: loads the XML file of the first argument and applies the second as RowFilter.
	Sub Main(ByVal args() As String)
		Dim form As New Form
		Dim list As New DataListView
		list.Dock = DockStyle.Fill
		form.Controls.Add(list)
		list.Load(System.IO.File.ReadAllText(args(0)))
		If args.Length > 1 Then list.RowFilter = args(1)
		Application.Run(form)
	End Sub

End Module
