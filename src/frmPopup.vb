Imports System.ComponentModel
Imports System.Net

Public Class frmPopup

    ''' <summary>
    ''' Each link click replaces this with a new client; progress arrives through the Handles clause
    ''' below, while completion is attached by hand when the download starts.
    ''' </summary>
    Public WithEvents moWebClient As WebClient

    Private Sub frmPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.lblText.Text = gsText
            Me.Text = gsTitle
            ' A URL of Nothing also equals "" here, so the link label keeps its designer text when
            ' no URL is given.
            If gsURL <> "" Then
                Me.lnklblURL.Text = gsURL.Trim
            End If

            ' The designer starts this form minimized, so it is restored before its size is used
            ' to place it.
            Me.WindowState = FormWindowState.Normal

            Dim r As Rectangle = Screen.PrimaryScreen.WorkingArea

            ' Places the form flush with the working area's bottom-right corner. For example, a
            ' 1920x1040 working area at the origin and a 478x280 form give (1442, 760).
            Dim x As Integer = r.Right - Me.Width
            Dim y As Integer = r.Bottom - Me.Height

            Me.Location = New Point(x, y)
        Catch ex As Exception
            AddLine("Error in Load PopUp: " & ex.Message, eLevelType.etError)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        AddLine("Popup read", eLevelType.etInfo)
        Me.Close()
    End Sub

    Private Sub lnklblURL_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblURL.LinkClicked
        ' The link label's text doubles as the download address.
        Dim tsFromURL As String = Me.lnklblURL.Text
        Dim tsToFile As String = ""
        Dim loSaveFileDialog As New SaveFileDialog()

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()
            Me.btnOK.Enabled = False

            tsToFile = Me.lnklblURL.Text
            Dim tnPos As Integer = tsToFile.LastIndexOf("/")
            tsToFile = System.IO.Path.GetFileName(tsToFile.Substring(tnPos + 1))
            loSaveFileDialog.FileName = tsToFile
            If loSaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                tsToFile = loSaveFileDialog.FileName
            Else
                ' Leaving here still runs the Finally block, so the cursor, the OK button and the
                ' dialog are restored.
                Exit Sub
            End If

            prgBar.Visible = True

            moWebClient = New WebClient
            AddHandler moWebClient.DownloadFileCompleted, AddressOf OnDownloadComplete
            ' This returns at once, so the Finally block re-enables OK while the download
            ' continues. Malformed link text makes the Uri constructor throw, and the error is
            ' logged.
            moWebClient.DownloadFileAsync(New Uri(tsFromURL), tsToFile)

            Me.lblText.Text = "Downloading..."
        Catch ex As Exception
            AddLine("Error in Download new version: " & tsFromURL & " error: " & ex.Message, eLevelType.etError)
        Finally
            Me.Cursor = Cursors.Default
            Me.btnOK.Enabled = True
            loSaveFileDialog.Dispose()
        End Try

    End Sub

    Private Sub moWebClient_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles moWebClient.DownloadProgressChanged
        ' Started from the UI thread, the client raises this event there, so the progress bar can
        ' be set directly.
        Me.prgBar.Value = e.ProgressPercentage
    End Sub

    Private Sub OnDownloadComplete(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        prgBar.Visible = False
        Me.prgBar.Value = 0
        Me.lblText.Text = If(e.Error Is Nothing, "Download complete.", "Download failed.")
        ' Disposes the client that raised this event, ending that download's use of it.
        CType(sender, WebClient).Dispose()
    End Sub

    Private Sub btnDescription_Click(sender As Object, e As EventArgs) Handles btnDescription.Click
        MsgBox(gsDescription, vbOKOnly, gsTitle)
    End Sub

End Class
