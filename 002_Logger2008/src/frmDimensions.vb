''' <summary>
''' The dimensions of the line: each robot's coordinates (name, type, position index, location)
''' as the simulator reads them from the .cmgx (Coordinates/RobotCoordinates[@Index]/Coordinate,
''' ReadCoordinatesFromCmgx). Without them in the .cmgx it offers those frmCoordinates read from
''' the .cmex. OK writes them back and marks the line "Commited".
''' </summary>
Public Class frmDimensions
    Private Sub frmDimensions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gTR("Dimensions")
        cmdOK.Text = gTR("OK")
        cmdCancel.Text = gTR("Cancel")
        With grdCoordinates.Columns
            .Clear()
            For Each s As String In Split("Robot,Name,Type,PositionIndex,Location", ",")
                .Add(s, gTR(s))
            Next
        End With
        If gDoc.DocumentElement.SelectSingleNode("Coordinates") IsNot Nothing Then ReadCoordinatesFromCmgx()
        Dim robots As List(Of clsNodeInfo) = GetNodeInfosOfXmlName("Robot", Nothing, False, "")
        For Each ni As clsNodeInfo In Coordinates.Keys
            For Each c As Coordinate In Coordinates(ni).Values
                grdCoordinates.Rows.Add(robots.IndexOf(ni) + 1, c.Name, CInt(c.Type), c.PositionIndex, c.Location)
            Next
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim root As Xml.XmlElement = gDoc.DocumentElement
        Dim xc As Xml.XmlElement = root.SelectSingleNode("Coordinates")
        If xc IsNot Nothing Then root.RemoveChild(xc)
        xc = root.AppendChild(gDoc.CreateElement("Coordinates"))
        For Each r As DataGridViewRow In grdCoordinates.Rows
            If r.IsNewRow Then Continue For
            Dim ix As String = CStr(Val(r.Cells(0).Value))
            Dim xr As Xml.XmlElement = xc.SelectSingleNode("RobotCoordinates[@Index='" & ix & "']")
            If xr Is Nothing Then
                xr = xc.AppendChild(gDoc.CreateElement("RobotCoordinates"))
                xr.SetAttribute("Index", ix)
            End If
            Dim x As Xml.XmlElement = xr.AppendChild(gDoc.CreateElement("Coordinate"))
            x.SetAttribute("Name", CStr(r.Cells(1).Value))
            x.SetAttribute("Type", CStr(Val(r.Cells(2).Value)))
            x.SetAttribute("PositionIndex", CStr(Val(r.Cells(3).Value)))
            x.SetAttribute("Location", CStr(Val(r.Cells(4).Value)))
        Next
        CType(gCleaningLine.Tag, clsNodeInfo).XmlElement.SetAttribute("Commited", "1")
        gDoc.Save(CurrentPath())
        ReadCoordinatesFromCmgx()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
