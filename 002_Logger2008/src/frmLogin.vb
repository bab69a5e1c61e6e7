Imports dao

Public Class frmLogin

#Region " Windows Form Designer generated code "


#End Region

    Public OperatorClosing As Boolean
    Private DB As Database
    ''' <summary>
    ''' Opened when the form is constructed and shared by every handler. Load and HandleLogin move
    ''' its current record with FindFirst, and HandlePasswordChange edits whichever record is
    ''' current. It is closed in the Disposed handler.
    ''' </summary>
    Private r As Recordset = basData.gDB.OpenRecordset("SELECT * FROM Operators ORDER BY ID", RecordsetTypeEnum.dbOpenDynaset)
    ''' <summary>
    ''' Set when the password has expired or the literal "password" was used to log in. While it is
    ''' true and the new-password fields are showing, FormClosing cancels every close.
    ''' </summary>
    Private ForceChangePassword As Boolean
    Private Translates As List(Of Object) = New List(Of Object)
    Private PassMinLength As Int32 = 4

    ''' <summary>
    ''' The mode comes from whether txtNew is visible. Any non-empty message returned by the handler
    ''' is shown, and the form stays open.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim Result As String = ""

        If txtNew.Visible = True Then
            Result = HandlePasswordChange()
        Else
            Result = HandleLogin()
        End If
        If Result.Length > 0 Then
            MsgBox(Result, MsgBoxStyle.Information)

        End If
    End Sub
    ''' <summary>
    ''' Works on the record that an earlier FindFirst left current. If that search failed, it
    ''' returns an empty string and does nothing. Checks run in order: both fields filled, not
    ''' "password" in any case, fields equal, at least PassMinLength characters, and different from
    ''' the stored hash. For example, entering "abc" twice fails on length because 3 &lt; 4.
    ''' </summary>
    Private Function HandlePasswordChange() As String
        Dim Result As String = ""

        If r.NoMatch = False Then
            Dim pw As String = txtNew.Text
            Dim confirm As String = txtConfirm.Text
            Dim DBPW As String = r.Fields("Password").Value.ToString
            If pw.Length > 0 AndAlso confirm.Length > 0 Then
                If pw.ToLower = "password" Or confirm.ToLower = "password" Then
                    Result = gTR("Not a valid password") + " " + pw + ", " + confirm
                ElseIf pw <> confirm Then
                    Result = gTR("The new Password and Confirm Password were not equal")
                ElseIf pw.Length < PassMinLength Or confirm.Length < PassMinLength Then
                    Result = gTR("Minimum password length") + " = " & PassMinLength
                Else
                    ' The same SHA256 hash and salt as HandleLogin, so the Base64 result can be
                    ' compared with the stored value.
                    Dim HelperHash As New Encryption.Hash(Encryption.Hash.Provider.SHA256)
                    HelperHash.Calculate(New Encryption.Data(pw), New Encryption.Data("JalvoNor"))
                    If DBPW = HelperHash.Value.ToBase64() Then
                        Result = gTR("The new Password was the same as the old!")
                    Else
                        r.Edit()
                        r.Fields("Password").Value = HelperHash.Value.ToBase64()
                        ' Today's date restarts the expiry period that HandleLogin checks against
                        ' "Pass Valid days".
                        r.Fields("PasswordChanged").Value = gNow().Date
                        Try
                            r.Update()
                            ' The flag is cleared before Close. Otherwise FormClosing would cancel
                            ' the close while txtNew is still visible.
                            ForceChangePassword = False
                            ToggleChangePassword()
                            Me.Close()
                        Catch ex As Exception
                            Result = ex.Message
                        End Try
                    End If
                End If
            Else
                Result = gTR("All fields need to be filled in!")
            End If
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Returns an empty string on success, after closing the form, or returns a message to display.
    ''' </summary>
    Private Function HandleLogin() As String
        ' An operator who is already logged in can confirm with an empty password, which keeps the
        ' current login.
        If txtPassword.Text.Length = 0 AndAlso gOperatorID > 0 Then
            Me.Close()
            Return ""
        End If
        Dim pw As String = txtPassword.Text
        Dim Name As String = UsernameTextBox.Text
        If Name.Length > 0 AndAlso pw.Length > 0 Then
            pw = txtPassword.Text
            Dim H As New Encryption.Hash(Encryption.Hash.Provider.SHA256)
            H.Calculate(New Encryption.Data(pw), New Encryption.Data("JalvoNor"))
            ' Single quotes in the name are doubled so the DAO criteria string stays well formed.
            Dim findstring As String = "[Login name] = '" + Name.Replace("'", "''") + "' AND Password = '" + H.Value.ToBase64() + "'"

            ' Typing "password" in any case searches for a stored value of exactly 'password'
            ' instead of the hash.
            If pw.ToLower = "password" Then
                findstring = "[Login name] = '" + Name.Replace("'", "''") + "' AND Password = 'password'"
            End If
            r.FindFirst(findstring)
            If r.NoMatch = False Then
                ' The global operator is replaced only when a different account logs in.
                If gOperatorID <> CLng(r.Fields("id").Value) Then
                    gOperator = r.Fields("[Login name]").Value.ToString()
                    gOperatorID = CLng(r.Fields("id").Value)
                    If TransMissionOngoing Then

                    End If
                End If
                ' With 90 valid days and a last change 100 days ago, the computed expiry date lies
                ' 10 days in the past, so a change is forced. Zero or less disables expiry.
                Dim PassDays As Double = r.Fields("Pass Valid days").Value
                If PassDays > 0 Then
                    Dim PasswordChangedDate As Date = CDate(r.Fields("PasswordChanged").Value).AddDays(PassDays)
                    If PasswordChangedDate < gNow().Date Then
                        ForceChangePassword = True
                        ToggleChangePassword()
                    End If
                End If
                ' ToggleChangePassword flips visibility. Checking the flag stops a second call
                ' from hiding the fields that the expiry check just showed.
                If pw.ToLower = "password" AndAlso Not ForceChangePassword Then
                    ForceChangePassword = True
                    ToggleChangePassword()
                End If
                ' When a change is forced, FormClosing cancels this close, so the form stays open
                ' for the new password.
                Me.Close()
                Return ""
            Else
                Return gTR("Remember that User Name and Password are case sensitive!")
            End If
        Else
            Return gTR("All fields need to be filled in!")
        End If

    End Function
    Private Sub ChangePassword(ByVal sender As Object, ByVal e As System.EventArgs) Handles Change.Click
        ToggleChangePassword()

    End Sub
    ''' <summary>
    ''' Visibility is inverted from txtNew's current state, so two calls restore the login layout.
    ''' The login fields are disabled while the change fields are shown.
    ''' </summary>
    Private Sub ToggleChangePassword()
        Dim visible As Boolean = txtNew.Visible = False
        lblConfirm.Visible = visible
        lblNew.Visible = visible
        txtConfirm.Visible = visible
        txtNew.Visible = visible
        UsernameTextBox.Enabled = Not visible
        txtPassword.Enabled = Not visible
        Change.Enabled = Not visible
        cmdLogout.Visible = Not visible
    End Sub
    ''' <summary>
    ''' Dispose triggers frmLogin_Disposed, which closes the recordset.
    ''' </summary>
    Private Sub frmLogin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SavePosition(Me)
        Me.Dispose()

    End Sub
    Private Sub frmLogin_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        r.Close()
    End Sub
    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is blocked only while a forced change is pending and its fields are visible.
        If ForceChangePassword Then e.Cancel = txtNew.Visible

    End Sub

    ''' <summary>
    ''' Every top-level control is collected for tag-based translation. When OperatorClosing is set,
    ''' the Change button is hidden. Otherwise, for a logged-in operator, the record is located and
    ''' the user name is prefilled.
    ''' </summary>
    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        For Each C As Control In Me.Controls
            Translates.Add(C)
        Next
        PopulateTagsWithObjectText(Translates)
        Translate()
        If OperatorClosing Then
            Change.Visible = False
        Else
            If gOperatorID > 0 Then
                r.FindFirst("Id = " & gOperatorID)
                If r.NoMatch = False Then
                    UsernameTextBox.Text = r.Fields("[Login name]").Value.ToString()
                End If
                ' Change and Logout depend on finding the current operator. HandlePasswordChange
                ' also relies on this FindFirst having positioned the record.
                Change.Enabled = Not r.NoMatch
                cmdLogout.Enabled = Not r.NoMatch
                If TransMissionOngoing Then
                    ' During a transmission, logout is disabled if the setting requires an
                    ' operator login.
                    If GetInixSetting("Logger", "Require Operator Login for Logger") Then
                        cmdLogout.Enabled = False
                    End If
                End If
            End If
        End If
    End Sub
    Sub Translate()
        TagTranslator(Translates)
    End Sub

    Private Sub chkHidePassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHidePassword.CheckedChanged
        ' Nothing gives the null character, which makes the text boxes show their text plainly.
        Dim PasswordChar As Char = Nothing
        If chkHidePassword.Checked Then
            PasswordChar = "*"
        End If
        txtPassword.PasswordChar = PasswordChar
        txtNew.PasswordChar = PasswordChar
        txtConfirm.PasswordChar = PasswordChar
    End Sub

    ''' <summary>
    ''' Clears the global operator before closing, so nobody is logged in afterwards.
    ''' </summary>
    Private Sub cmdLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogout.Click
        gOperatorID = 0
        gOperator = ""
        Me.Close()
    End Sub

    Private Sub lblNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNew.Click
    End Sub
End Class
