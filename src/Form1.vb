' Runs the tray window that edits the inbox settings and processes inbox mail. On load it creates
' the Outlook application object and the per-user config folder. It then reads the config file
' into the module-level INBOX and oamFolder values, shows them in the controls and builds the tray
' menu. Apply writes those values back and creates the receive folder, and objOL_NewMail reads
' them to decide whether to run and where to save. All file access here uses VB file number 1, so
' each FileOpen is closed before the next one opens.
Public Class Form1

    Public WithEvents objOL As Outlook.Application
    ' The number of inbox items after the last NewMail, so that the next one handles only newer mail.
    Private inboxCount As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the appication object
        objOL = New Outlook.Application
        inboxCount = objOL.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Count

        'initialize the configuration directory
        userAppFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\OAM"
        ' LoadParameters and Apply build their paths from userAppFolder, so it must be set and
        ' created before they run.
        System.IO.Directory.CreateDirectory(userAppFolder)

        'Read Configuration data 
        LoadParameters()

        'Configure the UI based on the config data read
        Call ConfigUI()

        'Create the system tray icon menu
        Call CreateIconMenuStructure()

    End Sub

    Public ContextMenu1 As New ContextMenu()

    Public Sub CreateIconMenuStructure()

        ' Initialize contextMenu1
        ContextMenu1.MenuItems.Add("&Open")
        ContextMenu1.MenuItems.Add("&Hide")
        ContextMenu1.MenuItems.Add("-")
        ContextMenu1.MenuItems.Add("&Exit")

        ' Set NotifyIcon properties.
        NotifyIcon.Visible = True
        NotifyIcon.ContextMenu = ContextMenu1

        ' Set Click events for the NotifyIcon.
        AddHandler ContextMenu1.MenuItems(0).Click, AddressOf Me.menuItem1_Click
        AddHandler ContextMenu1.MenuItems(1).Click, AddressOf Me.menuItem2_Click
        AddHandler ContextMenu1.MenuItems(3).Click, AddressOf Me.menuItem3_Click

    End Sub

    Private Sub menuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Activate()
        Me.Show()
    End Sub

    Private Sub menuItem2_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' End stops the whole process at once, unlike btnExit, which closes the form.
    ''' </summary>
    Private Sub menuItem3_Click(ByVal sender As Object, ByVal e As EventArgs)
        End
    End Sub

    Public Sub objOL_NewMail() Handles objOL.NewMail
        Dim objExpl As Outlook.Explorers
        Dim newSafeMailItem As Object
        Dim oamRecvFolder As String
        Dim mailTextStr As String
        Dim itemCount As Integer

        itemCount = objOL.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Count
        If INBOX Then

            'check all inboxes
            objExpl = objOL.Explorers
            Dim i As Integer
            i = 1

            'check all folders
            If objExpl.Count > 0 Then

                ' Takes the first inbox item (Outlook collections are 1-based) and wraps it in a
                ' Redemption SafeMailItem, through which attachments and body are read and
                ' written.
                newSafeMailItem = New Redemption.SafeMailItem

                'check each mail item
                newSafeMailItem.Item = objOL.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Item(i)

                ' The counter i indexes inbox items, newest first, up to the number that arrived
                ' since the last NewMail.
                While i <= itemCount - inboxCount

                    'Create the sender Dir
                    oamRecvFolder = oamFolderRecv & "\" & System.IO.Path.GetFileName(newSafeMailItem.SenderName.ToString())

                    'in case the Dir is not present, create one on the UNC Path						
                    If newSafeMailItem.Attachments.Count() > 0 Then System.IO.Directory.CreateDirectory(oamRecvFolder)

                    'make sure there are attachments
                    If newSafeMailItem.Attachments.Count() > 0 Then

                        'there are attachments, so strip them
                        'and save them, also make a summary of files			    
                        Call Strip_Attachments(newSafeMailItem, oamRecvFolder, mailTextStr)

                        'also copy the summary to the bottom of the mail    
                        FileOpen(
                        1, userAppFolder & "\OAM_Summary.txt", OpenMode.Output)
                        ' Strip_Attachments fills mailTextStr through its ByRef parameter, and
                        ' Output mode replaces any earlier summary file.
                        PrintLine(1, mailTextStr)
                        FileClose(1)

                        ' Strip_Attachments has already removed every original attachment, so the
                        ' summary is the only attachment on the saved message.
                        newSafeMailItem.Attachments.Add(userAppFolder & "\OAM_Summary.txt")

                        'Update the Body text with the File Locations
                        Call newSafeMailItem.Save()

                    End If

                    'Go to the next mail item
                    i += 1
                    If i <= itemCount - inboxCount Then newSafeMailItem.Item = objOL.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Item(i)

                End While


            End If
        End If
        inboxCount = itemCount
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        'Exit the application
        Me.Close()
    End Sub

    Private Sub btnFolderFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolderFind.Click
        'open the folder browser dialog
        FolderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            ' The chosen path gets \OAM appended, so picking C:\Docs gives C:\Docs\OAM.
            txtOAMFolder.Text = FolderBrowserDialog1.SelectedPath & "\OAM"
            btnApply.Enabled = True
        Else
            Exit Sub
        End If

    End Sub

    Private Sub txtOAMFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOAMFolder.TextChanged

        'enable the save 
        btnApply.Enabled = True

    End Sub

    Private Sub chkEnableRecv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableRecv.CheckedChanged
        ' Enable Send management
        btnApply.Enabled = True
        If (chkEnableRecv.Checked) Then
            txtOAMFolder.Enabled = True
            btnFolderFind.Enabled = True
        Else
            txtOAMFolder.Enabled = False
            btnFolderFind.Enabled = False
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        'write to the configuration file 
        Dim paramString As String
        oamFolder = txtOAMFolder.Text
        ' Received files go under an InBox subfolder, such as C:\Docs\OAM\InBox, and
        ' CreateDirectory does nothing if it already exists.
        oamFolderRecv = oamFolder & "\" & "InBox"
        System.IO.Directory.CreateDirectory(oamFolderRecv)
        INBOX = chkEnableRecv.Checked

        ' The config is two lines, the Boolean as text ("True" or "False") and then the folder,
        ' and LoadParameters reads them back in that order.
        paramString = CStr(INBOX) & vbCrLf & oamFolder & vbCrLf
        FileOpen(1, userAppFolder & "\config_ibx.oam", OpenMode.Output)
        PrintLine(1, paramString)
        FileClose(1)

        ' Apply stays disabled until the folder text or the box changes again.
        btnApply.Enabled = False


    End Sub

    Public Sub LoadParameters()

        'Set the default
        Try
            ' A missing or short config file throws here or in LineInput and falls back to
            ' LoadDefaults, and the Finally closes file 1 in either case.
            FileOpen(1, userAppFolder & "\config_ibx.oam", OpenMode.Input)
            ' LineInput returns a string that converts to Boolean, so the "True" or "False"
            ' written by Apply reads back correctly.
            INBOX = LineInput(1)
            oamFolder = LineInput(1)
        Catch
            Call LoadDefaults()
        Finally
            FileClose(1)
        End Try

    End Sub

    Public Sub LoadDefaults()
        'load the default parameters
        INBOX = False

        'Type 1 working folder is the root
        oamFolder = 1

    End Sub

    Public Sub ConfigUI()

        'Set the default
        Call initialUI()

        'Update the UI basedd on the configuration parameters
        If (INBOX) Then
            txtOAMFolder.Enabled = True
            ' Assigning Text raises txtOAMFolder_TextChanged, which enables Apply, so ConfigUI
            ' disables Apply again at its end.
            txtOAMFolder.Text = oamFolder
            oamFolderRecv = oamFolder & "\" & "InBox"
            btnFolderFind.Enabled = True
        End If

        If (INBOX) Then
            ' Setting Checked to True after initialUI cleared it raises
            ' chkEnableRecv_CheckedChanged, which enables the folder controls to match.
            chkEnableRecv.Checked = True
        Else
            chkEnableRecv.Checked = False
        End If

        'and disable the apply button
        btnApply.Enabled = False

    End Sub

    ''' <summary>
    ''' Puts every control in the off state before ConfigUI applies the loaded values.
    ''' </summary>
    Public Sub initialUI()
        'uncheck all the checkboxes and disable
        'apply
        txtOAMFolder.Text = ""
        txtOAMFolder.Enabled = False
        btnFolderFind.Enabled = False
        chkEnableRecv.Checked = False
        btnApply.Enabled = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Hides only the window, and the tray icon's Open item shows it again.
        Me.Hide()


    End Sub
End Class
