' Dialog that edits the SMS threshold settings stored as attributes on one subscription XML
' element for a node. The caller passes the node info and element through SetElements before
' showing the form; Load then translates the captions and fills the controls from the element's
' attributes. OK validates the numeric boxes when they are shown, writes the control values back
' onto the same element in place, and closes; Cancel closes without touching it. Window position
' is restored on load and stored on closing.
Option Explicit On
#Region "Imports"
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports System.Xml.Linq
#End Region
Public Class frmSMSvalues
    Dim ni As clsNodeInfo
    Dim Subscription As XElement
    Dim Mobile As XElement = Nothing
    Dim Loaded As Boolean
    Public Sub SetElements(ByVal e As clsNodeInfo, ByVal s As XElement)
        ni = e
        Subscription = s
        ' The subscription must have a parent and a grandparent, otherwise reading Parent.Parent
        ' throws; SaveSubscription and SetControls do nothing while Mobile is Nothing.
        Mobile = s.Parent.Parent
    End Sub
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click


        System.Threading.Thread.Sleep(100)
        ' Digital, maintenance and prewarn nodes hide both value boxes, so they save without
        ' numeric validation; any non-numeric box keeps the form open.
        If HighValue.Visible OrElse LowValue.Visible Then
            If Not ValidateTextBoxes() Then Exit Sub
        End If
        SaveSubscription()
        Me.Close()

    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        Me.Close()
    End Sub
    Private Sub SaveSubscription()
        If ni IsNot Nothing AndAlso Mobile IsNot Nothing AndAlso Subscription IsNot Nothing Then
            Subscription.@HighValue = HighValue.Text
            Subscription.@LowValue = LowValue.Text
            ' True converts to -1 in VB, so Abs turns a checked box into "1" and an unchecked one
            ' into "0", the values SetControls compares against.
            Subscription.@SMSonHigh = Convert.ToInt32(Math.Abs(CInt(Val(SMSonHighCheck.Checked)))).ToString
            Subscription.@SMSonLow = Convert.ToInt32(Math.Abs(CInt(Val(SMSonLowCheck.Checked)))).ToString
            Subscription.@SMSdesc = DescTextBox.Text
        End If
    End Sub
    Private Sub frmSMSvalues_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me.Dispose()

    End Sub
    Private Sub frmSMSvalues_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SavePosition(Me)

    End Sub
    Private Sub frmSMSvalues_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Loaded = False
        SetPosition(Me)
        Translate()
        ' Translate must run first: SetControls appends the node name to the translated
        ' description label, so this order fixes the final caption.
        SetControls()

        Loaded = True

    End Sub
    Private Sub Translate()

        Me.Text = gTR("SMS Threshold Values")
        OKButton.Text = gTR("OK")
        CancelButton.Text = gTR("Cancel")
        DescLabel.Text = gTR("Description in SMS")
        SMSonHighCheck.Text = gTR("SMS on High value")
        SMSonLowCheck.Text = gTR("SMS on Low value")

    End Sub
    Private Sub SetControls()

        If ni IsNot Nothing AndAlso Mobile IsNot Nothing AndAlso Subscription IsNot Nothing Then
            HighValue.Visible = Not ni.Digital AndAlso ni.Maintenance Is Nothing AndAlso ni.Prewarn Is Nothing
            LowValue.Visible = Not ni.Digital AndAlso ni.Maintenance Is Nothing AndAlso ni.Prewarn Is Nothing
            LabelUnit.Visible = Not ni.Digital AndAlso ni.Maintenance Is Nothing AndAlso ni.Prewarn Is Nothing
            LabelUnit2.Visible = Not ni.Digital AndAlso ni.Maintenance Is Nothing AndAlso ni.Prewarn Is Nothing
            ' Logic-wire nodes get the checkboxes even when the threshold boxes are hidden.
            SMSonHighCheck.Visible = HighValue.Visible OrElse ni.LogicWire
            SMSonLowCheck.Visible = LowValue.Visible OrElse ni.LogicWire


            With DescLabel
                .Text = .Text & " " & gTR("for") & " '" & ni.Node.Text & "'"
            End With

            DescTextBox.Text = ni.Node.Text

            GroupLabel.Text = CStr(Subscription.@Group)

            ' A prewarn subscription shows a translated prewarn caption instead of its group name.
            If CStr(Subscription.@Prewarn) = "1" Then
                GroupLabel.Text = gTR("Maintenance Prewarn")
            End If
            SMSonHighCheck.Checked = CStr(Subscription.@SMSonHigh) = "1"
            SMSonLowCheck.Checked = CStr(Subscription.@SMSonLow) = "1"


            If ni.Digital Then
                SMSonHighCheck.Text = gTR("SMS on True")
                SMSonLowCheck.Text = gTR("SMS on False")
            Else
                LabelUnit.Text = ni.Unit
                LabelUnit2.Text = ni.Unit

                HighValue.Text = (CStr(Subscription.@HighValue))
                LowValue.Text = (CStr(Subscription.@LowValue))

            End If
        End If

    End Sub
    Private Function ValidateTextBoxes() As Boolean
        Dim errMessage As String
        Dim IsOk As Boolean = True ' assume success.
        ' Check number format validity.

        Dim t() As TextBox = {HighValue, LowValue}
        For Each tb As TextBox In t
            ' Commas are accepted as decimal separators for the check only; the text saved to the
            ' element keeps the user's original separator.
            Dim textTocheck As String = Replace(tb.Text, ",", ".")
            If Not IsNumeric(textTocheck) Then
                errMessage = "Not numeric value!"
                IsOk = False
                ' If text is bad, show the error icon next to the text box.
                ErrorProvider1.SetIconPadding(tb, 5)
                ErrorProvider1.SetError(tb, gTR(errMessage))
            End If
        Next
        ' Return result of form validation.
        Return IsOk

    End Function
End Class
