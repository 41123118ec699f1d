' Drives Form1 as the program builds it, with the config folder (XDG_DATA_HOME) and the
' stand-in's inbox (OUTLOOK_INBOX) in a temporary folder. Form1 shares Module1's fields, so the
' tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own random folder, and
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly temp As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Private ReadOnly config As String = IO.Path.Combine(temp, "data", "OAM", "config_ibx.oam")
    Private ReadOnly docs As String = IO.Path.Combine(temp, "docs")
    Private form As Outlook1.Form1
    Private arrived As Boolean

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(temp, "data"))
        Environment.SetEnvironmentVariable("OUTLOOK_INBOX", IO.Path.Combine(temp, "inbox"))
        ' Application.Run installs this context in the program, and Outlook events arrive through it.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        IO.Directory.Delete(temp, True)
    End Sub

    Private Sub LoadForm()
        ' Building a new form makes it read the config file again, which
        ' LoadReadsSavedSettingsAndFallsBackToDefaults needs.
        If form IsNot Nothing Then form.Dispose()
        form = New Outlook1.Form1()
        form.Show()
        ' Added after Form1's own handler, so it runs once that handler is done.
        AddHandler form.objOL.NewMail, Sub() arrived = True
    End Sub

    Private Sub ApplyFolder()
        form.chkEnableRecv.Checked = True
        form.txtOAMFolder.Text = docs
        form.btnApply.PerformClick()
    End Sub

    ' Makes message folders outside the inbox, moves them all in and pumps events until NewMail is
    ' handled. Returns the last message's folder in the inbox.
    Private Function Deliver(ByVal names() As String, ByVal ParamArray attachments() As String) As String
        Dim target As String = Nothing
        ' Reset so a NewMail from an earlier delivery cannot end the wait below.
        arrived = False
        For Each name In names
            Dim message As String = IO.Path.Combine(temp, name)
            IO.Directory.CreateDirectory(message)
            ' The sender name becomes the folder under docs\InBox where the tests look for moved
            ' attachments.
            IO.File.WriteAllText(IO.Path.Combine(message, "From.txt"), "Alice Smith")
            IO.File.WriteAllText(IO.Path.Combine(message, "Body.txt"), "Hello")
            For Each attachment In attachments
                ' Each attachment's content is its own name.
                IO.File.WriteAllText(IO.Path.Combine(message, attachment), attachment)
            Next
            target = IO.Path.Combine(temp, "inbox", name)
            ' The folder is filled before the move, so the watcher's Created event never finds a
            ' message without From.txt or Body.txt. With two moves, the first posted AddNew can
            ' list both messages, and the later one then finds nothing new and raises no NewMail.
            IO.Directory.Move(message, target)
        Next
        Dim deadline As Date = Now.AddSeconds(10)
        While Not arrived AndAlso Now < deadline
            ' The watcher raises events on another thread, and its callback is posted to this
            ' thread's WindowsForms context, so it runs only while messages are pumped here.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(arrived)
        Return target
    End Function

    Private Shared Function FileNames(ByVal folder As String) As String()
        ' An ordinal sort puts capitals first, e.g. Body.txt, From.txt, a.txt.
        Return IO.Directory.GetFiles(folder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsDefaultsAndTrayMenu()
        LoadForm()
        Assert.True(IO.Directory.Exists(IO.Path.GetDirectoryName(config)))
        Assert.False(form.chkEnableRecv.Checked)
        Assert.False(form.txtOAMFolder.Enabled)
        Assert.False(form.btnFolderFind.Enabled)
        Assert.False(form.btnApply.Enabled)
        Assert.Equal({"&Open", "&Hide", "-", "&Exit"}, form.ContextMenu1.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
    End Sub

    <Fact>
    Public Sub EnableBoxTogglesFolderControls()
        LoadForm()
        form.chkEnableRecv.Checked = True
        Assert.True(form.txtOAMFolder.Enabled AndAlso form.btnFolderFind.Enabled)
        form.chkEnableRecv.Checked = False
        Assert.False(form.txtOAMFolder.Enabled OrElse form.btnFolderFind.Enabled)
        ' Apply turns on after any change to the box, even when it ends up unchecked.
        Assert.True(form.btnApply.Enabled)
    End Sub

    <Fact>
    Public Sub TypingAFolderEnablesApply()
        LoadForm()
        form.txtOAMFolder.Text = docs
        Assert.True(form.btnApply.Enabled)
    End Sub

    <Fact>
    Public Sub ApplySavesConfigAndCreatesInBox()
        LoadForm()
        ApplyFolder()
        ' The config's first line holds the box state and the second holds the folder.
        Assert.Equal({"True", docs}, IO.File.ReadAllLines(config).Take(2))
        Assert.True(IO.Directory.Exists(IO.Path.Combine(docs, "InBox")))
        Assert.False(form.btnApply.Enabled)
    End Sub

    <Fact>
    Public Sub LoadReadsSavedSettingsAndFallsBackToDefaults()
        LoadForm()
        ApplyFolder()
        LoadForm()
        Assert.True(form.chkEnableRecv.Checked)
        Assert.Equal(docs, form.txtOAMFolder.Text)
        Assert.Equal(docs & "\InBox", Outlook1.oamFolderRecv)
        Assert.False(form.btnApply.Enabled)

        ' One config is missing its folder line, and the other has a first line that is not a
        ' Boolean; both must give the defaults.
        For Each broken In {"True" & vbCrLf, "yes" & vbCrLf & docs & vbCrLf}
            IO.File.WriteAllText(config, broken)
            LoadForm()
            Assert.False(form.chkEnableRecv.Checked)
            Assert.Equal("", form.txtOAMFolder.Text)
        Next
    End Sub

    <Fact>
    Public Sub HideAndTrayMenuHideAndShowTheWindow()
        LoadForm()
        form.Button1.PerformClick()
        Assert.False(form.Visible)
        form.ContextMenu1.MenuItems(0).PerformClick()
        Assert.True(form.Visible)
        form.ContextMenu1.MenuItems(1).PerformClick()
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub NewMailMovesAttachmentsAndLinksThem()
        LoadForm()
        ApplyFolder()
        Dim message As String = Deliver({"m1"}, "a.txt", "b.pdf")
        Dim sender As String = docs & "\InBox\Alice Smith"
        Assert.Equal({"a.txt", "b.pdf"}, FileNames(IO.Path.Combine(docs, "InBox", "Alice Smith")))
        ' The original text is kept, and each attachment adds a line with a file link to its new
        ' place; the links are separated by a blank line.
        Dim body As String = "Hello" & vbCrLf & " <file://" & sender & "\a.txt> " & vbCrLf & vbCrLf & " <file://" & sender & "\b.pdf> " & vbCrLf
        Assert.Equal(body, IO.File.ReadAllText(IO.Path.Combine(message, "Body.txt")))
        ' After handling, the attachments are gone from the message and OAM_Summary.txt has been
        ' added.
        Assert.Equal({"Body.txt", "From.txt", "OAM_Summary.txt"}, FileNames(message))
        Assert.Contains("a.txt" & vbCrLf & "b.pdf" & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(message, "OAM_Summary.txt")))

        ' Two messages that come with one NewMail are both handled, and m1 is not handled again.
        Deliver({"m2", "m3"}, "c.txt")
        For Each name In {"m2", "m3"}
            Assert.Equal({"Body.txt", "From.txt", "OAM_Summary.txt"}, FileNames(IO.Path.Combine(temp, "inbox", name)))
        Next
        ' If m1's body is unchanged, m1 was not handled a second time.
        Assert.Equal(body, IO.File.ReadAllText(IO.Path.Combine(message, "Body.txt")))
    End Sub

    <Fact>
    Public Sub NewMailLeavesMessageWhenOffOrWithoutAttachments()
        LoadForm()
        ' Receiving is still off, so the message must be left exactly as delivered.
        Dim message As String = Deliver({"off"}, "a.txt")
        Assert.Equal({"Body.txt", "From.txt", "a.txt"}, FileNames(message))
        Assert.Equal("Hello", IO.File.ReadAllText(IO.Path.Combine(message, "Body.txt")))

        ApplyFolder()
        message = Deliver({"plain"})
        Assert.Equal({"Body.txt", "From.txt"}, FileNames(message))
        Assert.Equal("Hello", IO.File.ReadAllText(IO.Path.Combine(message, "Body.txt")))
        ' A message without attachments creates no sender folder.
        Assert.False(IO.Directory.Exists(IO.Path.Combine(docs, "InBox", "Alice Smith")))
    End Sub

End Class
