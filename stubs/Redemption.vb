' A small replacement for Redemption's SafeMailItem (Redemption is a Windows-only COM library):
' it reads and writes the wrapped Outlook item directly, with only the members the program calls.
Namespace Redemption

    Public Class SafeMailItem
        Public Property Item As Outlook.MailItem

        Public ReadOnly Property SenderName As String
            Get
                Return Item.SenderName
            End Get
        End Property

        Public Property Body As String
            Get
                Return Item.Body
            End Get
            Set(ByVal value As String)
                Item.Body = value
            End Set
        End Property

        Public ReadOnly Property Attachments As Outlook.Attachments
            Get
                Return Item.Attachments
            End Get
        End Property

        Public Sub Save()
            Item.Save()
        End Sub
    End Class

End Namespace
