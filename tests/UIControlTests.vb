Imports System.Windows.Forms

Namespace UIControl
Public Class UIControlTests

    Private Shared Function SortedColumn(ByVal order As SortOrder, ByVal ParamArray texts() As String) As String
        'Sort a list view on column 1 with the comparer and read that column back
        Dim lv As New ListView
        lv.CreateControl()
        For Each text As String In texts
            lv.Items.Add(New ListViewItem({"row", text}))
        Next
        ' Column 0 is "row" in every item, so only the texts in column 1 decide the order.
        lv.ListViewItemSorter = New ListViewItemComparer(1, order)
        lv.Sort()
        Return String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(1).Text))
    End Function

    <Fact>
    Public Sub ComparerOrdersNumbersThenDatesThenText()
        ' As plain text the order would be "10,100,9"; "9,10,100" shows the comparer compares
        ' numbers by value.
        Assert.Equal("9,10,100", SortedColumn(SortOrder.Ascending, "100", "9", "10"))
        ' As text "2 Jan 2026" would come first; the result shows these are compared as dates.
        Assert.Equal("31 Dec 2025,2 Jan 2026", SortedColumn(SortOrder.Ascending, "2 Jan 2026", "31 Dec 2025"))
        Assert.Equal("apple,pear", SortedColumn(SortOrder.Ascending, "pear", "apple"))
        ' Descending reverses the numeric order rather than the text order.
        Assert.Equal("100,10,9", SortedColumn(SortOrder.Descending, "9", "100", "10"))
    End Sub

    Private Class ClickableListView
        Inherits TListView

        ''' <summary>
        ''' WndProc is protected, so this subclass exposes it to feed a message straight in.
        ''' </summary>
        Public Sub Send(ByVal msg As Integer)
            'Hand WndProc a window message
            WndProc(Message.Create(Handle, msg, IntPtr.Zero, IntPtr.Zero))
        End Sub

        Public ReadOnly Property IsDoubleBuffered As Boolean
            Get
                Return GetStyle(ControlStyles.OptimizedDoubleBuffer)
            End Get
        End Property
    End Class

    <Fact>
    Public Sub TListViewRaisesDoubleClickOnLeftDoubleClick()
        Using lv As New ClickableListView
            Dim clicks As Integer = 0
            AddHandler lv.DoubleClick, Sub() clicks += 1
            ' The test name calls this message a left-button double-click; exactly one DoubleClick
            ' must follow from it.
            lv.Send(&H203)
            Assert.Equal(1, clicks)
            ' The list view must also have turned on optimized double buffering.
            Assert.True(lv.IsDoubleBuffered)
        End Using
    End Sub

End Class
End Namespace
