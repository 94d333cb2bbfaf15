' Stand-in for WMI (System.Management), whose Mono build throws NotImplementedException.
' It answers Win32_NetworkAdapter from this machine's network interfaces; any other class is not supported.
Namespace System.Management
Public Class ManagementObjectSearcher
    Private _query As String

    ''' <summary>
    ''' The scope argument is ignored here, unlike System.Management, where it names the WMI
    ''' namespace the query runs in.
    ''' </summary>
    Public Sub New(ByVal scope As String, ByVal queryString As String)
        _query = queryString
    End Sub

    Public Function [Get]() As List(Of ManagementObject)
        'The objects that the query selects
        Dim className As String = _query.Substring(_query.ToUpper.LastIndexOf(" FROM ") + 6).Trim
        If Not String.Equals(className, "Win32_NetworkAdapter", StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("WMI class not supported: " & className)
        End If
        Dim adapters As New List(Of ManagementObject)
        For Each nic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim bytes() As Byte = nic.GetPhysicalAddress().GetAddressBytes()
            Dim adapter As New ManagementObject
            adapter._properties("MACAddress") = If(bytes.Length = 0, Nothing, String.Join(":", bytes.Select(Function(b) b.ToString("X2"))))
            adapters.Add(adapter)
        Next
        Return adapters
    End Function

End Class

Public Class ManagementObject
    Friend _properties As New Dictionary(Of String, Object)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Return _properties(propertyName)
        End Get
    End Property

End Class
End Namespace
