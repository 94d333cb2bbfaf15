Namespace Net.Mail
''' <summary>
''' Backed by Byte, so any value added here must stay within 0 to 255.
''' </summary>
Public Enum SecureProtocol As Byte
    None = 0
    [SSL] = 1
    [TLS] = 2
End Enum
End Namespace
