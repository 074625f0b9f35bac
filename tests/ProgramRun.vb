Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the program's Main as it starts, against the ES_Info stand-in that each test starts, with
' an empty HKLM\Software\Ralrato (the test command points MONO_REGISTRY_PATH at a new folder).
Public MustInherit Class ProgramRun
    Implements IDisposable

    ' FindTempDirectory finds no backslash in a Linux temp path, so the log is at the root.
    Protected Const LogFile As String = "/\BrilaLia.log"
    Protected Const ServiceUrl As String = "http://127.0.0.1:8766/"
    Protected ReadOnly Service As HttpListener
    Protected ReadOnly Popups As New List(Of Form)

    Sub New()
        ' WorkingCodevb reads the address once, when it is first used.
        BrilaLia.My.MySettings.Default("BrilaLia_ES_Info_LorleVik") = ServiceUrl & "Info/Info.svc"
        Registry.LocalMachine.DeleteSubKeyTree("Software\Ralrato", False)
        Service = ESInfo.Program.Start(8766)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Service.Close()
    End Sub

    Protected Shared Function Product(sName As String, ParamArray aValues As String()) As RegistryKey
        Dim oKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Ralrato\" & sName)
        For i As Integer = 0 To aValues.Length - 1 Step 2
            oKey.SetValue(aValues(i), aValues(i + 1))
        Next
        Return oKey
    End Function

    Protected Shared Sub ClickOK(oForm As Form)
        CType(oForm, frmPopup).btnOK.PerformClick()
    End Sub

    ' Runs Main while a Forms timer hands each form that it shows (popup, message box or file
    ' dialog) to handler, which clicks OK by default; returns what the run added to the log.
    Protected Function RunMain(Optional handler As Action(Of Form) = Nothing) As String
        Dim nStart As Long = If(File.Exists(LogFile), New FileInfo(LogFile).Length, 0)
        Dim oBusy As New HashSet(Of Form)
        Dim oClock As Stopwatch = Stopwatch.StartNew()
        If handler Is Nothing Then handler = AddressOf ClickOK
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Using oTimer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler oTimer.Tick,
                Sub()
                    For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If oClock.Elapsed.TotalSeconds > 30 Then
                            oForm.Close() ' so that a run that hangs fails instead
                        ElseIf oForm.Visible AndAlso oBusy.Add(oForm) Then
                            If TypeOf oForm Is frmPopup Then Popups.Add(oForm)
                            oForm.BeginInvoke(Sub()
                                                  handler(oForm)
                                                  oBusy.Remove(oForm)
                                              End Sub)
                        End If
                    Next
                End Sub
            oTimer.Start()
            WorkingCodevb.Main()
        End Using
        Using oLog As New FileStream(LogFile, FileMode.Open)
            oLog.Seek(If(nStart > oLog.Length, 0, nStart), SeekOrigin.Begin)
            Return New StreamReader(oLog).ReadToEnd()
        End Using
    End Function

    Protected Shared Function Messages(sLog As String) As List(Of String)
        Return Regex.Matches(sLog, "<!\[LOG\[(.*)\]LOG\]!>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function
End Class
