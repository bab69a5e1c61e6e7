''' <summary>
''' Loads robot types and their grips from a DAO database into module-wide collections when
''' Initialize is called. Each row adds its Type to RobotTypes and its comma-separated grips to that
''' type's collection in RobotGrips, so rows that share a Type merge their grips.
''' </summary>
Module basRobotData

    Private RobotDataRCS As DAO.Recordset
    Public RobotTypes As New Collection
    Public RobotGrips As New Dictionary(Of String, Collection)
    Public Sub Initialize()
        Dim Db As DAO.Database, _
        Engine As DAO.DBEngine, _
        CRD As String, g() As String, gi As String, Grips As Collection, i As Integer, _
        TypeF As String, GripText As String

        CRD = fso.GetParentFolderName(gAppPath) & "\Codes\Robot Data.cmb"
        ' The Codes folder beside the application folder is tried first, then the application
        ' folder itself.
        If Not fso.FileExists(CRD) Then CRD = gAppPath & "\Robot Data.cmb"
        If fso.FileExists(CRD) Then
            Engine = New DAO.DBEngine
            Db = Engine.OpenDatabase(CRD, False, True)
            RobotDataRCS = Db.OpenRecordset("Robot Data", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not RobotDataRCS.EOF
                TypeF = CStr(RobotDataRCS.Fields("Type").Value)
                RobotTypes.Add(TypeF)
                If RobotGrips.ContainsKey(TypeF) Then
                    Grips = RobotGrips(TypeF)
                Else
                    Grips = New Collection
                    RobotGrips.Add(TypeF, Grips)
                End If
                ' A null Grip becomes an empty string, which Split turns into one empty entry, so
                ' the type still gets one blank grip.
                GripText = If(IsDBNull(RobotDataRCS.Fields("Grip").Value), "", CStr(RobotDataRCS.Fields("Grip").Value))
                g = Split(GripText, ",")
                For i = 0 To g.Length - 1
                    gi = g(i)
                    Grips.Add(gi.Trim)
                Next
                RobotDataRCS.MoveNext()
            Loop
        Else
            MsgBox("File not found" & vbNewLine & CRD, MsgBoxStyle.Critical)
            End
        End If
    End Sub
End Module
