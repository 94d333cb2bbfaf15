Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace Utility
Public Class TFile

    ''' <summary>
    ''' SHGFI_USEFILEATTRIBUTES lets the shell choose the icon from the name and the normal-file
    ''' attribute alone, so the path need not exist; the icon is cloned into a managed copy before
    ''' DestroyIcon frees the native handle, since otherwise the returned Icon would refer to a
    ''' destroyed handle.
    ''' </summary>
    Public Shared Function GetSmallIcon(ByVal file As String) As Icon
        On Error Resume Next
        Dim fi As New SHFILEINFO
        ' Pre-sized to the SizeConst lengths of the structure's fixed buffers.
        fi.szDisplayName = New String(ControlChars.NullChar, 260)
        fi.szTypeName = New String(ControlChars.NullChar, 80)
        SHGetFileInfo(file, FILE_ATTRIBUTE_NORMAL, fi, Marshal.SizeOf(fi), SHGFI_USEFILEATTRIBUTES Or SHGFI_ICON Or SHGFI_SMALLICON)
        GetSmallIcon = CType(Icon.FromHandle(fi.hIcon).Clone(), Icon)
        DestroyIcon(fi.hIcon)
    End Function

    ''' <summary>
    ''' Opens the path with its associated program; if that throws, the Open With dialog is shown
    ''' through rundll32, with any double quotes removed from the path before it is wrapped in
    ''' quotes so spaces survive. focus affects only that fallback.
    ''' </summary>
    Public Shared Sub ExecFileFolder(ByVal ff As String, ByVal focus As AppWinStyle)
        Try
            System.Diagnostics.Process.Start(ff)
        Catch
            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & """" & Replace(ff, """", "") & """", focus)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the overload above, with the fallback window shown normally and focused.
    ''' </summary>
    Public Shared Sub ExecFileFolder(ByVal ff As String)
        Try
            System.Diagnostics.Process.Start(ff)
        Catch ex As Exception
            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & """" & Replace(ff, """", "") & """", AppWinStyle.NormalFocus)
        End Try
    End Sub

    ''' <summary>
    ''' shortcutName is the path of the shortcut file to write; nothing is written to disk until
    ''' Save.
    ''' </summary>
    Public Shared Sub CreateShortcut(ByVal shortcutName As String, ByVal target As String, ByVal startPath As String)
        'IWshRuntimeLibrary
        Dim shell As New IWshRuntimeLibrary.WshShellClass()
        Dim shortcut As IWshRuntimeLibrary.IWshShortcut = CType(shell.CreateShortcut(shortcutName), IWshRuntimeLibrary.IWshShortcut)

        shortcut.TargetPath = target
        shortcut.WorkingDirectory = startPath
        shortcut.Save()

    End Sub

    ''' <summary>
    ''' The buffer starts as 65535 spaces and the API writes the value plus a terminating null into
    ''' it; Trim drops the unused padding and Left removes the last character, expected to be that
    ''' null, so "abc" comes back as "abc" and a missing key, given the empty default, as an empty
    ''' string. Leading or trailing spaces in the stored value are lost as well.
    ''' </summary>
    Public Shared Function ReadIni(ByVal fileName As String, ByVal segment As String, ByVal keyName As String) As String
        On Error Resume Next
        Dim strData As String
        strData = Space(65535)
        Dim DefaultValue As String
        DefaultValue = ""
        GetPrivateProfileString(segment, keyName, DefaultValue, strData, 65535, fileName)
        Return Left(strData.Trim, strData.Trim.Length - 1)
    End Function

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
       ByVal lpApplicationName As String, _
       ByVal lpKeyName As String, _
       ByVal lpDefault As String, _
       ByVal lpReturnedString As String, _
       ByVal nSize As Int32, _
       ByVal lpFileName As String) As Int32

    Const SHGFI_ICON = &H100
    Const SHGFI_SMALLICON = &H1
    Const SHGFI_USEFILEATTRIBUTES = &H10
    Const FILE_ATTRIBUTE_NORMAL = &H80
    Const SW_SHOWMINNOACTIVE = 7
    Private Declare Function ShellExecuteEx Lib "shell32.dll" (ByRef lpShellInfo As SHELLEXECUTEINFO) As Integer
    ' CONSTANTS
    Const SEE_MASK_INVOKEIDLIST = &HC
    Const SEE_MASK_NOCLOSEPROCESS = &H40
    Const SEE_MASK_FLAG_NO_UI = &H400

    Private Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As IntPtr
        Public lpVerb As String
        Public lpFile As String
        Public lpParameters As String
        Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Integer
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfo" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' Field order and the fixed buffer sizes must match the native layout that SHGetFileInfo
    ''' fills.
    ''' </summary>
    Private Structure SHFILEINFO
        Dim hIcon As IntPtr
        Dim iIcon As Integer
        Dim dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Dim szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Dim szTypeName As String
    End Structure

End Class
End Namespace
