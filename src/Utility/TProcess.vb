Imports System.Diagnostics
Imports System.Windows.Forms

Namespace Utility
Public Class TProcess
    Inherits Process
    ''' <summary>
    '''Kill a program
    ''' </summary>
    ''' <param name="method">N Process name, T Window name</param>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Public Shared Sub KillProcess(ByVal method As String, ByVal str As String)
        'Process name, the Window Name
        On Error Resume Next
        If Len(str.Trim) = 0 Then Exit Sub
        Dim p As Process
        For Each p In Process.GetProcesses
            If str = p.MainWindowTitle And method = "T" Then p.Kill() : Exit Sub
            If str.ToLower = p.ProcessName.ToLower And method = "N" Then p.Kill() : Exit Sub
        Next
    End Sub

End Class
End Namespace
