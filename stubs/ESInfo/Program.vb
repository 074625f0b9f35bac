' Stand-in for the ES_Info web service, which can't be had here. It answers the SOAP calls that
' src/ES_Info/Reference.vb sends, on http://127.0.0.1:<port given on the command line>/, and
' serves the files of downloads/. GetRenewalText is a licence check, so it always refuses;
' GetVersionText looks the request up in releases.xml.
Imports System.IO
Imports System.Net

Public Module Program
    ReadOnly msData As String = AppDomain.CurrentDomain.BaseDirectory
    ReadOnly mnsSoap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ReadOnly mnsService As XNamespace = "http://tempuri.org/"

    Sub Main(args As String())
        Start(CInt(args(0)))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Function Start(nPort As Integer) As HttpListener
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://127.0.0.1:" & nPort & "/")
        oListener.Start()
        Dim oThread As New Threading.Thread(Sub() Serve(oListener))
        oThread.IsBackground = True
        oThread.Start()
        Return oListener
    End Function

    Private Sub Serve(oListener As HttpListener)
        Do
            Dim oContext As HttpListenerContext
            Try
                oContext = oListener.GetContext()
            Catch ex As Exception
                Exit Sub
            End Try
            Try
                Answer(oContext.Request, oContext.Response)
            Catch ex As Exception
                oContext.Response.StatusCode = 500
            End Try
            oContext.Response.Close()
        Loop
    End Sub

    Private Sub Answer(oRequest As HttpListenerRequest, oResponse As HttpListenerResponse)
        If oRequest.HttpMethod = "GET" Then
            Dim sFile As String = Path.Combine(msData, "downloads", Path.GetFileName(oRequest.Url.AbsolutePath))
            If oRequest.Url.AbsolutePath.StartsWith("/downloads/") And File.Exists(sFile) Then
                Dim aBytes As Byte() = File.ReadAllBytes(sFile)
                oResponse.ContentLength64 = aBytes.Length
                oResponse.OutputStream.Write(aBytes, 0, aBytes.Length)
            Else
                oResponse.StatusCode = 404
            End If
            Return
        End If

        Dim oCall As XElement = XElement.Load(oRequest.InputStream).Element(mnsSoap + "Body").Elements().First()
        Dim oInput As XElement = oCall.Elements().First()
        Dim sProduct As String = oInput.Element(mnsService + "Product")
        Dim aAnswer As String()
        If oCall.Name.LocalName = "GetRenewalText" Then
            aAnswer = {"The licence of " & sProduct & " for " & CStr(oInput.Element(mnsService + "CompanyName")) & " has expired.",
                       sProduct & " licence expired", "", ""}
        Else
            aAnswer = VersionText(sProduct, oInput.Element(mnsService + "RingCode"), oInput.Element(mnsService + "Version"), oRequest.Url.Authority)
        End If

        Dim oResult As New XElement(mnsService + (oCall.Name.LocalName & "Result"))
        Dim aNames As String() = {"Text", "Title", "URL", "Description"}
        For i As Integer = 0 To 3
            oResult.Add(New XElement(mnsService + aNames(i), aAnswer(i)))
        Next
        Dim oEnvelope As New XElement(mnsSoap + "Envelope", New XElement(mnsSoap + "Body",
            New XElement(mnsService + (oCall.Name.LocalName & "Response"), oResult)))
        Dim aBody As Byte() = Text.Encoding.UTF8.GetBytes(oEnvelope.ToString())
        oResponse.ContentType = "text/xml; charset=utf-8"
        oResponse.OutputStream.Write(aBody, 0, aBody.Length)
    End Sub

    ' Text, Title, URL and Description of the newest release of the product on its ring, when it
    ' is newer than the installed version; else an empty Text.
    Private Function VersionText(sProduct As String, sRingCode As String, sVersion As String, sHost As String) As String()
        Dim oRelease As XElement = XElement.Load(Path.Combine(msData, "releases.xml")).Elements("release").
            FirstOrDefault(Function(r) r.@product = sProduct And r.@ring = sRingCode)
        If oRelease Is Nothing OrElse New Version(oRelease.@version) <= New Version(sVersion) Then
            Return {"", "", "", ""}
        End If
        Return {"Version " & oRelease.@version & " of " & sProduct & " is available.", oRelease.@title,
                "http://" & sHost & "/downloads/" & oRelease.@file, oRelease.@description}
    End Function
End Module
