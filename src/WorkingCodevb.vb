' Checks three products, each only if its registry key exists under HKLM, asks the ES_Info web
' service for renewal and version messages, and shows frmPopup modally when a message comes back.
' Main sets the log file path first, writes a header, then runs the product loop. Every step
' reports through AddLine, which appends a formatted line to a log file in the temp folder and
' rolls that file over once it passes a size limit. Module fields carry state between methods:
' msProduct selects the registry key, the gs fields hold the service reply, and gbRenewal decides
' whether a version check follows a renewal check.
Imports Microsoft.Win32
Imports System.Net.WebRequestMethods
Imports System.Web.Services
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports BrilaLia.ES_Info

Module WorkingCodevb
    ''' <summary>
    ''' One service proxy, shared by GetRenewalText and GetVersionText.
    ''' </summary>
    Dim moESInfoService As New ES_Info.BasicHttpBinding_IESInfo
    Dim msVersion As String = My.Application.Info.Version.ToString
    ''' <summary>
    ''' The gs fields are overwritten by each successful service call, so they hold the reply for
    ''' the product checked most recently.
    ''' </summary>
    Public gsText As String
    Public gsTitle As String
    Public gsURL As String
    Public gsDescription As String
    ''' <summary>
    ''' Set by GetRenewalText and kept between products, so if a renewal call fails before setting
    ''' it, the previous product's value decides whether GetVersionText runs.
    ''' </summary>
    Public gbRenewal As Boolean = False
    ''' <summary>
    ''' AddLine opens this path, so FindTempDirectory must set it before any AddLine call.
    ''' </summary>
    Dim msLogFileName As String
    Dim msProduct As String
    Public gbVersionShown = False
    Public gbFormShowing As Boolean = False
    Dim msDir As String
    Sub Main()
        ' The log path must exist before the intro and the product messages are written.
        GetLogFilePath()
        AddIntroToLogFile()
        GetTextToBeDisplayed()
    End Sub
    Private Sub GetTextToBeDisplayed()
        'Added to have TLS 1.2 ability
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        Dim aProduct As String() = New String(3) {}
        aProduct(0) = "Ralrato Service"
        aProduct(1) = "Ralrato Reporting"
        aProduct(2) = "Warranty Information Reporting"
        Dim i As Integer = 0
        ' Visits indexes 0 to 2, one product per pass.
        Do Until i = 3
            msProduct = aProduct(i)
            AddLine("Product: " & msProduct, eLevelType.etInfo)
            ' For the first product only the version check runs. For the others the renewal check
            ' runs first, and the version check follows only when the renewal text did not report
            ' expiry.
            If RegKeyExists() Then
                If i > 0 Then GetRenewalText()
                If gbRenewal = True Or i = 0 Then GetVersionText()
            End If
            i += 1
        Loop

        AddLine("Application complete", eLevelType.etInfo)
    End Sub
    Private Function RegKeyExists() As Boolean
        Try
            ' If the product key is missing, OpenSubKey returns Nothing and GetValue throws, which
            ' the Catch turns into False. An existing key without a CompanyName value still
            ' returns True.
            Dim skeyValue As String = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & msProduct, False).GetValue("CompanyName")

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub GetRenewalText()
        Dim oCompanyInput As New CompanyInput
        Dim oESReturnInfo As New ES_ReturnInfo
        Try
            Dim sCompanyName As String = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & msProduct, False).GetValue("CompanyName")
            AddLine("CompanyName: " & sCompanyName, eLevelType.etInfo)
            oCompanyInput.CompanyName = sCompanyName
            Dim sLicenseKey As String = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & msProduct, False).GetValue("LicenseKey")
            ' The license key is sent to the service but appears in the log only as asterisks.
            AddLine("LicenseKey: " & If(String.IsNullOrEmpty(sLicenseKey), "", "********"), eLevelType.etInfo)
            oCompanyInput.LK = sLicenseKey
            oCompanyInput.Product = msProduct

            oESReturnInfo = moESInfoService.GetRenewalText(oCompanyInput)

            gsText = oESReturnInfo.Text
            gsTitle = oESReturnInfo.Title

            AddLine("Renewal Info: " & gsText, eLevelType.etInfo)

            ' A reply containing "expired." marks the product as expired. gbRenewal goes False,
            ' which skips the version check, and a Renewal=Expired value is written under the
            ' product key. Writing under HKLM needs write access, and a failure there lands in the
            ' Catch and is logged.
            If gsText.Contains("expired.") Then
                gbRenewal = False
                'Add Expired value to registry to override license file
                Dim rkSoftware As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
                rkSoftware.CreateSubKey("Ralrato\" & msProduct)
                rkSoftware.Close()
                Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & msProduct, True)
                rk.SetValue("Renewal", "Expired")
            Else
                gbRenewal = True
            End If

            ' An empty reply means nothing to show. Otherwise the popup is set up as a warning,
            ' without the link or the description button, and shown modally, so the product loop
            ' waits until it is closed.
            If gsText <> "" Then
                frmPopup.lnklblURL.Visible = False
                frmPopup.picWarning.Visible = True
                frmPopup.picInfo.Visible = False
                frmPopup.btnDescription.Visible = False
                frmPopup.ShowDialog()
            End If
        Catch ex As Exception
            AddLine("Error in GetRenewalText: " & ex.Message, eLevelType.etError)
        End Try

    End Sub
    Sub GetVersionText()
        Dim oVersionInfo As New VersionInfo
        Dim oESReturnInfo As New ES_ReturnInfo
        Try
            Dim regKeySoftware As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & msProduct, False)

            Dim sVersion As String = regKeySoftware.GetValue("Version")
            AddLine("Current installed Version: " & sVersion, eLevelType.etInfo)
            oVersionInfo.Version = sVersion
            oVersionInfo.Product = msProduct
            Dim sRingCode As String = regKeySoftware.GetValue("RingCode")
            AddLine("Current installed Ring: " & sRingCode, eLevelType.etInfo)

            oVersionInfo.RingCode = sRingCode

            oESReturnInfo = moESInfoService.GetVersionText(oVersionInfo)

            gsText = oESReturnInfo.Text
            gsTitle = oESReturnInfo.Title
            gsURL = oESReturnInfo.URL
            gsDescription = oESReturnInfo.Description

            AddLine("Version Info: " & gsText, eLevelType.etInfo)
            AddLine("Description: " & gsDescription, eLevelType.etInfo)
            AddLine("DownloadURL: " & gsURL, eLevelType.etInfo)

            ' When the service returns text, the popup switches to the info icon with the download
            ' link and the description button, and gbVersionShown records that a version message
            ' was displayed.
            If gsText <> "" Then
                gbVersionShown = True
                frmPopup.btnDescription.Visible = True
                frmPopup.picInfo.Visible = True
                frmPopup.picWarning.Visible = False
                frmPopup.lnklblURL.Visible = True
                frmPopup.ShowDialog()
            End If
        Catch ex As Exception
            AddLine("Error in GetVersionText: " & ex.Message, eLevelType.etError)
        End Try

    End Sub
    Private Sub GetDirectoryPath()
        Try
            Dim regSecurityOrganisation As RegistryKey
            ' Looks first in the 32-bit registry view, then in the 64-bit view when the key is
            ' absent there. If neither view has it, GetValue on Nothing throws, the error is
            ' logged and msDir is left unchanged.
            regSecurityOrganisation = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
            regSecurityOrganisation = regSecurityOrganisation.OpenSubKey("SOFTWARE\Ralrato\Ralrato Reporting")
            If regSecurityOrganisation Is Nothing Then
                regSecurityOrganisation = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                regSecurityOrganisation = regSecurityOrganisation.OpenSubKey("SOFTWARE\Ralrato\Ralrato Reporting")
            End If
            msDir = regSecurityOrganisation.GetValue("Reports")
            AddLine("Directory: " & msDir, eLevelType.etInfo)
        Catch ex As Exception
            AddLine("Error in GetDirectoryPath: " & ex.Message, eLevelType.etError)
        End Try
    End Sub
    Sub GetLogFilePath()
        FindTempDirectory()
    End Sub
    Sub AddIntroToLogFile()
        AddLine("::::::::::::::::::::::::::::::::::", eLevelType.etInfo)
        AddLine("Ralrato Popup", eLevelType.etInfo)
        AddLine("Version: " & msVersion, eLevelType.etInfo)
        AddLine("Ralrato Inc.", eLevelType.etInfo)
        AddLine(" ", eLevelType.etInfo)
        AddLine("Date: " & Date.Now, eLevelType.etInfo)
        AddLine(" ", eLevelType.etInfo)
        AddLine("::::::::::::::::::::::::::::::::::", eLevelType.etInfo)
    End Sub
    Private Sub CheckForDirectoryAccess()
        Try
            'Test if access is allowed to directory
            Dim TempFile As New FileStream(msLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
            TempFile.Close()
        Catch ex As Exception
            FindTempDirectory()
            AddLine(" ", eLevelType.etInfo)
            AddLine("Current User does not have permissions to Local SMS Path.", eLevelType.etInfo)
        End Try
    End Sub
    Private Sub FindTempDirectory()
        ' GetTempFileName creates a zero-byte temp file; only its folder is kept, so the file is deleted.
        Dim sTempDir As String = My.Computer.FileSystem.GetTempFileName
        My.Computer.FileSystem.DeleteFile(sTempDir)
        Dim sChar = ""
        Dim i As Int32 = sTempDir.Length
        Dim j As Int32
        ' Scans back to the last backslash while j counts the characters removed. For
        ' "C:\T\tmp5.tmp", i stops at 4 and j is 9, giving "C:\T\BrilaLia.log".
        Do Until sChar = "\" Or i = 1
            i = i - 1
            sChar = sTempDir.Substring(i, 1)
            j = j + 1
        Loop

        msLogFileName = sTempDir.Remove(i, j) & "\BrilaLia.log"
    End Sub
    Enum eLevelType
        etInfo = 1
        etError = 3
    End Enum
    Sub AddLine(Line As String, Type As Integer)
        '0 - No type
        '1 - Info
        '2 - Warning
        '3 - Error
        '4 - Debug

        Dim TempFile As New FileStream(msLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
        Dim TempWriter As New StreamWriter(TempFile)
        ' Seeking to the end makes OpenOrCreate behave as an append. Each call opens and closes
        ' the file, so every line reaches disk at once and the next call can reopen it.
        TempWriter.BaseStream.Seek(0, SeekOrigin.End)
        ' Each entry uses the bracketed LOG marker format with time, date, component, type, thread
        ' and file attributes. Type is the numeric level, so etError writes type="3". Hours,
        ' minutes and seconds are padded by prefixing "0" and keeping the rightmost two
        ' characters, so 7 becomes "07" and 12 stays "12".
        Dim sComponent As String = My.Application.Info.AssemblyName
        Dim sThread As String = "0"
        Dim sFile As String = My.Application.Info.DirectoryPath
        Dim lLogSize As Integer = 2000000
        'add the text

        TempWriter.WriteLine("<![LOG[" & Line & "]LOG]!><time=" & Chr(34) & Microsoft.VisualBasic.Right("0" & Hour(Now), 2) & ":" _
                             & Microsoft.VisualBasic.Right("0" & Minute(Now), 2) & ":" _
                             & Microsoft.VisualBasic.Right("0" & Second(Now), 2) _
                             & ".000+240" & Chr(34) & " date=" & Chr(34) & LogDate(Today) & Chr(34) & " component=" & Chr(34) & sComponent & Chr(34) & _
                             " context=" & Chr(34) & Chr(34) & " type=" & Chr(34) & Type & Chr(34) & " thread=" & Chr(34) & _
                             sThread & Chr(34) & " file=" & Chr(34) & sFile & Chr(34) & ">")


        TempWriter.Close()
        ' The size check runs after every line, against a limit of 2,000,000 bytes.
        CheckLogfile(lLogSize)
    End Sub
    Private Sub CheckLogfile(logsize As Long)
        Dim CurrentLogFilename As String = msLogFileName

        Dim fi As New IO.FileInfo(msLogFileName)

        ' Past the limit the current log becomes the backup, with "BrilaLia.log" mapping to
        ' "BrilaLia.lo_". Any earlier backup is deleted first so MoveTo does not fail on an
        ' existing file, and the next AddLine creates a new log through OpenOrCreate.
        If fi.Length > logsize Then
            'replace the last character of the file name with _, then delete the old copy
            CurrentLogFilename = CurrentLogFilename.Remove(CurrentLogFilename.Length - 1) + "_"

            Dim OldLogFile As New IO.FileInfo(CurrentLogFilename)
            OldLogFile.Delete()

            'move and overwrite the old file
            Dim CurrentLogFile As New IO.FileInfo(msLogFileName)
            CurrentLogFile.MoveTo(CurrentLogFilename)
        End If
    End Sub
    Private Function LogDate(ByVal sDate As String) As String
        Dim sDay As String
        Dim sMonth As String
        Dim sYear As String

        ' Today arrives as a string and is parsed back by Day, Month and Year under the current
        ' culture. The result has no zero padding, so day 7 of month 3 gives "3-7-" followed by
        ' the year.
        sDay = Microsoft.VisualBasic.Day(sDate)
        sMonth = Month(sDate)
        sYear = Year(sDate)

        LogDate = sMonth & "-" & sDay & "-" & sYear
    End Function
End Module
