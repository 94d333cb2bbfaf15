Namespace Net.Mail
Public Class TMailAddressCollection
    Inherits System.Net.Mail.MailAddressCollection

    Public Function Contains(ByVal ma As System.Net.Mail.MailAddress) As Boolean
        'Determine if a mail address is already in the collection
        On Error Resume Next
        Dim bContain As Boolean = False
        Dim tempMA As System.Net.Mail.MailAddress
        For Each tempMA In Me
            If tempMA.Address.ToLower = ma.Address.ToLower Then
                bContain = True
                Exit For
            End If
        Next

        Return bContain
    End Function

End Class
End Namespace
