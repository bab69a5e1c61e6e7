Imports System.Math
Imports System
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml.Serialization

Public Class frmCoordinates
    Dim Loaded As Boolean
    Dim Translates As New List(Of Object)
    Shared pp As List(Of clsNodeInfo) = GetNodeInfosOfXmlName("Position", Nothing, False, "")

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()

    End Sub
    Private Sub frmCoordinates_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub
    Private Sub frmCoordinates_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saving here pairs with SetPosition on load, so the window reopens where it was closed.
        SavePosition(Me)
    End Sub

    Private Sub frmCoordinates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Loaded = False
        ' Tags must be collected before Translator applies them.
        Translates = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
        SetPosition(Me)
        LoadControls()
        Translator()
        ReadCoordinatesFromCmex()
        Loaded = True
    End Sub
    Private Sub Translator()
        ' Here is what needs to be done after updating one module
        ' 1. You create that module's ALL labels and tooltips on to translations excel masterfile
        ' 2. Then translate the labels to your known language and check them 
        ' 3. You move that preliminary file to a safe place so no accidents happen to it.
        ' 4. If you make a MODULE update and want to keep all those translations done before, then you need to add the columns of the subject language from safe place to file
        ' 5. You make the update (Call PopulateTranslationTags) and when you translate, you will see translated sentences directly, or if not translated yet, you will see original English.
        TagTranslator(Translates)
    End Sub

    Private Sub LoadControls()
    End Sub

    
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
    End Sub

    ''' <summary>
    ''' Collects the D entries of one coordinate block into dd, keyed by axis prefix plus the X
    ''' attribute, so "X" with X="012" becomes "X012".
    ''' </summary>
    Private Sub AddCoordinates(ByVal x As XmlElement, ByVal Ax As String, ByVal dd As Dictionary(Of String, Coordinate))
        For Each xD As XmlElement In x.GetElementsByTagName("D")
            Dim LocationX As String = Ax + xD.GetAttribute("X")
            Dim xType As String = xD.GetAttribute("T")
            Dim Description As String = xD.GetAttribute("D")
            Dim coordinate As New Coordinate(LocationX, xType, "", Description, "")
            ' The first entry for a key is kept and later duplicates are ignored, so X and Y keys
            ' never collide in the shared dictionary.
            If Not dd.ContainsKey(LocationX) Then
                dd.Add(LocationX, coordinate)
            End If
        Next
    End Sub

    Private Sub ReadCoordinatesFromCmex()

        ' The shared table is replaced on every load, so it stays empty when no file is chosen.
        PublicDictionariesListsObjects.Coordinates = New Dictionary(Of clsNodeInfo, Dictionary(Of String, Coordinate))

        Dim FilenameToRead As String = GetFileToOpen("cmex")
        If FilenameToRead.Length > 0 Then
            Dim XDoc As XmlDocument = New XmlDocument
            XDoc.Load(FilenameToRead)
            Dim ix As Integer = 0
            For Each NodeInfo As clsNodeInfo In GetNodeInfosOfXmlName("Robot", Nothing, False, "")
                ix = ix + 1
                Dim dd As New Dictionary(Of String, Coordinate)
                PublicDictionariesListsObjects.Coordinates.Add(NodeInfo, dd)
                ' The nth robot node is matched to the Robot element whose Number is n written as
                ' two digits, so the third node looks up Number='03'.
                Dim xPath As String = "child::Robot[@Number='" + ix.ToString("00") + "']"
                ' If no element matches, x is Nothing and the next line throws, as it also does
                ' when CoordinatesX or CoordinatesY is absent.
                Dim x As XmlElement = XDoc.DocumentElement.SelectSingleNode(xPath)
                AddCoordinates(x.SelectSingleNode("CoordinatesX"), "X", dd)
                AddCoordinates(x.SelectSingleNode("CoordinatesY"), "Y", dd)
            Next
            ix = 0
            For Each NodeInfo As clsNodeInfo In GetNodeInfosOfXmlName("Liftout", Nothing, False, "")
                ix = ix + 1
                Dim dd As New Dictionary(Of String, Coordinate)
                Dim xPath As String = "child::Liftout[@Number='" + ix.ToString("00") + "']"
                Dim x As XmlElement = XDoc.DocumentElement.SelectSingleNode(xPath)
                xPath = "descendant::I"
                For Each iD As XmlElement In x.SelectNodes(xPath)
                    Dim Angle As String = iD.GetAttribute("A")
                    ' Only angle entries starting with "S" are kept; the last three characters
                    ' form the key, so "S012" becomes "Y012".
                    If Angle.StartsWith("S") Then
                        Dim LocationX As String = "Y" + Strings.Right(Angle, 3)
                        Dim coordinate As New Coordinate(LocationX, "0", "0", iD.GetAttribute("C"), "")
                        If Not dd.ContainsKey(LocationX) Then
                            dd.Add(LocationX, coordinate)
                        End If
                    End If
                Next
            Next
        End If

    End Sub

    Private Sub DebugPrintCoordinates()
        For Each NodeInfo As clsNodeInfo In PublicDictionariesListsObjects.Coordinates.Keys
            Debug.Print(NodeInfo.Node.Text)
            For Each key As String In PublicDictionariesListsObjects.Coordinates(NodeInfo).Keys
                Dim coordinate As Coordinate = PublicDictionariesListsObjects.Coordinates(NodeInfo)(key)
                Dim s As String = ""
                If coordinate.Position IsNot Nothing Then
                    s = coordinate.Position.Node.Text
                End If
                Debug.Print(key & "=" & coordinate.Location & " " & coordinate.Type.ToString & " " & s)
            Next
        Next
    End Sub
End Class
