Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class PopupTests
    Inherits ProgramRun

    Sub New()
        Product("Ralrato Service", "Version", "1.0.0", "RingCode", "1")
    End Sub

    <Fact>
    Sub PopupShowsTheAnswerAtTheBottomRightInItsLayout()
        Product("Ralrato Reporting", "CompanyName", "Example Company", "LicenseKey", "KEY-123")
        Dim aShown As New List(Of Object())
        RunMain(Sub(oForm)
                    Dim oPopup As frmPopup = oForm
                    Dim r As Rectangle = Screen.PrimaryScreen.WorkingArea
                    ' Each entry holds the caption, the text, whether the popup sits flush in the
                    ' working area's bottom-right corner, and the visibility of the info icon,
                    ' warning icon, link and description button. An update shows the info icon,
                    ' link and button; an expiry shows only the warning icon.
                    aShown.Add({oPopup.Text, oPopup.lblText.Text, oPopup.Location = New Point(r.Right - oPopup.Width, r.Bottom - oPopup.Height),
                                oPopup.picInfo.Visible, oPopup.picWarning.Visible, oPopup.lnklblURL.Visible, oPopup.btnDescription.Visible})
                    ClickOK(oPopup)
                End Sub)
        Assert.Equal({"Ralrato Service update", "Version 2.1.0 of Ralrato Service is available.", True, True, False, True, True}, aShown(0))
        Assert.Equal({"Ralrato Reporting licence expired", "The licence of Ralrato Reporting for Example Company has expired.",
                      True, False, True, False, False}, aShown(1))
    End Sub

    <Fact>
    Sub OkLogsPopupReadClosesThePopupAndTheRunGoesOn()
        Product("Ralrato Reporting", "CompanyName", "Example Company", "LicenseKey", "KEY-123")
        Dim aLog As List(Of String) = Messages(RunMain())
        Assert.Equal(2, Popups.Count)
        Assert.DoesNotContain(Popups, Function(oPopup) oPopup.Visible)
        ' Popup read comes right before the next product's line, so Main goes on only after OK
        ' closes the popup.
        Assert.Equal("Popup read", aLog(aLog.IndexOf("Product: Ralrato Reporting") - 1))
        Assert.Equal({"Popup read", "Product: Warranty Information Reporting", "Application complete"}, aLog.Skip(aLog.Count - 3))
    End Sub

    <Fact>
    Sub DescriptionShowsTheDescriptionTitledWithTheTitle()
        Dim sTitle As String = "", sMessage As String = ""
        ' The else branch gets the form that the description button opens. Its text is read by
        ' reflection from the private field msgbox_text, and closing that form lets the popup's
        ' handler go on to ClickOK.
        RunMain(Sub(oForm)
                    If TypeOf oForm Is frmPopup Then
                        CType(oForm, frmPopup).btnDescription.PerformClick()
                        ClickOK(oForm)
                    Else
                        sTitle = oForm.Text
                        sMessage = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm)
                        oForm.Close()
                    End If
                End Sub)
        Assert.Equal("Ralrato Service update", sTitle)
        Assert.Equal("Ralrato Service 2.1.0 brings the latest fixes.", sMessage)
    End Sub

    <Fact>
    Sub LinkSavesTheServedFileWhileTheBarShowsProgress()
        ' A random name in the temp folder is the save target, so the comparison below cannot pass
        ' on a file left over from an earlier run.
        Dim sTarget As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim aSeen As New List(Of Object)
        RunMain(Sub(oForm)
                    If TypeOf oForm Is frmPopup Then
                        Dim oPopup As frmPopup = oForm
                        ' The save dialog is answered in the else branch before ClickLink returns.
                        ' By then the label reads Downloading... and the bar is visible; DoEvents
                        ' keeps messages flowing until the download reports completion and the bar
                        ' is hidden.
                        ClickLink(oPopup)
                        aSeen.AddRange({oPopup.lblText.Text, oPopup.prgBar.Visible})
                        Do Until oPopup.lblText.Text = "Download complete."
                            Application.DoEvents()
                        Loop
                        aSeen.Add(oPopup.prgBar.Visible)
                        ClickOK(oPopup)
                    Else
                        SaveAs(oForm, "RalratoService-2.1.0.txt", sTarget)
                    End If
                End Sub)
        Assert.Equal({"Downloading...", True, False}, aSeen)
        Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "downloads", "RalratoService-2.1.0.txt")),
                     File.ReadAllBytes(sTarget))
    End Sub

    <Fact>
    Sub CancelledFileDialogStartsNoDownload()
        Dim sShown As String = ""
        RunMain(Sub(oForm)
                    If TypeOf oForm Is frmPopup Then
                        ClickLink(oForm)
                        sShown = CType(oForm, frmPopup).lblText.Text
                        ClickOK(oForm)
                    Else
                        ' Cancelling the dialog must leave the label on the update text, since no
                        ' download starts.
                        oForm.Controls.OfType(Of Button).Single(Function(c) c.Text = "Cancel").PerformClick()
                    End If
                End Sub)
        Assert.Equal("Version 2.1.0 of Ralrato Service is available.", sShown)
    End Sub

    <Fact>
    Sub DownloadThatCannotStartIsLoggedAndOkStillCloses()
        Dim bDefaultCursor As Boolean
        Dim sLog As String = RunMain(Sub(oForm)
                                         If TypeOf oForm Is frmPopup Then
                                             ' A link text that is not an address makes the
                                             ' download fail to start. The error is logged with
                                             ' that text, Popup read follows it directly, and the
                                             ' cursor is back to default before OK is clicked.
                                             CType(oForm, frmPopup).lnklblURL.Text = "no address"
                                             ClickLink(oForm)
                                             bDefaultCursor = oForm.Cursor Is Cursors.Default
                                             ClickOK(oForm)
                                         Else
                                             SaveAs(oForm, "no address", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
                                         End If
                                     End Sub)
        Dim aLog As List(Of String) = Messages(sLog)
        Dim nError As Integer = aLog.FindIndex(Function(s) s.StartsWith("Error in Download new version: no address error: "))
        Assert.Equal("Popup read", aLog(nError + 1))
        Assert.True(bDefaultCursor)
    End Sub

    <Fact>
    Sub DownloadThatFailsIsShownAsFailed()
        Dim sShown As String = ""
        RunMain(Sub(oForm)
                    If TypeOf oForm Is frmPopup Then
                        Dim oPopup As frmPopup = oForm
                        oPopup.lnklblURL.Text = ServiceUrl & "downloads/missing.txt"
                        ClickLink(oPopup)
                        Do While oPopup.lblText.Text = "Downloading..."
                            Application.DoEvents()
                        Loop
                        sShown = oPopup.lblText.Text
                        ClickOK(oPopup)
                    Else
                        SaveAs(oForm, "missing.txt", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
                    End If
                End Sub)
        Assert.Equal("Download failed.", sShown)
    End Sub

    ' Answers the file dialog, which suggests the URL's last part as the file name.
    Private Shared Sub SaveAs(oDialog As Form, sSuggested As String, sTarget As String)
        ' The combo box is found by the suggested name, so Single fails the test when the
        ' suggestion is missing or differs. Its text becomes the full target path before Save is
        ' clicked.
        oDialog.Controls.OfType(Of ComboBox).Single(Function(c) c.Text = sSuggested).Text = sTarget
        oDialog.Controls.OfType(Of Button).Single(Function(c) c.Text = "Save").PerformClick()
    End Sub

    Private Shared Sub ClickLink(oPopup As frmPopup)
        ' The first link is passed to the protected OnLinkClicked through reflection, which raises
        ' LinkClicked as a click on the link would.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(oPopup.lnklblURL, {New LinkLabelLinkClickedEventArgs(oPopup.lnklblURL.Links(0))})
    End Sub
End Class
