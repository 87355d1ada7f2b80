Option Explicit On

''' <summary>
''' Keeps one daily log file in a Files folder beside the running assembly, writing timestamped
''' lines to it and removing old copies.
''' </summary>
Public Class ClsLog
    ''' <summary>
    ''' Stays empty until FileName is assigned, so FileName must be set before LogWrite or
    ''' DeleteOldFile run.
    ''' </summary>
    Private MyFilePath As String = ""
    Public AdvancedMode As Boolean
#Disable Warning IDE1006 ' Naming Styles
    Private IsTimeShowStarted As Boolean
    Private LastTimeLogged As String
    Private LastTickOnDay As Integer
#Enable Warning IDE1006 ' Naming Styles

    Public Property FileName() As String
        'REAL CONTENT WILL BE COME FROM PROVIDED FILE NAME & FILE DATE TODAY
        Get
            FileName = System.IO.Path.GetFileName(MyFilePath)
        End Get
        Set(ByVal Value As String)
            ' The date is prefixed to the last path segment only, so a Value of app.log becomes a
            ' file named yyMMddapp.log inside the Files folder.
            Dim MyPath As String = GetFullPath(Value)
            Dim VarLogDate As String = Date.Now.ToString("yyMMdd")
            Dim Parts() As String = Split(MyPath, IO.Path.DirectorySeparatorChar)
            Parts(UBound(Parts)) = VarLogDate & Parts(UBound(Parts))
            MyPath = Join(Parts, IO.Path.DirectorySeparatorChar)
            'CHECK IF FILE IS EXISTING FOR TODAY
            If System.IO.File.Exists(MyPath) Then
                Dim VarCreationTime As Date = System.IO.File.GetCreationTime(MyPath)
                'IF YES BUT NOT MADE TODAY THEN DELETE
                If Not (VarLogDate = VarCreationTime.ToString("yyMMdd")) Then
                    System.IO.File.Delete(MyPath)
                    Do
                    Loop While System.IO.File.Exists(MyPath)
                End If
            End If
            'IF NO THEN CREATE FILE
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(MyPath))
            ' The path is stored before the two LogWrite calls because LogWrite opens MyFilePath.
            MyFilePath = MyPath
            LogWrite("LogFileName = " & MyPath)
            LogWrite("LogFileReady----OK")
        End Set
    End Property
    Public ReadOnly Property FilePath() As String
        Get
            FilePath = MyFilePath
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the assembly's folder by joining every path segment except the file name, so
    ''' C:\App\bin\x.dll with a.log gives C:\App\bin\Files\a.log.
    ''' </summary>
    Public Function GetFullPath(ByVal VarFileName As String) As String

        Dim MyName As String
        Dim VarIndex As Long
        MyName = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim Parts() As String = Split(MyName, IO.Path.DirectorySeparatorChar)
        MyName = Parts(0)
        For VarIndex = 1 To UBound(Parts) - 1
            MyName = MyName & IO.Path.DirectorySeparatorChar & Parts(VarIndex)
        Next VarIndex
        MyName = MyName & IO.Path.DirectorySeparatorChar & "Files" & IO.Path.DirectorySeparatorChar & VarFileName
        GetFullPath = MyName
    End Function 'DONE BASED ON ASSEMBLY FULL PATH NOT FORM PATH
    Public Sub DeleteOldFile(ByVal TargetFileName As String, ByVal VarDays As Long)    'REMOVE LOG FILES IN Files FOLDER IF OLDER THAN GIVEN DAYS
        ' The leading wildcard matches the date-prefixed names made by the FileName setter.
        Dim TargetFnP As String = "*" & TargetFileName
        For Each VarFile As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(MyFilePath), TargetFnP, IO.SearchOption.TopDirectoryOnly)
            Dim dt As Date
            dt = IO.File.GetCreationTime(VarFile).Date
            ' With VarDays = 7, files created seven or more whole days ago are removed, and 0
            ' removes every match, including today's log.
            If DateDiff("d", dt, Today) >= VarDays Then
                IO.File.Delete(VarFile)
                LogWrite("Old Log " & VarFile & " is Deleted")
            End If
        Next
        On Error GoTo 0
    End Sub
    Public Sub LogWrite(ByVal VarLogTxt As String)
        ' The file is reopened in append mode on every call and closed on both paths below.
        Dim objWriter As New System.IO.StreamWriter(MyFilePath, True)
        Dim VarTimeString As String = Date.Now.ToString("HH:mm:ss")
        Dim VarDayTickCount As Integer = My.Computer.Clock.TickCount
        Try
            ' A time header is written only when the second differs from the last logged line, so
            ' lines in the same second share one header.
            If Not (LastTimeLogged = VarTimeString) Then objWriter.WriteLine(VarTimeString)
            Dim VarText As String = vbTab & vbTab
            If AdvancedMode Then
                ' Counted modulo 2^32, so the tick counter's wrap gives the true elapsed ms.
                Dim VarElapsedMS As Long = (CLng(VarDayTickCount) - LastTickOnDay + &H100000000L) Mod &H100000000L
                ' For example, a last tick of 2147483600 and a new tick of -2147483600 give 96 ms;
                ' the elapsed time is shown only after a first write and when it is not zero.
                If VarElapsedMS <> 0 And IsTimeShowStarted Then
                    VarText = vbTab & CStr(VarElapsedMS) & vbTab
                End If
            End If
            VarText = VarText & VarLogTxt
            objWriter.WriteLine(VarText)
        Catch ex As Exception
            objWriter.Close()
            Throw
        End Try
        objWriter.Close()
        ' The state is updated only after a successful write, so a failed write leaves the
        ' previous time and tick in place.
        LastTimeLogged = VarTimeString
        LastTickOnDay = VarDayTickCount
        IsTimeShowStarted = True
    End Sub
End Class
