' Declares part of the main form: menu items and status-bar labels that can raise handled events,
' form-level state for tree selection, node clipboard, navigation history and timing, and a
' constructor that builds the designer controls.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports TR2008.frmFind

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these items' events through Handles clauses.
    ''' </summary>
    Friend WithEvents ForwardMenu As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearNavHistoryMenu As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindReplaceCommentsMenu As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuUseMoveInstructions As Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCommessa As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblMeridian As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblClient As Windows.Forms.ToolStripStatusLabel

    Dim t As DateTime = Now()
    Dim Shift As Boolean
    Dim Control As Boolean
    Dim FirstRecentIndex As Integer
    Dim SelectedNodes As New List(Of TreeNode)
    Dim Translates As New Collection
    Dim CurrentRobot As TreeNode
    Dim CurrentNode As TreeNode
    Dim CurrentImpNode As TreeNode
    Dim mBackcolor As Color = BackColor
    Dim CustomCursors As New Dictionary(Of String, Cursor)
    Dim NodeInClipBoard As TreeNode
    Dim NodesInClipBoard As New List(Of TreeNode)
    Dim HandleKeystroke As Boolean
    Dim ActiveTree As TreeView = tvwBox
    Dim RedCount As Integer
    Dim NavigationList As New List(Of TreeNode)
    ''' <summary>
    ''' Minus one lies before the first zero-based entry of NavigationList, so no entry counts as
    ''' current until one is set.
    ''' </summary>
    Dim CurrentNavigateIndex As Integer = -1
    Dim Navigating As Boolean
    Private sw As Stopwatch
    Private sb As New StringBuilder()
    Private et As Double
    ''' <summary>
    ''' Keyed by XmlElement reference, each element holding its own string-to-string table.
    ''' </summary>
    Dim RoutineNames As New Dictionary(Of Xml.XmlElement, Dictionary(Of String, String))
    Dim rNames As Dictionary(Of String, String)
    Dim IPUs As New List(Of Xml.XmlElement)

    ''' <summary>
    ''' Field initializers above run before this body, so they execute before InitializeComponent
    ''' creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
