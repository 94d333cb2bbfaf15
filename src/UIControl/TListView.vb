Imports System.Windows.Forms

Namespace UIControl
Public Class TListView
    Inherits ListView

    Private Const WM_LBUTTONDBLCLK As Int32 = &H203
    Private Const WM_LBUTTONDOWN As Int32 = &H201
    Private Const WM_LBUTTONUP As Int32 = &H202
    ''' <summary>
    ''' A left double-click raises DoubleClick directly and returns without calling the base
    ''' WndProc, so ListView's own handling of that message never runs; all other messages pass
    ''' through.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        On Error Resume Next
        Select Case m.Msg
            Case WM_LBUTTONDBLCLK
                OnDoubleClick(EventArgs.Empty)
                Exit Sub
        End Select
        MyBase.WndProc(m)
    End Sub

    Sub New()
        ' Double buffering makes redraws paint off-screen first, which reduces flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.OptimizedDoubleBuffer, True)
        UpdateStyles()

    End Sub

End Class
End Namespace
