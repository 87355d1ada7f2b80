''' <summary>
''' Converts between single characters or bracketed control-code names and 8-bit codes, in both
''' directions. Each code is the character's 7-bit ASCII value, with bit 7 added whenever that value
''' has an odd number of one bits, so every code in the tables holds an even count of ones. AIC
''' encodes and IAC decodes, and the two tables mirror each other except for line endings. Neither
''' method keeps any state, so they can be called in any order.
''' </summary>
Public Class ClsISO

#Region "ISO Character"

    ''' <summary>
    ''' Maps one input token to its code by direct lookup. For example "1" is ASCII &amp;H31, which
    ''' has three one bits, so &amp;H80 is added to give &amp;HB1 (177); "3" is &amp;H33, which
    ''' already has four one bits, so it stays &amp;H33. The result is returned as a Long but always
    ''' fits in one byte.
    ''' </summary>
    Public Function AIC(ByVal Var As String) As Long
        Select Case Var
            Case "0"
                Return &H30 '48
            Case "1"
                Return &HB1 '177
            Case "2"
                Return &HB2 '178
            Case "3"
                Return &H33 '51
            Case "4"
                Return &HB4 '180
            Case "5"
                Return &H35 '53
            Case "6"
                Return &H36 '54
            Case "7"
                Return &HB7 '183
            Case "8"
                Return &HB8 '184
            Case "9"
                Return &H39 '57
            Case "A"
                Return &H41 '65
            Case "B"
                Return &H42 '66
            Case "C"
                Return &HC3 '195
            Case "D"
                Return &H44 '68
            Case "E"
                Return &HC5 '197
            Case "F"
                Return &HC6 '198
            Case "G"
                Return &H47 '71
            Case "H"
                Return &H48 '72
            Case "I"
                Return &HC9 '201
            Case "J"
                Return &HCA '202
            Case "K"
                Return &H4B '75
            Case "L"
                Return &HCC '204
            Case "M"
                Return &H4D '77
            Case "N"
                Return &H4E '78
            Case "O"
                Return &HCF '207
            Case "P"
                Return &H50 '80
            Case "Q"
                Return &HD1 '209
            Case "R"
                Return &HD2 '210
            Case "S"
                Return &H53 '83
            Case "T"
                Return &HD4 '212
            Case "U"
                Return &H55 '85
            Case "V"
                Return &H56 '86
            Case "W"
                Return &HD7 '215
            Case "X"
                Return &HD8 '216
            Case "Y"
                Return &H59 '89
            Case "Z"
                Return &H5A '90
            ' Control characters are passed as whole bracketed names such as "[DEL]", not as the
            ' control character itself. The caller must split input so that these names stay in
            ' one piece.
            Case "[DEL]"
                Return &HFF '255
            ' An empty string gives 0, the same value as an unknown token in Case Else. The caller
            ' cannot tell the two cases apart from the result.
            Case ""
                Return 0 '0
            Case "[BS]"
                Return &H88 '136
            Case vbTab
                Return &H9 '9
            ' A bare CR and a bare LF both encode to &H0A. A two-character vbCrLf string matches
            ' neither case and falls through to 0, so line endings should be passed one character
            ' at a time.
            Case vbLf, vbCr
                Return &HA '10 LF
            ' Space is &H20, which has a single one bit, so it becomes &HA0 (160).
            Case " " 'Space
                Return &HA0 '160
            Case "%"
                Return &HA5 '165
            Case "("
                Return &H28 '40
            Case ")"
                Return &HA9 '169
            Case "+"
                Return &H2B '43
            Case "-"
                Return &H2D '45
            Case ":"
                Return &H3A '58
            Case "/"
                Return &HAF '175
            Case "."
                Return &H2E '46
            Case "#"
                Return &HA3 '163
            Case "$"
                Return &H24 '36
            Case "&"
                Return &HA6 '166
            Case "'"
                Return &H27 '39
            Case "*"
                Return &HAA '170
            Case ","
                Return &HAC '172
            Case ";"
                Return &HBB '187
            Case "<"
                Return &H3C '60
            Case "="
                Return &HBD '189
            Case ">"
                Return &HBE '190
            Case "?"
                Return &H3F '63
            Case "@"
                Return &HC0 '192
            Case """"
                Return &H22 '34
            Case "["
                Return &HDB '219
            Case "]"
                Return &HDD '221
            Case "[DC1]"
                Return &H11 '17
            Case "[DC2]"
                Return &H12 '18
            Case "[DC3]"
                Return &H93 '147
            Case "[DC4]"
                Return &H14 '20
            ' Any token not listed, including multi-character text and lower-case letters under
            ' binary comparison, encodes to 0.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Reverses AIC by lookup on the code. Codes that carry bit 7 are only recognised in their
    ''' even-count form, so a value whose top bit is missing or wrong, such as &amp;H31, falls to
    ''' Case Else.
    ''' </summary>
    Public Function IAC(ByVal Var As Long) As String
        Select Case Var
            ' Zero decodes to an empty string, so a zero code adds nothing when the results are
            ' joined.
            Case &H0
                Return ""
            Case &H9
                Return vbTab
            ' LF decodes to a full vbCrLf, not a bare LF. An encode then decode of a single vbLf
            ' or vbCr therefore gives back two characters.
            Case &HA
                Return vbCrLf
            ' &H8D is CR (&H0D, three one bits) with bit 7 set. AIC never produces this code,
            ' because it encodes CR as &H0A. It still decodes to vbCrLf here, so both line-ending
            ' codes read back the same way.
            Case &H8D
                Return vbCrLf
            Case &H88
                Return "[BS]"
            Case &HA0
                Return " "
            Case &HA5
                Return "%"
            Case &H28
                Return "("
            Case &HA9
                Return ")"
            Case &H2B
                Return "+"
            Case &H2D
                Return "-"
            Case &H3A
                Return ":"
            Case &HAF
                Return "/"
            Case &H2E
                Return "."
            Case &HA3
                Return "#"
            Case &H24
                Return "$"
            Case &HA6
                Return "&"
            Case &H27
                Return "'"
            Case &HAA
                Return "*"
            Case &HAC
                Return ","
            Case &HBB
                Return ";"
            Case &H3C
                Return "<"
            Case &HBD
                Return "="
            Case &HBE
                Return ">"
            Case &H3F
                Return "?"
            Case &HC0
                Return "@"
            Case &H22
                Return """"
            Case &HDB
                Return "["
            Case &HDD
                Return "]"
            Case &H11
                Return "[DC1]"
            Case &H12
                Return "[DC2]"
            Case &H93
                Return "[DC3]"
            Case &H14
                Return "[DC4]"
            ' &H7F has seven one bits, so DEL becomes &HFF once bit 7 is added.
            Case &HFF
                Return "[DEL]"
            Case &H30
                Return "0"
            Case &HB1
                Return "1"
            Case &HB2
                Return "2"
            Case &H33
                Return "3"
            Case &HB4
                Return "4"
            Case &H35
                Return "5"
            Case &H36
                Return "6"
            Case &HB7
                Return "7"
            Case &HB8
                Return "8"
            Case &H39
                Return "9"
            Case &H41
                Return "A"
            Case &H42
                Return "B"
            Case &HC3
                Return "C"
            Case &H44
                Return "D"
            Case &HC5
                Return "E"
            Case &HC6
                Return "F"
            Case &H47
                Return "G"
            Case &H48
                Return "H"
            Case &HC9
                Return "I"
            Case &HCA
                Return "J"
            Case &H4B
                Return "K"
            Case &HCC
                Return "L"
            Case &H4D
                Return "M"
            Case &H4E
                Return "N"
            Case &HCF
                Return "O"
            Case &H50
                Return "P"
            Case &HD1
                Return "Q"
            Case &HD2
                Return "R"
            Case &H53
                Return "S"
            Case &HD4
                Return "T"
            Case &H55
                Return "U"
            Case &H56
                Return "V"
            Case &HD7
                Return "W"
            Case &HD8
                Return "X"
            Case &H59
                Return "Y"
            Case &H5A
                Return "Z"
            ' Any unlisted code, including the odd-count form of a listed character, returns the
            ' marker "[***]" instead of raising an error. Callers can search the output for this
            ' marker to spot bytes that did not decode.
            Case Else
                Return "[***]"
        End Select
    End Function

#End Region

End Class
