' Shows the Operators table in an editable grid and writes each cell edit straight back to the
' table through one DAO dynaset recordset, opened when the form is created. Every handler shares
' that recordset r: LoadGrid walks it to rebuild the rows, CellEndEdit and cmdRem_Click seek it by
' the record ID kept in each cell's Tag, cmdAdd_Click appends to it, and FormClosed closes it.
' Grid columns follow the recordset fields with the ID field skipped, so grid column n is saved to
' recordset field n+1.
Imports dao

Public Class frmOperators
    ''' <summary>
    ''' The recordset is opened while the form is being constructed, so gDB must already be open
    ''' before the form is created.
    ''' </summary>
    Dim r As Recordset = gDB.OpenRecordset("SELECT * FROM Operators ORDER BY ID", RecordsetTypeEnum.dbOpenDynaset)
    Dim cc As New List(Of Object)

    Private Sub Me_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        r.Close()
        Me.Dispose()
    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)
    End Sub

    Private Sub Loader(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(Me)
        ' The tagged controls are kept in cc so that Translate can retranslate them later without
        ' searching the form again.
        cc = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
        TagTranslator(cc)
        LoadGrid()
        If Not gExec Then Me.MinimumSize = New Size(100, 100)
        Dim s As String = gTR("Passwords are encrypted.") + vbCrLf
        s &= gTR("If an operator looses his/her password, the Supervisor can set it to 'password'.") + vbCrLf
        s &= gTR("This will force the operator to define a new password on next Login.") + vbCrLf
        s &= gTR("Trying to set the Password to anything else than 'password' will be refused.")
        ToolTip1.SetToolTip(Label1, s)

    End Sub

    Sub Translate()

        ' Errors are skipped so that a control whose Tag is Nothing does not stop the loop. The
        ' grid is then reloaded so its column headers pick up the new translations.
        On Error Resume Next
        For Each c As Control In cc
            c.Text = gTR(c.Tag.ToString)
        Next
        LoadGrid()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub LoadGrid()
        ' cRow starts at -1 so that the first row added becomes row 0.
        Dim cRow As Integer = -1
        Dim cID As Long
        Dim cCol As Integer = 0, s As String
        Dim tt As String

        tt = gTR("Only the first two fields are required.") + vbCrLf
        tt &= gTR("Password length minimum 4 characters.")
        tt &= vbCrLf + gTR("Login name length minimum 4 characters.")
        Label1.Text = tt

        With dtaBox
            ' Setting ColumnCount to 0 removes all existing columns and rows, so LoadGrid can be
            ' called again after edits, deletes and adds.
            .RowCount = 1
            .ColumnCount = 0
            .AllowUserToAddRows = False
            For Each f As Field In r.Fields
                If f.Name <> "Id" Then
                    s = f.Name
                    .Columns.Add(s, gTR(s))

                End If
            Next

            ResizeGrid()
            r.MoveFirst()
            While Not r.EOF
                s = r.Fields("[Login name]").Value.ToString
                ' The operators named exactly "Operator Opening" and "Operator Closing" are hidden.
                If s <> "Operator Opening" AndAlso s <> "Operator Closing" Then
                    .Rows.Add()
                    cRow += 1
                    cCol = 0
                    ' Each cell in the row stores the record's ID in its Tag, so a record with ID
                    ' 7 gives Tag 7 to every cell in its row. Later edits and deletes use this Tag
                    ' to find the record.
                    cID = CLng(r.Fields("ID").Value)
                    For Each f As Field In r.Fields
                        If f.Name <> "Id" Then
                            s = f.Value.ToString
                            Dim ccell As DataGridViewCell = dtaBox(cCol, cRow)
                            ccell.Tag = cID
                            ccell.Value = s
                            cCol += 1
                        End If
                    Next
                End If
                r.MoveNext()
            End While
        End With

    End Sub
    Private Sub dtaBox_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dtaBox.CellBeginEdit
        'if it is the column "PasswordChanged" user cannot edit
        If dtaBox.Columns(e.ColumnIndex).Name = "PasswordChanged" Then e.Cancel = True

    End Sub
    Private Sub dtaBox_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dtaBox.CellEndEdit
        Dim ccell As DataGridViewCell = dtaBox(e.ColumnIndex, e.RowIndex)
        Dim s As String
        If Not ccell Is Nothing Then
            s = ""
            If ccell.Value IsNot Nothing Then s = ccell.Value.ToString
            ' FindFirst moves the shared recordset onto the record behind the edited row before it
            ' is changed.
            r.FindFirst("Id = " & CLng(ccell.Tag))
            ' Any edit in grid column 1 is replaced by the literal "password", as the tooltip
            ' describes. The cell is also updated to show this value.
            If e.ColumnIndex = 1 Then
                s = "password"
                ccell.Value = s
            End If
            Try
                With r
                    .Edit()
                    ' The +1 skips the ID field, so an edit in grid column 0 is written to
                    ' recordset field 1.
                    .Fields(e.ColumnIndex + 1).Value = s
                    .Update(1)
                End With
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                ' If saving fails, the pending edit is cancelled and the cell is reset to the
                ' value still held in the recordset.
                If r.Updatable Then r.CancelUpdate(1)
                ccell.Value = r.Fields(e.ColumnIndex + 1).Value
            End Try
        End If
    End Sub

    Private Sub cmdRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRem.Click
        If dtaBox.CurrentRow Is Nothing Then Exit Sub
        Dim cellid As Long
        Dim cellName As String
        If Not dtaBox.CurrentCell Is Nothing Then
            cellid = CLng(dtaBox.CurrentCell.Tag)
            ' cellName is the text of whichever cell is current, so the log may show a field other
            ' than the login name.
            cellName = dtaBox.CurrentCell.Value.ToString
            r.FindFirst("Id = " & cellid)
            If Not r.NoMatch Then
                Try
                    r.Delete()
                    LoadGrid()
                    LogEvent("Success removing operator id = " & cellid & ", name = " & cellName)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    LogEvent("Failure removing operator id = " & cellid & ", name = " & cellName & vbCrLf & ex.Message)
                End Try
            End If
        End If
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        With r
            .AddNew()
            ' A new operator starts with a translated placeholder login name and the password
            ' "password", so the operator must choose a new password at the next login.
            .Fields("[Login name]").Value = gTR("Login Name")
            .Fields("Password").Value = "password"
            Try
                .Update(1)
                ' MoveLast moves to the newly added record at the end of the dynaset so that its
                ' ID can be logged.
                .MoveLast()
                LogEvent("Success adding operator id = " & .Fields("ID").Value.ToString)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                LogEvent("Failure adding operator" & vbCrLf & ex.Message)
            End Try
        End With
        LoadGrid()
        ' Selects the first cell of the last grid row, where the new operator is expected to
        ' appear after the reload.
        dtaBox.Rows(dtaBox.Rows.Count - 1).Cells(0).Selected = True
    End Sub

    Private Sub frmOperators_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeGrid()
    End Sub

    Private Sub ResizeGrid()
        'gives more space to the passwordChanged column
        If dtaBox.Columns.Count > 0 Then
            ' 100 pixels are held back and the rest is split evenly: with a width of 700 and 4
            ' columns, each column is (700-100)\4 = 150 wide, and PasswordChanged gets 200.
            Dim w As Integer = (dtaBox.ClientSize.Width - 100) \ dtaBox.Columns.Count

            For Each c As DataGridViewColumn In dtaBox.Columns
                c.Width = w
                If c.Name = "PasswordChanged" Then c.Width += 50
            Next
        End If
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

End Class
