' Shows a read-only property tree that mirrors the main logger window's tree. LoadTree clears this
' form's tree and walks frmLogger.tvwBox through the recursive LoadNode, which copies each node
' and adds bold lines describing its clsNodeInfo settings. MainToNodes maps each main node to its
' copy, so TryToSetNode can select the copy of whichever main node is chosen, and LoadTree ends by
' doing this for the current main selection. On load the form restores its position and translates
' its controls' tags; closing saves the position and releases the cached bold font.
Option Strict On
Option Explicit On
Imports System.Xml

Public Class frmProps
    ''' <summary>
    ''' Objects returned by PopulateTranslationTags on load and handed to TagTranslator.
    ''' </summary>
    Private cc As New List(Of Object)
    ''' <summary>
    ''' Created on the first LoadNode call that adds detail lines, then shared by every detail line.
    ''' </summary>
    Private BoldFont As Font


    ''' <summary>
    ''' Keys are main-tree nodes and values are their copies here; rebuilt on each LoadTree, so
    ''' lookups hold only for the tree last loaded.
    ''' </summary>
    Private MainToNodes As Dictionary(Of TreeNode, TreeNode) = New Dictionary(Of TreeNode, TreeNode)



    Private Sub frmProps_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
        If BoldFont IsNot Nothing Then BoldFont.Dispose()
        BoldFont = Nothing


    End Sub




    ''' <summary>
    ''' A main node with no copy, such as one under Logic Wires or one added after the last
    ''' LoadTree, is ignored.
    ''' </summary>
    Friend Sub TryToSetNode(ByVal n As TreeNode)
        If MainToNodes.ContainsKey(n) = True Then
            Dim t As TreeNode = MainToNodes.Item(n)
            tvwbox.SelectedNode = t
            t.EnsureVisible()
            t.Expand()
        End If
    End Sub

    Private Sub frmProps_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)

    End Sub

    Private Sub frmProps_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPosition(Me)
        cc = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
        TagTranslator(cc)
    End Sub

    Friend Sub LoadTree()
        tvwbox.Nodes.Clear()
        ' Reset together with the tree so TryToSetNode never selects a node that is no longer
        ' shown.
        MainToNodes = New Dictionary(Of TreeNode, TreeNode)
        Dim Nodes As TreeNodeCollection = frmLogger.tvwBox.Nodes
        ' Only the first root of the main tree is copied; an empty main tree leaves this view
        ' empty.
        If Nodes.Count > 0 Then
            LoadNode(Nodes.Item(0), tvwbox.Nodes)
            tvwbox.Nodes.Item(0).Expand()
            Dim sel As TreeNode = frmLogger.tvwBox.SelectedNode
            If sel IsNot Nothing Then
                TryToSetNode(sel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies Node into nn, then recurses into its children under the copy, so the copied subtree
    ''' keeps the source's shape. Node.Tag must hold a clsNodeInfo, or CType throws.
    ''' </summary>
    Private Sub LoadNode(ByVal Node As TreeNode, ByVal nn As System.Windows.Forms.TreeNodeCollection)
        Dim N2 As TreeNode
        Dim N3 As TreeNode
        If Node IsNot Nothing Then
            ' A branch with this translated text is skipped together with all its children.
            If Node.Text = gTR("Logic Wires") Then
                Exit Sub
            End If
            Dim c As clsNodeInfo = CType(Node.Tag, clsNodeInfo)
            Dim x As XmlElement = c.XmlElement
            Dim st, t As String
            st = ""
            t = "Master_Basket Accessory Liquid"

            ' InStr searches t for the element name, so Accessory or Liquid takes this path. These
            ' nodes get text only, with no Tag and no detail lines.
            If Node.ImageKey = "Master Baskets" Or InStr(t, x.Name) > 0 Then
                N2 = nn.Add(Node.Text)
            Else
                N2 = nn.Add(c.Text)
                N2.Tag = c
                ' First detail line is the element name with underscores turned to spaces, passed
                ' through gTR; for example, Cleaning_Line becomes the translation of Cleaning
                ' Line.
                N3 = N2.Nodes.Add(gTR(Replace(x.Name, "_", " ")))
                Select Case x.Name
                    Case "Installation", "Cleaning_Line"
                        N3 = N2.Nodes.Add(gTR("Position IDs") & " = " & gASSP)
                    Case "Control_Panel"
                        ' gPanel receives the element-name line, not N2.
                        gPanel = N3
                        ' Counts only the direct children of the main node.
                        N3 = N2.Nodes.Add(gTR("Children") & " = " & CStr(Node.Nodes.Count))
                    Case "Robot", "Liftout"
                        N3 = N2.Nodes.Add(gTR("Dralalia bus address") & " = " & CStr(c.DralaliaBusAddress))
                    Case "Position"
                        N3 = N2.Nodes.Add((gTR("Type") & " = " & gTR(c.PositionType)))
                        N3 = N2.Nodes.Add((gTR("Position ID") & " = " & c.PosID))
                        If c.CellIndex = Nothing Then
                            st = gTR("No")
                        Else
                            st = c.CellIndex.ToString
                        End If
                        N3 = N2.Nodes.Add((gTR("Cell") & " = " & st))
                        If c.OvenRobot > 0 Then
                            N3 = N2.Nodes.Add((gTR("Robot") & " = " & CStr(c.OvenRobot)))
                        End If

                        If c.RegisterVisit = True Then
                            st = gTR("Yes")
                        Else
                            st = gTR("No")
                        End If
                        N3 = N2.Nodes.Add(gTR("Register Visit") & " = " & st)

                        N3 = N2.Nodes.Add(gTR("Max Baskets") & " = " & CStr(c.MaxBaskets))

                        If c.PositionType = "Oven" Then
                        End If
                    Case "Maintenance"
                        Dim M As clsMaintenance = c.Maintenance
                        Exit Select
                    Case "Instrument", "Digital_Alarm"
                        ' The alarm flag comes from the main node's check box, not from
                        ' clsNodeInfo.
                        If Node.Checked Then
                            st = gTR("Yes")
                        Else
                            st = gTR("No")
                        End If
                        N3 = N2.Nodes.Add(gTR("Mark baskets with Alarms") & " = " & st)
                        N3 = N2.Nodes.Add(gTR("Dralalia bus address") & " = " & CStr(c.DralaliaBusAddress))
                        N3 = N2.Nodes.Add(gTR("Dralalia bus ID") & " = " & CStr(c.DralaliaBusId))
                        N3 = N2.Nodes.Add(gTR("Dralalia bus label") & " = " & c.DralaliaBusLabel)

                        N3 = N2.Nodes.Add(gTR("Affects Positions") & " = " & c.PositionsString)
                        If x.Name = "Instrument" Then
                            N3 = N2.Nodes.Add(gTR("Decimals") & " = " & CStr(c.Decimals))
                            N3 = N2.Nodes.Add(gTR("Unit") & " = " & c.Unit)
                        End If
                End Select
                ' Recursion adds copied children only after this loop, so only the detail lines
                ' get bold.
                If BoldFont Is Nothing Then BoldFont = New Font(tvwbox.Font, FontStyle.Bold)
                Dim f As Font = BoldFont
                For Each n As TreeNode In N2.Nodes
                    n.NodeFont = f
                Next

            End If
            ' Recorded for both branches, so basket nodes can be selected through TryToSetNode
            ' too.
            MainToNodes.Add(Node, N2)
            For Each n As TreeNode In Node.Nodes
                LoadNode(n, N2.Nodes)
            Next
        End If
    End Sub


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
