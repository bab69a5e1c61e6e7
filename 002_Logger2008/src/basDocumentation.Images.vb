Partial Module basDocumentation
    Partial Private Class ImageInfo
        ''' <summary>
        ''' The capture rectangle starts at the origin with size s; prepareImage moves it.
        ''' </summary>
        Friend Sub New(ByVal f As Form, ByVal n As String, ByVal ext As String, ByVal s As Size, ByVal t As String, ByVal m As ToolStripMenuItem)
            Form = f : Name = n : Extension = ext : Size = s : Type = t : Menu = m
            Rectangle = New Rectangle(New Point(0, 0), s)
        End Sub
    End Class

    ''' <summary>
    ''' Takes the screenshots that the help pages show (clsHelpDocuments) in the current language,
    ''' from the help installation that CreateHelpFoldersAndCopyImages has opened. The list ends as
    ''' soon as the user aborts.
    ''' </summary>
    Private Sub LongListOfImages()
        Dim s As New Size(0, 0), pop As New Size(260, 160)
        If Not prepareImage(frmLogger, "Main", "jpg", s, "Form") Then Exit Sub
        If Not prepareImage(Nothing, "Menu Bar", "jpg", s, "Menu Bar") Then Exit Sub
        If Not prepareImage(Nothing, "Tool Bar", "jpg", s, "Tool Bar") Then Exit Sub
        frmLogger.mnuToggleText.PerformClick()
        Dim ok As Boolean = prepareImage(Nothing, "Tool Bar No Text", "jpg", s, "Tool Bar")
        frmLogger.mnuToggleText.PerformClick()
        If Not ok Then Exit Sub
        For Each m As ToolStripMenuItem In {frmLogger.mnuFile, frmLogger.mnuView, frmLogger.mnuReports, frmLogger.mnuTools, frmLogger.mnuLogger, frmLogger.mnuLanguages, frmLogger.mnuHelp, frmLogger.SimulationMenu}
            If Not prepareImage(Nothing, m.Name, "jpg", s, "Main Menus", m) Then Exit Sub
        Next
        tree.CollapseAll()
        If Not prepareImage(Nothing, "Collapsed Tree", "jpg", s, "Tree View") Then Exit Sub
        tree.ExpandAll()
        If Not prepareImage(Nothing, "Expanded Tree", "jpg", s, "Tree View") Then Exit Sub
        If gMaintenances.Count > 0 Then
            ' The context menu of a maintained node, then of its maintenance.
            tree.SelectedNode = gMaintenances(0).Parent
            If Not prepareImage(Nothing, "_addMaintenance", "jpg", pop, "Popup") Then Exit Sub
            tree.SelectedNode = gMaintenances(0)
            If Not prepareImage(Nothing, "_viewMaintenance", "jpg", pop, "Popup") Then Exit Sub
            If Not prepareImage(Nothing, "_removeMaintenance", "jpg", pop, "Popup") Then Exit Sub
        End If
        If Not prepareImage(frmAbout, If(gLicence, "About", "About No Licence"), "jpg", s, "Form") Then Exit Sub
        For Each n As String In {"Settings", "Alarms", "Logger", "Supervisor", "Instruments", "Barcode", "Main Form", "Basket Printouts", "Colors"}
            If Not prepareImage(frmSettings, n, "jpg", s, "Form") Then Exit Sub
        Next
        For Each n As String In {"Supervisor Password", "Supervisor Password Readable"}
            If Not prepareImage(frmNewPassword, n, "jpg", s, "Form") Then Exit Sub
        Next
        If Not prepareImage(frmIcons, "Icons", "jpg", s, "Form") Then Exit Sub
        If Not prepareImage(frmMaintenances, "Maintenances", "jpg", s, "Form") Then Exit Sub
        If Not prepareImage(frmBaskets, "Baskets Analyzer", "jpg", s, "Form") Then Exit Sub
        If Not prepareImage(frmSMS, "SMS", "jpg", s, "Form") Then Exit Sub
        If Not Messages("LoggerStart") Then Exit Sub
        If Not Messages("BarcodeAss") Then Exit Sub
        ' The licence box is modal: it is opened from the message loop that prepareImage runs while
        ' it waits, and is captured while it shows.
        frmLogger.BeginInvoke(New MethodInvoker(AddressOf frmLogger.EnableLicenceForHelp))
        prepareImage(Nothing, "Enter Licence Key", "jpg", New Size(380, 170), "Enter Licence Key")
    End Sub
End Module
