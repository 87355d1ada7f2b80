''' <summary>
''' Joins the arguments with spaces, encodes each character with AIC and decodes it back with IAC,
''' prints both results, then writes them to an advanced-mode log, prunes older copies and prints
''' the log file.
''' </summary>
Module Program
    ' Encodes the text given on the command line, decodes it again and logs both lines.
    Sub Main(ByVal Args() As String)
        Dim ISO As New LinkNC.ClsISO
        Dim VarCodes As String = ""
        Dim VarText As String = ""
        For Each VarChar As Char In Join(Args, " ")
            Dim VarCode As Long = ISO.AIC(VarChar)
            ' PadLeft keeps every code at two hex digits, so codes below &H10 line up, and
            ' characters AIC leaves unlisted show as 00.
            VarCodes = VarCodes & Hex(VarCode).PadLeft(2, "0"c) & " "
            VarText = VarText & ISO.IAC(VarCode)
        Next
        Console.WriteLine("ISO codes: " & VarCodes)
        Console.WriteLine("Decoded: " & VarText)
        Dim Log As New LinkNC.ClsLog
        Log.AdvancedMode = True
        Log.FileName = "example.log"
        Log.LogWrite("ISO codes: " & VarCodes)
        Log.LogWrite("Decoded: " & VarText)
        Log.DeleteOldFile("example.log", 7)
        Console.WriteLine("Log: " & Log.FilePath)
        Console.Write(IO.File.ReadAllText(Log.FilePath))
    End Sub
End Module
