Imports System.IO
Imports Xunit

Public Class LogTests
    Inherits ProgramRun

    <Fact>
    Sub MainLogsTheIntroEachProductAndTheEnd()
        Dim sLog As String = RunMain()
        Dim sDate As String = Today.Month & "-" & Today.Day & "-" & Today.Year
        For Each sLine As String In sLog.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Matches("^<!\[LOG\[.*\]LOG\]!><time=""\d\d:\d\d:\d\d\.000\+240"" date=""" & sDate &
                           """ component=""BrilaLia"" context="""" type=""1"" thread=""0"" file="".+"">$", sLine)
        Next
        Dim aMessages As List(Of String) = Messages(sLog)
        Dim sRule As String = "::::::::::::::::::::::::::::::::::"
        Assert.Equal({sRule, "Ralrato Popup"}, aMessages.Take(2))
        Assert.StartsWith("Version: ", aMessages(2))
        Assert.Equal({"Ralrato Inc.", " "}, aMessages.Skip(3).Take(2))
        Assert.StartsWith("Date: ", aMessages(5))
        Assert.Equal({" ", sRule, "Product: Ralrato Service", "Product: Ralrato Reporting",
                      "Product: Warranty Information Reporting", "Application complete"}, aMessages.Skip(6))
    End Sub

    <Fact>
    Sub AddLineMovesTheLogAsideOnceItPassesTwoMillionBytes()
        ' GetLogFilePath runs before the log file is filled, so the path that AddLine writes to is
        ' already fixed when the oversized file is put in place.
        WorkingCodevb.GetLogFilePath()
        ' The file starts at exactly 2,000,000 bytes. The first AddLine still goes into it, taking
        ' it past the limit. The second AddLine then finds it too big, moves it to BrilaLia.lo_
        ' and starts a new log. Messages ignores the untagged x's, so each file yields only its
        ' tagged entry.
        File.WriteAllText(LogFile, New String("x"c, 2000000))
        WorkingCodevb.AddLine("last of the old log", eLevelType.etInfo)
        WorkingCodevb.AddLine("first of the new log", eLevelType.etInfo)
        Assert.Equal({"first of the new log"}, Messages(File.ReadAllText(LogFile)))
        Assert.Equal({"last of the old log"}, Messages(File.ReadAllText("/\BrilaLia.lo_")))
    End Sub
End Class
