Namespace Net.Mail
Public Class MailTests

    <Fact>
    Public Sub CheckEmailAddressTakesGoodFormsAndRefusesBadOnes()
        ' The second address shows that surrounding spaces are accepted.
        For Each good As String In {"user@example.com", " first.last@mail.example.org "}
            Assert.True(TMailMessage.CheckEmailAddress(good), good)
        Next
        ' Refused forms include a quote, a doubled dot, a space, a plus tag, a missing local part,
        ' a missing @, a missing top-level part, a second @ and a trailing dot.
        For Each bad As String In {"us""er@example.com", "user..x@example.com", "a b@x.com", "a.very.long.user.name+tag@example.com",
                                   "@example.com", "userexample.com", "user@example", "user@ex@ample.com", "user@example."}
            Assert.False(TMailMessage.CheckEmailAddress(bad), bad)
        Next
    End Sub

    <Fact>
    Public Sub ContainsIgnoresCase()
        Dim addresses As New TMailAddressCollection
        addresses.Add(New System.Net.Mail.MailAddress("Ann@Example.com"))
        ' A match must ignore case in both the user and the host part.
        Assert.True(addresses.Contains(New System.Net.Mail.MailAddress("ann@example.COM")))
        Assert.False(addresses.Contains(New System.Net.Mail.MailAddress("bob@example.com")))
    End Sub

End Class
End Namespace
