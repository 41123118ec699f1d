' A plain stand-in for Outlook, a host program that can't run here, with only the members the
' program calls. The inbox is a folder on disk, named by OUTLOOK_INBOX (else Outlook\Inbox under
' LocalApplicationData). Each message is a subfolder holding From.txt (the sender's name),
' Body.txt (the plain-text body) and its attachments as its other files. While the Application
' lives it watches that folder: message folders moved in become the first items, newest first, and
' one NewMail for all that came since the last one is raised on the thread that created the
' Application.
Namespace Outlook

    Public Enum OlDefaultFolders
        olFolderInbox = 6
    End Enum

    Public Class Application
        Public Event NewMail()

        Private ReadOnly inbox As New MAPIFolder()
        Private ReadOnly context As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Private ReadOnly watcher As IO.FileSystemWatcher
        Private ReadOnly path As String

        Public Sub New()
            path = Environment.GetEnvironmentVariable("OUTLOOK_INBOX")
            If String.IsNullOrEmpty(path) Then path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Outlook", "Inbox")
            IO.Directory.CreateDirectory(path)
            AddNew()
            watcher = New IO.FileSystemWatcher(path)
            AddHandler watcher.Created, AddressOf Arrived
            watcher.EnableRaisingEvents = True
        End Sub

        Private Sub Arrived(ByVal sender As Object, ByVal e As IO.FileSystemEventArgs)
            context.Post(Sub(state)
                             If AddNew() Then RaiseEvent NewMail()
                         End Sub, Nothing)
        End Sub

        ' Puts the folder's messages not yet listed at the front, in the order they were last
        ' written, and tells whether there were any.
        Private Function AddNew() As Boolean
            For Each message In IO.Directory.GetDirectories(path).OrderBy(Function(d) IO.Directory.GetLastWriteTimeUtc(d))
                If Not inbox.Items.Messages.Contains(message) Then inbox.Items.Messages.Insert(0, message) : AddNew = True
            Next
        End Function

        Public ReadOnly Property Explorers As New Explorers()

        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Return New [NameSpace](inbox)
        End Function
    End Class

    Public Class Explorers
        ' The stand-in has one explorer window.
        Public ReadOnly Property Count As Integer = 1
    End Class

    Public Class [NameSpace]
        Private ReadOnly inbox As MAPIFolder

        Public Sub New(ByVal inbox As MAPIFolder)
            Me.inbox = inbox
        End Sub

        Public Function GetDefaultFolder(ByVal folder As OlDefaultFolders) As MAPIFolder
            Return inbox
        End Function
    End Class

    Public Class MAPIFolder
        Public ReadOnly Property Items As New Items()
    End Class

    Public Class Items
        ' Message folders, the most recently arrived first.
        Friend ReadOnly Messages As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return Messages.Count
            End Get
        End Property

        Public Function Item(ByVal index As Integer) As MailItem
            Return New MailItem(Messages(index - 1))
        End Function
    End Class

    Public Class MailItem
        Private ReadOnly folder As String

        Public Sub New(ByVal folder As String)
            Me.folder = folder
            SenderName = IO.File.ReadAllText(IO.Path.Combine(folder, "From.txt")).Trim()
            Body = IO.File.ReadAllText(IO.Path.Combine(folder, "Body.txt"))
            Attachments = New Attachments(Body.Length)
            ' Attachments are listed in the order of their file names.
            For Each file In IO.Directory.GetFiles(folder).OrderBy(Function(f) f)
                If Not IsOwnFile(file) Then Attachments.Add(file)
            Next
        End Sub

        Public ReadOnly Property SenderName As String
        Public Property Body As String
        Public ReadOnly Property Attachments As Attachments

        ' Writes the body back and makes the folder's attachment files match the item's.
        Public Sub Save()
            IO.File.WriteAllText(IO.Path.Combine(folder, "Body.txt"), Body)
            Dim names As New List(Of String)
            For i As Integer = 1 To Attachments.Count
                Dim target As String = IO.Path.Combine(folder, Attachments.Item(i).FileName)
                names.Add(target)
                If Attachments.Item(i).Source <> target Then IO.File.Copy(Attachments.Item(i).Source, target, True)
            Next
            For Each file In IO.Directory.GetFiles(folder)
                If Not IsOwnFile(file) AndAlso Not names.Contains(file) Then IO.File.Delete(file)
            Next
        End Sub

        Private Shared Function IsOwnFile(ByVal file As String) As Boolean
            Dim name As String = IO.Path.GetFileName(file)
            Return name = "From.txt" OrElse name = "Body.txt"
        End Function
    End Class

    Public Class Attachments
        Private ReadOnly list As New List(Of Attachment)
        ' Attachments follow the text, so each one's Position is the body's length when loaded.
        Private ReadOnly position As Integer

        Public Sub New(ByVal position As Integer)
            Me.position = position
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function Item(ByVal index As Integer) As Attachment
            Return list(index - 1)
        End Function

        Public Sub Remove(ByVal index As Integer)
            list.RemoveAt(index - 1)
        End Sub

        Public Function Add(ByVal path As String) As Attachment
            Add = New Attachment(path, position)
            list.Add(Add)
        End Function
    End Class

    Public Class Attachment
        Public Sub New(ByVal source As String, ByVal position As Integer)
            Me.Source = source
            Me.Position = position
        End Sub

        Friend ReadOnly Property Source As String
        Public ReadOnly Property Position As Integer

        Public ReadOnly Property FileName As String
            Get
                Return IO.Path.GetFileName(Source)
            End Get
        End Property

        Public Sub SaveAsFile(ByVal path As String)
            IO.File.Copy(Source, path, True)
        End Sub
    End Class

End Namespace
