' Holds the logger form's shared fields (selected tree nodes, cursors, recent menu items, packet
' and text buffers, a timer), its constructor and its disposal; New must build the designer
' controls, and Dispose releases designer components before the base form.
Imports Logger2008.clsGlobal
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Management 'Add reference to System.Management.dll
Imports System.Xml.XPath
Imports System.Timers
Imports System.ComponentModel

Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form

    Dim SelectedNodes As New List(Of System.Windows.Forms.TreeNode) 'Added to keep track of all selected nodes by using SHIFT
    Dim cc As New List(Of Object) 'For printing
    ''' <summary>
    ''' Read during field initialization, before InitializeComponent runs in New, so it keeps the
    ''' form's color from before any designer setting.
    ''' </summary>
    Dim mBackcolor As System.Drawing.Color = Me.BackColor
    Dim CustomCursors As New Dictionary(Of String, System.Windows.Forms.Cursor)
    Dim Recent As New List(Of ToolStripItem)

    Dim SimulateAlarmsList As New List(Of clsNodeInfo)

    Dim instrumentResponseTimeout As Integer = 10

    Dim Previous As Byte = 0
    Dim Current As Byte = 0

    Dim rs As New Text.StringBuilder

    Dim lm As New List(Of clsPacket)

#Region "CURRENT & PREVIOUS ITEMS"

    Private WithEvents MyTimer As New System.Timers.Timer
#End Region

    Dim LL As New List(Of String)

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer created none; Finally still runs base
            ' disposal if this throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
