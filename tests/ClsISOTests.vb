Imports LinkNC
Imports Xunit

Public Class ClsISOTests
    Private ReadOnly ISO As New ClsISO

    ' Every single character and marker token that AIC lists, found by asking AIC itself.
    Private Function Listed() As List(Of String)
        ' Multi-character marker tokens cannot come from the single-character loop below, so they
        ' are listed by hand.
        Dim VarList As New List(Of String) From {"[BS]", "[DEL]", "[DC1]", "[DC2]", "[DC3]", "[DC4]"}
        For VarCode As Integer = 1 To 127
            If ISO.AIC(Chr(VarCode)) <> 0 Then VarList.Add(Chr(VarCode))
        Next
        Return VarList
    End Function

    <Fact>
    Public Sub Encoding_GivesEvenParityCodes()
        Assert.Equal(&HB1L, ISO.AIC("1"))
        Assert.Equal(&HC3L, ISO.AIC("C"))
        Assert.Equal(&H2EL, ISO.AIC("."))
        Assert.Equal(&H88L, ISO.AIC("[BS]"))
        Assert.Equal(&H93L, ISO.AIC("[DC3]"))
        For Each VarChar As String In Listed()
            Dim VarBits As String = Convert.ToString(ISO.AIC(VarChar), 2)
            ' Removing the zeros leaves the one bits, and an even count means even parity; &HB1 is
            ' 10110001, which has four ones.
            Assert.True(VarBits.Replace("0", "").Length Mod 2 = 0, "odd parity for " & VarChar)
        Next
    End Sub

    <Fact>
    Public Sub Decoding_GivesEachCharacterBack()
        For Each VarChar As String In Listed()
            ' CR and LF are skipped because the newline codes decode to vbCrLf rather than to a
            ' single character.
            If VarChar <> vbCr And VarChar <> vbLf Then Assert.Equal(VarChar, ISO.IAC(ISO.AIC(VarChar)))
        Next
        Assert.Equal(vbCrLf, ISO.IAC(&HA))
        Assert.Equal(vbCrLf, ISO.IAC(&H8D))
    End Sub

    <Fact>
    Public Sub UnknownInput_GivesZeroOrPlaceholder()
        Assert.Equal(0L, ISO.AIC(""))
        Assert.Equal(0L, ISO.AIC("a"))
        Assert.Equal(0L, ISO.AIC("!"))
        ' &H31 is 00110001, which has three ones and so odd parity; it is not a listed code and
        ' decodes to the placeholder.
        Assert.Equal("[***]", ISO.IAC(&H31))
        Assert.Equal("", ISO.IAC(0))
    End Sub
End Class
