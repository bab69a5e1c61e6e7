' Shows a legend of the logger's icons in a tree view. LoadImages builds a fixed hierarchy of Node
' objects in memory, and AddTreeNode then copies it recursively into tvwIcons, where each entry
' takes its picture from frmLogger's image list by the node's key. On load the form restores its
' saved position, matches the tree's background to frmLogger's tree and gathers and translates its
' translation tags before the legend is built. On closing it saves its position, and once closed
' it disposes itself.
Option Strict Off
Option Explicit On
Partial Public Class frmIcons
    ''' <summary>
    ''' Filled on Load by PopulateTranslationTags, and Translate hands it to TagTranslator, so
    ''' Translate has something to work on only after Load has run.
    ''' </summary>
    Dim cc As New List(Of Object)
    ''' <summary>
    ''' Holds an in-memory tree of key and caption pairs. The key names both the tree node and its
    ''' image, and the caption is stored untranslated.
    ''' </summary>
    Private Class Node
        ''' <summary>
        ''' The constructor adds the new node to its parent's children, so AddNode(...) needs no
        ''' variable; the parent's list keeps it.
        ''' </summary>
        Friend Sub New(ByVal parent As Node, ByVal k As String, ByVal t As String)
            key = k
            text = t
            ' A Nothing parent makes a root node. In this form only "Installation" is created that
            ' way.
            If parent IsNot Nothing Then
                parent.children.Add(Me)
            End If
        End Sub

        Friend children As New List(Of Node)
        Friend key As String = ""
        Friend text As String = ""
    End Class

    ''' <summary>
    ''' Disposing after close means this instance cannot be shown again.
    ''' </summary>
    Private Sub frmIcons_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub frmIcons_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The position is saved while the form is still open, before the close completes.
        basGlobal.SavePosition(Me)
    End Sub

    Private Sub frmIcons_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        tvwIcons.BackColor = frmLogger.tvwBox.BackColor
        basGlobal.SetPosition(Me)
        cc = basNonStrict.PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
        ' Tags are translated before LoadImages runs, and LoadImages translates the legend
        ' captions separately through gTR.
        Translate()
        LoadImages()
    End Sub
    Friend Sub Translate()
        basNonStrict.TagTranslator(cc)
    End Sub
    Private Sub AddNode(ByVal parent As Node, ByVal k As String, ByVal t As String)
        ' The new node is not used after this line, because the constructor has already attached
        ' it to its parent.
        Dim n As New Node(parent, k, t)
    End Sub
    Private Sub LoadImages()
        Dim k As New Node(Nothing, "Installation", "Installation")
        ' These variables only hold parents that are about to get children. rb is reused for the
        ' three robot states, each with its own three children.
        Dim panel, line, accessory, maintenance, pn, rb As Node
        Dim chap As Node
        Call AddNode(k, "Master_Basket", "Master Basket")
        panel = New Node(k, "Control_Panel", "Control Panel")
        Call AddNode(panel, "LogicWires", "Logic Wires")
        Call AddNode(panel, "LW", "Analog logic wire")
        Call AddNode(panel, "LW_Dig", "Digital logic wire")
        Call AddNode(k, "Cleaning_Line", "Treatment Line")
        line = New Node(k, "RdYellow", "Instrument")
        Call AddNode(line, "RdYellowGreen", "Instrument OK")
        Call AddNode(line, "RdYellowRed", "Instrument too high value")
        Call AddNode(line, "RdYellowYellow", "Instrument too low value")
        Call AddNode(k, "AlarmGreen", "Digital alarm")
        Call AddNode(k, "AlarmRed", "Alarm Active")
        Call AddNode(k, "Module", "Module")
        chap = New Node(k, "SqGreen", "Position")
        Call AddNode(chap, "SqGreenGreen", "Position with Basket/s OK")
        Call AddNode(chap, "SqGreenRed", "Position with Basket/s having remark")
        Call AddNode(chap, "SqGreenYellow", "Position with negative Basket/s")
        pn = New Node(k, "Tank", "Liquid")
        Call AddNode(pn, "City Water", "City Water")
        Call AddNode(pn, "Demineralized Water", "Demineralized Water")
        Call AddNode(pn, "Ultrapure Water", "Ultrapure Water")
        Call AddNode(pn, "Emulsion of o-w", "Emulsion of o-w")
        Call AddNode(pn, "Acid", "Acid")
        Call AddNode(pn, "Acid Detergent", "Acid Detergent")
        Call AddNode(pn, "Alcaline Detergent", "Alkaline Detergent")
        Call AddNode(pn, "Neutral Detergent", "Neutral Detergent")
        Call AddNode(pn, "Dip Coating Primer", "Dip Coating Primer")
        Call AddNode(pn, "Dip Coating Varnish", "Dip Coating Varnish")
        Call AddNode(k, "Liftout", "Liftout")
        accessory = New Node(k, "SqCyan", "Accessory")
        Call AddNode(accessory, "SqCyanGreen", "ON")
        Call AddNode(accessory, "SqCyanYellow", "OFF")
        Call AddNode(accessory, "SqCyanRed", "Alarm")
        ' The parent and its first child share the key "MaintenanceGreen", so both show the same
        ' image.
        maintenance = New Node(k, "MaintenanceGreen", "Maintenance")
        Call AddNode(maintenance, "MaintenanceGreen", "Maintenance OK")
        Call AddNode(maintenance, "MaintenanceRed", "Maintenance due")
        Call AddNode(maintenance, "MaintenanceYellow", "Maintenance prewarn")
        Call AddNode(k, "User_Object", "User Object")
        Call AddNode(k, "RobotIdle", "Robot")
        rb = New Node(k, "RobotRun", "Robot in run")
        Call AddNode(rb, "RobotRunBaskGreen", "Robot in run with basket/s")
        Call AddNode(rb, "RobotRunBaskYellow", "Robot in run with negative basket/s")
        Call AddNode(rb, "RobotRunBaskRed", "Robot in run with basket/s having remark")
        rb = New Node(k, "RobotStop", "Robot in stop")
        Call AddNode(rb, "RobotStopBaskGreen", "Robot in stop with basket/s")
        Call AddNode(rb, "RobotStopBaskYellow", "Robot in stop with negative basket/s")
        Call AddNode(rb, "RobotStopBaskRed", "Robot in stop with basket/s having remark")
        rb = New Node(k, "RobotStep", "Robot in step")
        Call AddNode(rb, "RobotStepBaskGreen", "Robot in step with basket/s")
        Call AddNode(rb, "RobotStepBaskYellow", "Robot in step with negative basket/s")
        Call AddNode(rb, "RobotStepBaskRed", "Robot in step with basket/s having remark")
        ' The image list is assigned before the nodes are added so their image keys can resolve.
        ' Index 0 is the single root "Installation".
        Me.tvwIcons.Nodes.Clear()
        tvwIcons.ImageList = frmLogger.imgBox
        AddTreeNode(Nothing, k)
        Me.tvwIcons.Nodes(0).Expand()

    End Sub
    ''' <summary>
    ''' Walks the tree depth first. When p is Nothing the node goes to the top level of the tree
    ''' view.
    ''' </summary>
    Private Sub AddTreeNode(ByVal p As TreeNode, ByVal c As Node)
        Dim ic As TreeNodeCollection = Me.tvwIcons.Nodes
        Dim x As Node
        If p IsNot Nothing Then
            ic = p.Nodes
        End If
        Dim k, t As String
        k = c.key
        t = c.text
        ' InStr returns the position of t inside " ON OFF ", or 0 when it is not found. For
        ' example, "OFF" is found at 5 and stays as it is, while "Alarm" gives 0 and goes through
        ' gTR.
        If InStr(" ON OFF ", t) = 0 Then
            t = gTR(t)
        End If
        Dim tn As TreeNode = ic.Add(k, t)
        ' Using the same key for the normal, selected and state images keeps the icon the same
        ' when the node is selected.
        tn.SelectedImageKey = k
        tn.StateImageKey = k
        tn.ImageKey = k
        ' Children are added in list order, which is the order in which LoadImages created them.
        For Each x In c.children
            AddTreeNode(tn, x)
        Next x

    End Sub


End Class
