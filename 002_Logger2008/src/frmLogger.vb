' Declares the controls and the form-level state of the logger window, as one part of a partial
' Windows Forms class. Option Explicit and Option Strict require every variable to be declared and
' block implicit narrowing conversions, so values going into these typed fields need explicit
' conversion.
Option Explicit On
Option Strict On

Imports ZedGraph
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Math
Imports System.Text
Imports System.Windows.Forms
Imports System.Timers
Imports System.Diagnostics
Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports DaltaNor
Imports IntelliSMSDotNet
Imports ComLog.ComLog
Imports System.Management

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these controls WithEvents lets methods of this class bind to their events through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents tvwBox As System.Windows.Forms.TreeView
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents cmdLogSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuLogSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lstBaskets As System.Windows.Forms.ListView
    Friend WithEvents PositionIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdGraphics As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuGraphics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLatestBarcode As System.Windows.Forms.Label
    Friend WithEvents tmrBarcode As System.Windows.Forms.Timer
    Friend WithEvents txttest As System.Windows.Forms.TextBox

#Region "DECLARATIONS"
    ' *******************************************************************************************
    '       THIS SECTION IS WHERE ALL THE DECLARATIONS HAPPEN
    ' *******************************************************************************************

    ' **************************************************************************************************************
    ' ************************     GENERAL DECLARATIONS SECTION     ************************************************
    ' **************************************************************************************************************
    Const WM_ERASEBKGND As Integer = 20
    Const WM_Paint As Integer = 0

    Dim FirstRecentIndex As Integer
    Dim CurrentRobot As TreeNode

    ''' <summary>
    ''' As a Byte this counter holds only 0 to 255; with default overflow checking, going past 255
    ''' raises an OverflowException rather than wrapping.
    ''' </summary>
    Dim InstructionCounter As Byte

    ' This will hold the alarm information


    Dim r_0 As String, r_1 As String, r_2 As String

    ''' <summary>
    ''' Stays Nothing until a Stopwatch is assigned, so any timing call made before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim sw As Stopwatch

    ''' <summary>
    ''' Boolean fields start as False, so each flag below is off until code sets it.
    ''' </summary>
    Dim InhibitCascade As Boolean
    Dim al As Boolean

    Dim Loaded As Boolean

    Dim userMustDefineCells As Boolean
    ''' <summary>
    ''' Starts as Nothing, so code must check it before reading the current basket position.
    ''' </summary>
    Dim currentPositionInBasketList As clsNodeInfo
#End Region

End Class
