Imports System.Management
Imports System.Net
Imports System.Text

Namespace Utility
Public Class General

    ''' <summary>
    ''' Joins each non-blank MACAddress reported by WMI with "|" separators and a closing "|", e.g.
    ''' two adapters give "|A|B|" and none gives "|"; a WMI failure is swallowed and whatever was
    ''' collected up to that point is returned.
    ''' </summary>
    Public Shared Function GetMACs() As String
        'Determine the computer's MAC addresses
        Dim machineID As String = String.Empty
        Try
            Dim WMI As ManagementObjectSearcher = New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_NetworkAdapter")
            For Each WMIobject As ManagementObject In WMI.Get
                If Not WMIobject.Item("MACAddress") Is Nothing Then
                    If WMIobject.Item("MACAddress").ToString.Trim.Length > 0 Then
                        machineID &= "|" + WMIobject.Item("MACAddress").ToString.Trim
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return machineID & "|"
    End Function

    ''' <summary>
    ''' True when target equals any of the given strings under the = operator, so matching follows
    ''' the project's Option Compare setting; an empty list gives False.
    ''' </summary>
    Public Shared Function InStrings(ByVal target As String, ByVal ParamArray strings() As String) As Boolean
        Dim s As String
        For Each s In strings
            If target = s Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' A blank or whitespace key returns False without any request; otherwise the reply is split on
    ''' "|!" and needs at least five fields, read as company, user, license type, an upgrade number
    ''' and the maximum version. The ByRef outputs are written only on success.
    ''' </summary>
    Public Shared Function VerifyKey(ByVal key As String, ByVal prod As String, ByRef compName As String, ByRef userName As String, ByRef licenseType As String, ByRef canUpgrade As Boolean, ByRef maxVer As String) As Boolean
        'Verify key
        Dim wc As WebClient = New WebClient()
        wc.Encoding = Encoding.UTF8

        If key.Trim.Length >= 1 Then
            Dim sVK() As String
            Try
                sVK = Split(wc.DownloadString("http://www.license-server.example/verifykey.php?key=" & key & "&prod=" & prod), "|!")
                If sVK.Length < 5 Then Return False
            Catch ex As Exception
                Return False
            End Try
            userName = sVK(1)
            compName = sVK(0)
            licenseType = sVK(2)
            ' An upgrade number of zero or more counts as able to upgrade; -1 or lower does not.
            canUpgrade = CType(sVK(3), Integer) > -1
            maxVer = sVK(4)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same flow against the second endpoint, needing six fields in the order company, user,
    ''' license type, expiry, spent and email.
    ''' </summary>
    Public Shared Function VerifyKey(ByVal key As String, ByVal prod As String, ByRef compName As String, ByRef userName As String, ByRef email As String, ByRef licenseType As String, ByRef expireDate As String, ByRef spent As String) As Boolean
        'Verify key
        Dim wc As WebClient = New WebClient()
        wc.Encoding = Encoding.UTF8

        If key.Trim.Length >= 1 Then
            Dim sVK() As String
            Try
                sVK = Split(wc.DownloadString("http://www.license-server.example/verifykey2.php?key=" & key & "&prod=" & prod), "|!")
                If sVK.Length < 6 Then Return False
            Catch ex As Exception
                Return False
            End Try
            userName = sVK(1)
            compName = sVK(0)
            licenseType = sVK(2)
            expireDate = sVK(3)
            spent = sVK(4)
            email = sVK(5)

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds the result one character at a time, each taken from source at a 1-based index between
    ''' 1 and source.Length, so characters can repeat; with source "ABC", Int(Rnd()*3)+1 is 1, 2 or
    ''' 3. Randomize reseeds from the system timer on every call.
    ''' </summary>
    Public Shared Function GetRndString(ByVal source As String, ByVal length As Integer) As String
        If length <= 0 Then Return ""
        Dim code As String = String.Empty
        Randomize()
        For i As Integer = 1 To length
            code &= Mid(source, Int(Rnd() * source.Length) + 1, 1)
        Next
        Return code
    End Function

End Class
End Namespace
