Namespace Net.Mail
Public Class TMailMessage
    Inherits System.Net.Mail.MailMessage

    ''' <summary>
    ''' Kept as free text with no parsing; an unset value reads as an empty string rather than
    ''' Nothing.
    ''' </summary>
    Private _sendTime As String = String.Empty
    Public Property SendTime() As String
        Get
            Return _sendTime
        End Get
        Set(ByVal value As String)
            _sendTime = value
        End Set
    End Property

    ''' <summary>
    ''' This string Priority hides the base MailMessage.Priority by name, so code that holds the
    ''' object as a plain MailMessage reaches the base enum property instead.
    ''' </summary>
    Private _priority As String = String.Empty
    Public Property Priority() As String
        Get
            Return _priority
        End Get
        Set(ByVal value As String)
            _priority = value
        End Set
    End Property

    ''' <summary>
    ''' This also hides the base Attachments by name; items added here live only in this VB
    ''' Collection and are not added to the base AttachmentCollection.
    ''' </summary>
    Private _collAttachments As New Collection
    Public Property Attachments() As Collection
        Get
            Return _collAttachments
        End Get
        Set(ByVal value As Collection)
            _collAttachments = value
        End Set
    End Property

    Private _receipt As Boolean
    Public Property Receipt() As Boolean
        Get
            Return _receipt
        End Get
        Set(ByVal value As Boolean)
            _receipt = value
        End Set
    End Property

    Private _receiptReceiver As System.Net.Mail.MailAddress
    Public Property ReceiptReceiver() As System.Net.Mail.MailAddress
        Get
            Return _receiptReceiver
        End Get
        Set(ByVal value As System.Net.Mail.MailAddress)
            _receiptReceiver = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False at the first rule that fails, in this order: no double quote, no "..", none of
    ''' the 26 characters in the set below (space included, after Trim), an "@" after position 1,
    ''' then a domain part with a dot, no second "@", text after its first dot, no trailing dot and
    ''' a non-empty label before its first dot.
    ''' </summary>
    Public Shared Function CheckEmailAddress(ByVal emailAddress As String) As Boolean
        On Error Resume Next
        emailAddress = emailAddress.Trim
        CheckEmailAddress = (InStr(1, emailAddress, Chr(34), vbBinaryCompare) <= 0)
        If CheckEmailAddress = False Then Exit Function
        CheckEmailAddress = (InStr(1, emailAddress, "..", vbBinaryCompare) <= 0)
        If CheckEmailAddress = False Then Exit Function
        Dim i As Integer
        Dim strTemp As String
        ' Both branches reject the same characters; they differ only in which string is scanned,
        ' the set or the address, so the loop runs over whichever is shorter.
        If Len(emailAddress) > Len("!#$%^&*()=+{}[]|\;:'/?>,< ") Then
            For i = 1 To Len("!#$%^&*()=+{}[]|\;:'/?>,< ")
                If InStr(emailAddress, Mid("!#$%^&*()=+{}[]|\;:'/?>,< ", i, 1), vbBinaryCompare) > 0 Then
                    'i,1指的是从第i个拿，拿出1个，逐个拿。
                    CheckEmailAddress = False
                    Exit Function
                End If
            Next i
        Else
            For i = 1 To Len(emailAddress)
                If InStr("!#$%^&*()=+{}[]|\;:'/?>,< ", Mid(emailAddress, i, 1), vbBinaryCompare) > 0 Then
                    CheckEmailAddress = False
                    Exit Function
                End If
            Next i
        End If        '代码意思看电子邮箱里面有没有特殊英语字符集，有了返回假。
        If InStr(1, emailAddress, "@", vbBinaryCompare) > 1 Then  '这一段代码的意思就是@的位置要在第2  ，或者以上
            CheckEmailAddress = Len(Left(emailAddress, InStr(1, emailAddress, "@", vbBinaryCompare) - 1)) > 0 '从第一开始拿出来，拿出到@位置之前的全部内容
        Else
            CheckEmailAddress = False
        End If
        If CheckEmailAddress = False Then Exit Function
        emailAddress = Right(emailAddress, Len(emailAddress) - InStr(1, emailAddress, "@", vbBinaryCompare))
        '@后面也要收拾（干掉一部分）
        If InStr(1, emailAddress, ".", vbBinaryCompare) < 1 Then
            CheckEmailAddress = False
        Else
            CheckEmailAddress = (InStr(1, emailAddress, "@", vbBinaryCompare) <= 0)
            If CheckEmailAddress = False Then Exit Function
            ' strTemp is everything after the domain's first dot, "example.org" in the example;
            ' the following check also fails "b.c." because its last dot is its final character.
            strTemp = Right(emailAddress, Len(emailAddress) - InStr(1, emailAddress, ".", vbBinaryCompare))
            CheckEmailAddress = (Len(strTemp) > 0) And (InStrRev(emailAddress, ".", -1, vbBinaryCompare) < Len(emailAddress))
            If CheckEmailAddress = False Then Exit Function
            ' Cuts the domain back to the label before its first dot, "mail" in the example; a
            ' domain such as ".com" leaves an empty string, which the final check rejects.
            emailAddress = Left(emailAddress, Len(emailAddress) - Len(strTemp) - 1)
            Do While InStr(1, emailAddress, ".", vbBinaryCompare) > 1
                If Len(emailAddress) >= InStr(1, emailAddress, ".", vbBinaryCompare) Then
                    emailAddress = Left(emailAddress, Len(emailAddress) - (InStr(1, emailAddress, ".", vbBinaryCompare) - 1))
                Else
                    CheckEmailAddress = False
                    Exit Function
                End If
            Loop
            If emailAddress = "." Or Len(emailAddress) = 0 Then CheckEmailAddress = False
        End If
    End Function

End Class
End Namespace
