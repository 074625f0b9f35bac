Imports Microsoft.Win32
Imports Xunit

Public Class ServiceTests
    Inherits ProgramRun

    <Fact>
    Sub VersionCheckShowsOnlyANewerRelease()
        ' The key is kept so that the second run can raise the installed version to the released
        ' one.
        Dim oKey As RegistryKey = Product("Ralrato Service", "Version", "1.0.0", "RingCode", "1")
        Dim aLog As List(Of String) = Messages(RunMain())
        Dim oPopup As frmPopup = Popups.Single()
        Dim sURL As String = ServiceUrl & "downloads/RalratoService-2.1.0.txt"
        Assert.Equal("Version 2.1.0 of Ralrato Service is available.", oPopup.lblText.Text)
        Assert.Equal(sURL, oPopup.lnklblURL.Text)
        ' The description from releases.xml also reaches the global gsDescription, not only the
        ' log.
        Assert.Equal("Ralrato Service 2.1.0 brings the latest fixes.", gsDescription)
        Assert.Contains("Version Info: Version 2.1.0 of Ralrato Service is available.", aLog)
        Assert.Contains("Description: Ralrato Service 2.1.0 brings the latest fixes.", aLog)
        Assert.Contains("DownloadURL: " & sURL, aLog)

        oKey.SetValue("Version", "2.1.0")
        ' Popups builds up over every RunMain in a test, so it is cleared before the second run.
        Popups.Clear()
        aLog = Messages(RunMain())
        Assert.Empty(Popups)
        Assert.Contains("Version Info: ", aLog)
    End Sub

    <Fact>
    Sub RenewalCheckWarnsMarksTheKeyExpiredAndSkipsTheVersionCheck()
        Dim aProducts As String() = {"Ralrato Reporting", "Warranty Information Reporting"}
        Product(aProducts(0), "CompanyName", "Example Company", "LicenseKey", "KEY-123", "Version", "1.0.0", "RingCode", "1")
        ' This product has no LicenseKey. It still gets a renewal popup and is marked Expired, and
        ' its key is logged empty while the first is masked as eight asterisks.
        Product(aProducts(1), "CompanyName", "Example Company", "Version", "1.0.0", "RingCode", "1")
        Dim aLog As List(Of String) = Messages(RunMain())
        Assert.Equal(2, Popups.Count)
        Assert.Contains("Renewal Info: The licence of Ralrato Reporting for Example Company has expired.", aLog)
        Assert.Equal({"LicenseKey: ********", "LicenseKey: "}, aLog.Where(Function(s) s.StartsWith("LicenseKey")))
        Assert.DoesNotContain(aLog, Function(s) s.StartsWith("Current installed Version"))
        For Each sProduct As String In aProducts
            Assert.Equal("Expired", Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & sProduct).GetValue("Renewal"))
        Next
    End Sub

    <Fact>
    Sub MissingKeyIsOnlyLoggedAndAnUnreachableServiceIsLoggedAsAnError()
        ' With the listener closed, both SOAP calls fail. Each failure is logged as an error, no
        ' popup appears, and the run still logs the last product and Application complete.
        Service.Close()
        Product("Ralrato Service", "Version", "1.0.0", "RingCode", "1")
        Product("Ralrato Reporting", "CompanyName", "Example Company", "LicenseKey", "KEY-123")
        Dim aLog As List(Of String) = Messages(RunMain())
        Assert.Empty(Popups)
        Assert.Contains(aLog, Function(s) s.StartsWith("Error in GetVersionText: "))
        Assert.Contains(aLog, Function(s) s.StartsWith("Error in GetRenewalText: "))
        Assert.Equal({"Product: Warranty Information Reporting", "Application complete"}, aLog.Skip(aLog.Count - 2))
    End Sub
End Class
