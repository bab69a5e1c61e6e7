' Catches unhandled exceptions and shows the translated error text in an OK/Cancel box, keeping
' the application running on Cancel; on OK, frmMain.AskToSave decides, and the application exits
' unless that prompt is cancelled.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
Partial Friend Class MyApplication
	Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
		Dim x As String
		Dim caption As String = gTR("Unhandled Exception")
		x = gTR("The application will now close.")
		x &= vbCrLf & e.Exception.Message

		If DirtyXML() Then
			x &= vbCrLf & gTR("You will be asked to save your work.")
		End If
		x &= vbCrLf & gTR("You can also try 'Cancel' to ignore the error and continue.")
		Dim rc As MsgBoxResult = MsgBox(x, CType(Microsoft.VisualBasic.MsgBoxStyle.OkCancel + Microsoft.VisualBasic.MsgBoxStyle.Critical, MsgBoxStyle))
		' Cancel clears ExitApplication so the runtime keeps running, and the next line then skips
		' the save prompt.
		e.ExitApplication = (rc <> MsgBoxResult.Cancel)
		If rc = MsgBoxResult.Cancel Then Exit Sub
		e.ExitApplication = (frmMain.AskToSave(gTR("The application will now close."), CType(MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, MsgBoxStyle)) <> MsgBoxResult.Cancel)
	End Sub
End Class
End Namespace
