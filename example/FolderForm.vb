Namespace Example
Public Class FolderForm
    Inherits Form

    Private _list As New UIControl.TListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Private _folder As String
    Private _sortColumn As Integer = -1
    Private _sortOrder As SortOrder = SortOrder.Ascending

    Public Sub New(ByVal folder As String)
        'List the files of the folder with their size and modified date
        _folder = folder
        Text = folder
        Width = 600
        Height = 400
        _list.Columns.Add("Name", 300)
        _list.Columns.Add("Size", 100)
        _list.Columns.Add("Modified", 160)
        For Each file As IO.FileInfo In New IO.DirectoryInfo(folder).GetFiles()
            _list.Items.Add(New ListViewItem({file.Name, file.Length.ToString, file.LastWriteTime.ToString}))
        Next
        AddHandler _list.ColumnClick, AddressOf SortByColumn
        AddHandler _list.DoubleClick, AddressOf OpenFile
        Controls.Add(_list)
    End Sub

    Private Sub SortByColumn(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        'Sort by the clicked column, reversed on a second click of it
        _sortOrder = If(e.Column = _sortColumn AndAlso _sortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
        _sortColumn = e.Column
        _list.ListViewItemSorter = New UIControl.ListViewItemComparer(e.Column, _sortOrder)
        _list.Sort()
    End Sub

    Private Sub OpenFile(ByVal sender As Object, ByVal e As EventArgs)
        'Open the double-clicked file
        If _list.SelectedItems.Count > 0 Then Utility.TFile.ExecFileFolder(IO.Path.Combine(_folder, _list.SelectedItems(0).Text))
    End Sub

    <STAThread>
    Public Shared Sub Main(ByVal args() As String)
        'Show the folder named on the command line, else the last one shown, else the current folder
        Dim store As New Db.SQLiteService(IO.Path.Combine(Application.StartupPath, "settings.db"))
        store.Modify(IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "schema.sql")))
        Dim settings As New Utility.OV(store)
        Dim folder As String = If(args.Length > 0, IO.Path.GetFullPath(args(0)), settings.GetAppSetting("folder"))
        If folder = "" Then folder = Environment.CurrentDirectory
        settings.SetAppSetting("folder", folder)
        Application.Run(New FolderForm(folder))
    End Sub

End Class
End Namespace
