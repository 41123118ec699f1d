' Holds the settings shared with Form1 and the routine that moves a message's attachments to disk.
' Form1 fills these fields from the config file and the controls. objOL_NewMail then calls
' Strip_Attachments for each message with a sender folder and gets the summary text back through
' SummaryText.
Module Module1

    Public mMenuItems(1) As MenuItem
    Public oamFolder As String
    Public oamFolderRecv As String
    Public userFolder As String
    Public userAppFolder As String
    Public INBOX As Boolean

    Public Sub Strip_Attachments(ByVal sMail As Redemption.SafeMailItem, ByVal SaveFolder As String, ByRef SummaryText As String)

        Dim attStr As String
        Dim attFileName As String
        Dim mailText As String
        Dim lin As Integer
        Dim inserted As Integer

        With sMail.Attachments
            mailText = sMail.Body.ToString()
            SummaryText = "The following email attachment files have been moved to the directory" & vbCrLf & SaveFolder & vbCrLf & vbCrLf
            inserted = 0
            ' Each pass handles item 1 and then removes it, so the loop ends when no attachments
            ' remain.
            While .Count > 0
                'The line on which the Attachment seems to have been pasted
                'This would be the attachment position + the no of Text lines inserted
                'So far
                lin = .Item(1).Position + inserted
                attFileName = System.IO.Path.GetFileName(.Item(1).FileName)
                SummaryText = SummaryText & attFileName & vbCrLf
                attStr = vbCrLf & " <file://" & SaveFolder & "\" & attFileName & "> " & vbCrLf
                ' Later positions move by every link already inserted: SaveFolder C:\X and a.pdf
                ' give a 25-character link, so the next attachment at 40 is placed at 65.
                inserted = inserted + Len(attStr)
                .Item(1).SaveAsFile(SaveFolder & "\" & attFileName)
                .Remove(1)
                mailText = mailText.Insert(lin, attStr)
            End While
            sMail.Body = mailText
            Call sMail.Save()
        End With

    End Sub

End Module
