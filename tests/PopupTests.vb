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
                    aShown.Add({oPopup.Text, oPopup.lblText.Text, oPopup.Location = New Point(r.Width - oPopup.Width, r.Height - oPopup.Height),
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
        Assert.Equal("Popup read", aLog(aLog.IndexOf("Product: Ralrato Reporting") - 1))
        Assert.Equal({"Popup read", "Product: Warranty Information Reporting", "Application complete"}, aLog.Skip(aLog.Count - 3))
    End Sub

    <Fact>
    Sub DescriptionShowsTheDescriptionTitledWithTheTitle()
        Dim sTitle As String = "", sMessage As String = ""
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
        Dim sTarget As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim aSeen As New List(Of Object)
        RunMain(Sub(oForm)
                    If TypeOf oForm Is frmPopup Then
                        Dim oPopup As frmPopup = oForm
                        ClickLink(oPopup)
                        aSeen.AddRange({oPopup.lblText.Text, oPopup.prgBar.Visible})
                        Do Until oPopup.lblText.Text = "Download complete."
                            Application.DoEvents()
                        Loop
                        aSeen.Add(oPopup.prgBar.Visible)
                        ClickOK(oPopup)
                    Else
                        ' The file dialog, with the URL's last part suggested as the file name.
                        oForm.Controls.OfType(Of ComboBox).Single(Function(c) c.Text = "RalratoService-2.1.0.txt").Text = sTarget
                        oForm.Controls.OfType(Of Button).Single(Function(c) c.Text = "Save").PerformClick()
                    End If
                End Sub)
        Assert.Equal({"Downloading...", True, False}, aSeen)
        Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "downloads", "RalratoService-2.1.0.txt")),
                     File.ReadAllBytes(sTarget))
    End Sub

    <Fact>
    Sub DownloadThatCannotStartIsLogged()
        Dim sLog As String = RunMain(Sub(oForm)
                                         If TypeOf oForm Is frmPopup Then
                                             CType(oForm, frmPopup).lnklblURL.Text = "no address"
                                             ClickLink(oForm)
                                         End If
                                         ' The file dialog is cancelled; the failed download leaves the popup's OK disabled.
                                         oForm.Close()
                                     End Sub)
        Assert.Contains(Messages(sLog), Function(s) s.StartsWith("Error in Download new version: no address error: "))
    End Sub

    Private Shared Sub ClickLink(oPopup As frmPopup)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(oPopup.lnklblURL, {New LinkLabelLinkClickedEventArgs(oPopup.lnklblURL.Links(0))})
    End Sub
End Class
