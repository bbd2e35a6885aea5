' Translates a column name made of ANALISISE followed by a number from 1 to 60 into that number,
' returned as a string, through one case-insensitive Select Case.
Imports System.Data.SqlClient
Imports DraviFen.AccesoDatos
Imports DraviFen.Comercial.GenDocumentoBD

Partial Public Class GenDocumento

    ''' <summary>
    ''' Returns the suffix as text. For example, "analisise7" is upper-cased to "ANALISISE7" and
    ''' yields "7". Any other input, such as "ANALISISE61" or "ANALISISE07", matches no case, so the
    ''' function returns Nothing.
    ''' </summary>
    Public Function GetColumnNumber(ByVal Column As String) As String

        ' Left unassigned so that an unmatched column leaves it as Nothing; each Case assigns an
        ' Integer literal that Visual Basic converts implicitly to String, which compiles only
        ' with Option Strict off.
        Dim Result As String

        ' UCase makes the comparison case-insensitive, so the Case labels must stay in upper case
        ' for any of them to match.
        Select Case UCase(Column)

            ' Each label is an exact string match and the number is never parsed from the text, so
            ' supporting another column means adding its own Case.
            Case "ANALISISE1"
                Result = 1
            Case "ANALISISE2"
                Result = 2
            Case "ANALISISE3"
                Result = 3
            Case "ANALISISE4"
                Result = 4
            Case "ANALISISE5"
                Result = 5
            Case "ANALISISE6"
                Result = 6
            Case "ANALISISE7"
                Result = 7
            Case "ANALISISE8"
                Result = 8
            Case "ANALISISE9"
                Result = 9
            Case "ANALISISE10"
                Result = 10
            Case "ANALISISE11"
                Result = 11
            Case "ANALISISE12"
                Result = 12
            Case "ANALISISE13"
                Result = 13
            Case "ANALISISE14"
                Result = 14
            Case "ANALISISE15"
                Result = 15
            Case "ANALISISE16"
                Result = 16
            Case "ANALISISE17"
                Result = 17
            Case "ANALISISE18"
                Result = 18
            Case "ANALISISE19"
                Result = 19
            Case "ANALISISE20"
                Result = 20
            Case "ANALISISE21"
                Result = 21
            Case "ANALISISE22"
                Result = 22
            Case "ANALISISE23"
                Result = 23
            Case "ANALISISE24"
                Result = 24
            Case "ANALISISE25"
                Result = 25
            Case "ANALISISE26"
                Result = 26
            Case "ANALISISE27"
                Result = 27
            Case "ANALISISE28"
                Result = 28
            Case "ANALISISE29"
                Result = 29
            Case "ANALISISE30"
                Result = 30
            Case "ANALISISE31"
                Result = 31
            Case "ANALISISE32"
                Result = 32
            Case "ANALISISE33"
                Result = 33
            Case "ANALISISE34"
                Result = 34
            Case "ANALISISE35"
                Result = 35
            Case "ANALISISE36"
                Result = 36
            Case "ANALISISE37"
                Result = 37
            Case "ANALISISE38"
                Result = 38
            Case "ANALISISE39"
                Result = 39
            Case "ANALISISE40"
                Result = 40
            Case "ANALISISE41"
                Result = 41
            Case "ANALISISE42"
                Result = 42
            Case "ANALISISE43"
                Result = 43
            Case "ANALISISE44"
                Result = 44
            Case "ANALISISE45"
                Result = 45
            Case "ANALISISE46"
                Result = 46
            Case "ANALISISE47"
                Result = 47
            Case "ANALISISE48"
                Result = 48
            Case "ANALISISE49"
                Result = 49
            Case "ANALISISE50"
                Result = 50
            Case "ANALISISE51"
                Result = 51
            Case "ANALISISE52"
                Result = 52
            Case "ANALISISE53"
                Result = 53
            Case "ANALISISE54"
                Result = 54
            Case "ANALISISE55"
                Result = 55
            Case "ANALISISE56"
                Result = 56
            Case "ANALISISE57"
                Result = 57
            Case "ANALISISE58"
                Result = 58
            Case "ANALISISE59"
                Result = 59
            Case "ANALISISE60"
                ' Sixty is the highest name recognised; with no Case Else, anything beyond it
                ' falls through with Result still Nothing.
                Result = 60

        End Select

        ' Callers receive a string such as "12", or Nothing when the column was not recognised.
        Return Result

    End Function

End Class
