' Stand-in for the Windows Script Host object model (COM interop IWshRuntimeLibrary), which is not to be had here.
' A shortcut is saved in this system's form: a desktop entry.
Namespace IWshRuntimeLibrary
Public Class WshShellClass

    Public Function CreateShortcut(ByVal pathLink As String) As Object
        'A shortcut to be saved at pathLink
        Return New WshShortcut(pathLink)
    End Function

End Class

Public Interface IWshShortcut
    Property TargetPath As String
    Property WorkingDirectory As String
    Sub Save()
End Interface

Public Class WshShortcut
    Implements IWshShortcut

    Private _fullName As String

    Public Sub New(ByVal fullName As String)
        _fullName = fullName
    End Sub

    Public Property TargetPath As String Implements IWshShortcut.TargetPath
    Public Property WorkingDirectory As String Implements IWshShortcut.WorkingDirectory

    Public Sub Save() Implements IWshShortcut.Save
        'Write the shortcut file as a desktop entry
        System.IO.File.WriteAllText(_fullName, "[Desktop Entry]" & vbLf & "Type=Application" & vbLf &
            "Name=" & System.IO.Path.GetFileNameWithoutExtension(_fullName) & vbLf &
            "Exec=""" & TargetPath & """" & vbLf & "Path=" & WorkingDirectory & vbLf)
    End Sub

End Class
End Namespace
