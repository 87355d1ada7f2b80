Imports System.IO
Imports LinkNC
Imports Xunit

Public Class ClsLogTests
    ''' <summary>
    ''' Logs are expected in a Files folder beside the assembly that holds ClsLog.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetDirectoryName(GetType(ClsLog).Assembly.Location), "Files")
    ''' <summary>
    ''' This six-digit year-month-day text is the prefix that log file names are expected to carry.
    ''' </summary>
    Private ReadOnly Today As String = Date.Now.ToString("yyMMdd")

    <Fact>
    Public Sub Opening_MakesTodaysLogInFiles()
        ' The folder is removed first, so the test also checks that opening a log creates it.
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Dim Expected As String = Path.Combine(Folder, Today & "x.log")
        ' Setting FileName alone is expected to create the file and write its header lines;
        ' FileName then reads back with the date prefix.
        Dim Log As New ClsLog With {.FileName = "x.log"}
        Assert.Equal(Expected, Log.FilePath)
        Assert.Equal(Today & "x.log", Log.FileName)
        Dim Content As String = File.ReadAllText(Expected)
        Assert.Contains(vbTab & vbTab & "LogFileName = " & Expected, Content)
        Assert.Contains(vbTab & vbTab & "LogFileReady----OK", Content)

        ' A file of today's name made on an earlier day is deleted before the new lines.
        File.SetLastWriteTime(Expected, Date.Now.AddDays(-1))
        Dim Reopened As New ClsLog With {.FileName = "x.log"}
        ' A single ready line shows that the stale file was replaced rather than appended to.
        Assert.Single(File.ReadAllLines(Expected), Function(L) L.EndsWith("LogFileReady----OK"))
    End Sub

    <Fact>
    Public Sub Writing_AppendsEntriesUnderTimeLine()
        Dim Log As New ClsLog With {.FileName = "w.log"}
        Log.LogWrite("first")
        Log.AdvancedMode = True
        ' The pause puts time between the two writes before the advanced-mode entry, whose line
        ' carries a millisecond count.
        Threading.Thread.Sleep(50)
        Log.LogWrite("second")
        Dim Content As String = File.ReadAllText(Log.FilePath)
        ' Plain mode puts a time line above an entry indented by two tabs, while advanced mode
        ' writes a tab, the count, a tab and then the text.
        Assert.Matches("(?m)^\d\d:\d\d:\d\d$", Content)
        ' CR is stripped so the check holds whether lines end in CrLf or in Lf.
        Assert.Contains(vbLf & vbTab & vbTab & "first" & vbLf, Content.Replace(vbCr, ""))
        Assert.Matches("(?m)^\t\d+\tsecond$", Content)

        ' The last write's tick lies across the counter's wrap from now, so plain Integer
        ' subtraction overflows; the entry must still be written with the elapsed ms.
        Dim Now As Integer = My.Computer.Clock.TickCount
        ' If the tick count is 5, the stored value is MinValue, and 5 minus MinValue exceeds
        ' Integer.MaxValue.
        GetType(ClsLog).GetField("LastTickOnDay", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Log, If(Now >= 0, Integer.MinValue, Integer.MaxValue))
        Log.LogWrite("wrapped")
        Assert.Matches("(?m)^\t\d+\twrapped$", File.ReadAllText(Log.FilePath))
    End Sub

    <Fact>
    Public Sub DeleteOldFile_RemovesOnlyOldCopies()
        Dim Log As New ClsLog With {.FileName = "d.log"}
        Dim Old As String = Path.Combine(Folder, Date.Now.AddDays(-10).ToString("yyMMdd") & "d.log")
        Dim Recent As String = Path.Combine(Folder, Date.Now.AddDays(-2).ToString("yyMMdd") & "d.log")
        File.WriteAllText(Old, "")
        ' Both the name's date and the write time are set back, so each copy looks its age by
        ' either measure.
        File.SetLastWriteTime(Old, Date.Now.AddDays(-10))
        File.WriteAllText(Recent, "")
        File.SetLastWriteTime(Recent, Date.Now.AddDays(-2))
        Log.DeleteOldFile("d.log", 7)
        Assert.False(File.Exists(Old))
        Assert.True(File.Exists(Recent))
        Assert.True(File.Exists(Log.FilePath))
        ' The deletion is expected to be recorded in today's log.
        Assert.Contains("Old Log " & Old & " is Deleted", File.ReadAllText(Log.FilePath))
    End Sub
End Class
