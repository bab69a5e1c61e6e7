''' <summary>
''' The line view: every position of the line with its baskets (green, red with a remark, yellow
''' without a number, as in the tree), the robots with their status and the instruments with
''' their latest values, red when they do not answer. It sets gGraphics while it is open.
''' </summary>
Public Class frmGraphics
    Const W As Integer = 110, H As Integer = 56, Gap As Integer = 8

    Private Sub frmGraphics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        gGraphics = Me
        SetPosition(Me)
        Translator()
        tmrRefresh.Start()
    End Sub

    Private Sub frmGraphics_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)
    End Sub

    Private Sub frmGraphics_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        tmrRefresh.Stop()
        If gGraphics Is Me Then gGraphics = Nothing
    End Sub

    Friend Sub Translator()
        Me.Text = gTR("Graphics")
        pnlLine.Invalidate()
    End Sub

    ''' <summary>
    ''' Instruments of the tree asked again for a value (frmLogger.checkInstruments marks them with
    ''' Single.MaxValue) that have not answered since.
    ''' </summary>
    Friend Function InstrumentsNotResponding() As List(Of clsNodeInfo)
        Return GetNodeInfosOfXmlName("Instrument", Nothing, False, "").FindAll(Function(ni) ni.CurrentValue = Single.MaxValue)
    End Function

    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        pnlLine.Invalidate()
    End Sub

    Private Sub pnlLine_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLine.Resize
        pnlLine.Invalidate()
    End Sub

    Private Sub pnlLine_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlLine.Paint
        If gDoc Is Nothing Then Exit Sub
        Dim g As Graphics = e.Graphics
        g.TranslateTransform(pnlLine.AutoScrollPosition.X, pnlLine.AutoScrollPosition.Y)
        Dim perRow As Integer = Math.Max(1, (pnlLine.ClientSize.Width - Gap) \ (W + Gap))
        Dim i As Integer = 0
        For Each ni As clsNodeInfo In GetNodeInfosOfXmlName("Position", Nothing, False, "")
            Dim r As New Rectangle(Gap + (i Mod perRow) * (W + Gap), Gap + (i \ perRow) * (H + Gap), W, H)
            Dim c As Color = Color.Gainsboro, s As String = ni.Node.Text
            If ni.Baskets.Count > 0 Then
                Dim b As Basket = ni.Baskets(0)
                c = Color.LightGreen
                If b.Remark Then c = Color.Salmon
                If b.Number < 0 Then c = Color.Khaki
                For Each b In ni.Baskets
                    s &= vbCrLf & gTR("Basket") & " " & b.Number
                Next
            End If
            Box(g, r, c, s)
            i += 1
        Next
        Dim y As Integer = Gap + ((i + perRow - 1) \ perRow) * (H + Gap) + Gap
        i = 0
        For Each ni As clsNodeInfo In GetNodeInfosOfXmlName("Robot", Nothing, False, "")
            Box(g, New Rectangle(Gap + i * (W + Gap), y, W, H \ 2), If(ni.Baskets.Count > 0, Color.LightGreen, Color.LightSteelBlue), ni.Node.Text)
            i += 1
        Next
        If i > 0 Then y += H \ 2 + 2 * Gap
        Dim silent As List(Of clsNodeInfo) = InstrumentsNotResponding()
        ' The tree's instruments, as a Synchronize with FSA file leaves them.
        For Each ni As clsNodeInfo In GetNodeInfosOfXmlName("Instrument", Nothing, False, "")
            Dim t As String = NodesByXml(ni.XmlElement).Text
            If silent.Contains(ni) Then t &= " (" & gTR("not responding") & ")"
            g.DrawString(t, Me.Font, If(silent.Contains(ni), Brushes.Red, Brushes.Black), Gap, y)
            y += Me.Font.Height + 2
        Next
        pnlLine.AutoScrollMinSize = New Size(0, y)
    End Sub

    Private Sub Box(ByVal g As Graphics, ByVal r As Rectangle, ByVal c As Color, ByVal s As String)
        Using b As New SolidBrush(c)
            g.FillRectangle(b, r)
        End Using
        g.DrawRectangle(Pens.Gray, r)
        g.DrawString(s, Me.Font, Brushes.Black, New RectangleF(r.X + 2, r.Y + 2, r.Width - 4, r.Height - 4))
    End Sub
End Class
