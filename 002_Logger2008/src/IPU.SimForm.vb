Partial Class IPU
    ''' <summary>
    ''' The units run on the simulator's loop thread; frmSimulation.receiveOnThisThread gets the
    ''' message on the form's own thread. Nothing is sent while no simulation form is open.
    ''' </summary>
    Friend Sub sendMessageToSimForm(ByVal Type As String, ByVal Value As Object)
        Dim f As frmSimulation = basSimulator.SimForm
        If f Is Nothing OrElse f.IsDisposed OrElse Not f.IsHandleCreated Then Exit Sub
        raiseMessage = AddressOf f.receiveOnThisThread
        f.BeginInvoke(raiseMessage, Type, Value)
    End Sub

    Friend Sub SendCurrentStatusToSimForm()
        sendMessageToSimForm("Status", Me)
    End Sub
End Class
