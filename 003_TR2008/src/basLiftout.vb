''' <summary>
''' Builds the 254-step liftout speed table for a robot type and writes it out as an HTML page. The
''' printout asks GetMaxSpeedForLiftoutOfCurrentRobot for the top speed of the type held in the
''' element's "T" attribute, then passes it to RobotLiftoutSpeeds. The speed array and the two HTML
''' string builders are module-level fields that are rebuilt on each call.
''' </summary>
Module basLiftout

    Dim Speeds() As Double
    Dim sb As New System.Text.StringBuilder
    Dim se As New System.Text.StringBuilder

    ''' <summary>
    ''' compute the Robot Liftout Speed Vector, the caller has to check the correct dimension of Spd
    ''' </summary>
    ''' <param name="MaxS">100/50(RC01F) 20(RC01)</param>
    ''' <returns>the liftout speeds</returns>
    ''' <remarks></remarks>
    Public Function RobotLiftoutSpeeds(Optional ByVal MaxS As Integer = 50) As Double()

        ' Index 0 is never set and stays 0, so valid speed numbers run from 1 to 254.
        ReDim Speeds(0 To 254)
        Dim k As Integer
        Dim f As Double
        Speeds(1) = 0.2
        Speeds(254) = MaxS
        ' For 100 the curve runs from 0.2 to 20 with ratio 10^(2/253), so it overwrites the 100
        ' preset above, and then every entry is scaled by 5. That gives 1 at index 1 and 100 at
        ' index 254.
        If MaxS = 100 Then
            f = 10 ^ (Math.Log10(100) / 253)
            For k = 2 To 254
                Speeds(k) = Speeds(k - 1) * f
            Next
            For k = 1 To 254
                Speeds(k) = Speeds(k) * 5
            Next
        Else
            ' Geometric steps from 0.2 to MaxS, for example (50/0.2)^(1/253) is about 1.022 per
            ' step when MaxS is 50.
            f = 10 ^ (Math.Log10(Speeds(254) / Speeds(1)) / 253)
            For k = 2 To 254
                Speeds(k) = Speeds(k - 1) * f
            Next
        End If
        ' Index 1 is left unrounded because it is already exact, either 0.2 or 1.
        For k = 2 To 254
            Speeds(k) = Math.Round(Speeds(k), 3)
        Next


        Return Speeds
    End Function

    Public Function GetMaxSpeedForLiftoutOfCurrentRobot(ByVal Type As String) As Integer

        ' Any type not listed below, "External Liftout" included, keeps this 50.
        GetMaxSpeedForLiftoutOfCurrentRobot = 50
        Select Case Type
            Case "RC01", "RN30CL"
                GetMaxSpeedForLiftoutOfCurrentRobot = 20
            Case "RC01F"
                GetMaxSpeedForLiftoutOfCurrentRobot = 100
            Case "External Liftout"
        End Select

    End Function

    ''' <summary>
    ''' Creates an HTML File with the current table of the Liftout Speeds
    ''' </summary>
    ''' <param name="rx">node for the liftout speed vector</param>
    ''' <param name="Title">Suggested File Name</param>
    ''' <returns>Title.html that is reference in the caller procedure</returns>
    ''' <remarks>the two globals sb se are the stringbuilders used for the HTML file</remarks>
    Public Function RobotLiftoutSpeedsPrintout(ByVal rx As Xml.XmlElement, ByVal Title As String) As String

        sb = New Text.StringBuilder
        se = New Text.StringBuilder
        ' creates the HTML Output File
        sb.AppendLine("<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.1//EN' 'http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd'>")
        sb.AppendLine("<html xmlns='http://www.w3.org/1999/xhtml' >")
        sb.AppendLine("<head>")
        sb.AppendLine("")
        sb.AppendLine("<title>" & gTR("List Lift Out Speeds") & "</title>")
        sb.AppendLine("</head>")
        sb.AppendLine("<body style ='font-family:Verdana'>")
        sb.AppendLine("<h3>" & Title & "</h3>")
        ' Starts the Table
        sb.AppendLine("<table style='width: 100%' cellpadding='2' cellspacing='0' border=1>")
        sb.AppendLine("<tr>")

        ' There are six Spd/mm/s column pairs per row.
        For j As Integer = 1 To 6
            sb.AppendLine("<td align=right width=8%><strong>Spd</strong></td>")
            sb.AppendLine("<td align=right width=8%><strong>mm/s</strong></td>")
        Next
        sb.AppendLine("</tr>")

        Dim t As String
        Dim tbg As String
        Dim Spd() As Double = RobotLiftoutSpeeds(GetMaxSpeedForLiftoutOfCurrentRobot(rx.GetAttribute("T")))
        tbg = "papayawhip"
        ' add values
        Dim rows As Integer = 43
        Dim s As Integer = 0
        ' The numbering runs down the columns, so cell (k, j) shows speed (j-1)*43+k. Row 1 column
        ' 2, for instance, is speed 44. The 258 cells cover speeds 1 to 254.
        For k As Integer = 1 To rows
            sb.AppendLine("<tr>")
            For j As Integer = 1 To 6
                ' The colour flips on every cell, and an even six cells make up each row, so the
                ' colours form vertical stripes.
                If tbg = "papayawhip" Then tbg = "lightcyan" Else tbg = "papayawhip"
                s = (j - 1) * rows + k
                ' Cells 255 to 258 fall past the end of the table and are left blank.
                If s < 255 Then
                    t = Format(Spd(s), "0.00")
                Else : t = "&nbsp;"
                End If
                sb.AppendLine("<td align=right style='background-color:" & tbg & "'>" & s & "</td>")
                sb.AppendLine("<td align=right style='background-color:" & tbg & "'>" & t & "</td>")
            Next
            sb.AppendLine("</tr>")
        Next
        se.AppendLine("</table>")
        se.AppendLine("<p>" & gTR("This file was produced by") & " 'TR2008' " & Now.ToString)
        se.AppendLine("</body>")
        se.AppendLine("</html>")
        sb.Append(se.ToString)

        ' write to disk
        Dim fn As String = gAppPath & "\" & Title & ".html"
        ' This is the subfolder that Initialize creates at startup.
        If Meridian Then fn = gAppPath & "\Temp Meridian\" & Title & ".html"
        Try
            Dim ts As Scripting.TextStream = fso.OpenTextFile(fn, Scripting.IOMode.ForWriting, True)
            ts.Write(sb.ToString)
            ts.Close()
        Catch ex As Exception
            ' The path is returned even when the write fails.
            MsgBox(ex.Message)
        End Try

        Return fn

    End Function

End Module
