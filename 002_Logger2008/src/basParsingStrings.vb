' Turns a user-typed list of numbers and ranges such as "1-3, 7" into a list of integers.
' cleanRangeString first trims the text and removes spaces around commas and dashes, and then
' parseRangeString splits on commas and expands each range.
Imports Microsoft.VisualBasic
Module basParsingStrings

    ''' <summary>
    ''' Returns Nothing and sets feedBack when a range has a zero or unreadable bound or reaches
    ''' outside 1 to 255; for example, "3-5,8" gives 3,4,5,8.
    ''' </summary>
    Public Function parseRangeString(ByVal range As String, ByRef feedBack As String) As List(Of Integer)

        range = cleanRangeString(range)

        Dim k As New List(Of Integer)

        Dim i As Integer
        i = 0


        Dim x As String
        For Each x In Split(range, ",").ToList()

            i = InStr(x, "-")
            If i > 0 Then
                Dim b() As String
                b = Split(x, "-")

                Dim e As Integer
                e = 0
                Dim c As Integer
                c = 0

                ' Only the first two parts are read, so "1-2-3" is treated as 1-2.
                Integer.TryParse(b(0), e)
                Integer.TryParse(b(1), c)

                If e = 0 Or c = 0 Then
                    feedBack = "Not a valid range string " & range
                    Return Nothing
                End If

                Dim v As Integer
                ' A reversed range such as "5-3" runs no iterations and adds nothing.
                For v = e To c
                    If v < 1 Or v > 255 Then
                        feedBack = "Not a valid range string " & range
                        Return Nothing
                    End If
                    k.Add(v)
                Next

            Else
                ' A single number is added without the 1 to 255 check, and unreadable entries are
                ' silently dropped.
                If Integer.TryParse(x, i) Then
                    k.Add(i)
                End If
            End If
        Next

        Return k
    End Function

    ''' <summary>
    ''' For example, " 1 - 3 , 5," becomes "1 - 3 , 5" after the trim and comma removal, and then
    ''' "1-3,5".
    ''' </summary>
    Public Function cleanRangeString(ByVal range As String) As String
        range = range.Trim

        If range.EndsWith(",") Then range = Left(range, range.Length - 1)

        ' One pass turns each pair of spaces into one, so longer runs are only shortened.
        range = Replace(range, "  ", " ")
        Dim ra() As String
        ' Gives the separators "," and "-", whose neighbouring single spaces are removed below.
        ra = Split(", -", " ")

        Dim i As Integer
        Dim r As String
        i = 0
        While i < ra.Length
            r = ra(i)
            range = Replace(range, r & " ", r)
            range = Replace(range, " " & r, r)
            i += 1
        End While
        Return range

    End Function
End Module
