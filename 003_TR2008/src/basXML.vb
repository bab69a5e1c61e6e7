' Loads program XML files into XmlDocuments, builds the TreeView that displays them, and keeps
' screen nodes and elements in step. OpenXML and ImportXML point the file at the Programs2008.xsd
' schema, load it, apply compatibility corrections, validate it, then build tree nodes recursively
' along with two-way XmlElement/TreeNode dictionaries. The running document gDoc is loaded a
' second time into mDoc, which serves as the unmodified baseline for DirtyXML and for the
' element-to-element maps. Captions and icons come from element names, attributes and an
' instruction-to-icon dictionary that depends on PUversion. Once LoadingDocument is False, gDoc's
' change and removal events pass edits to ChangeTransaction and DeleteTransaction, and check-mark
' icons are aggregated upward from R, Messages and PrcNames nodes.
Option Explicit On


Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' Module that gives support to the graphical user interface
''' </summary>
Module basXML

    '**********************Private storage of the documents
    Private mDoc As XmlDocument
    ''' <summary>
    ''' Tree that LoadChildNodes adds top-level nodes to. OpenXML points it at tvwBox and ImportXML
    ''' at tvwImp, so it must be set before any load starts.
    ''' </summary>
    Private mTree As TreeView
    ''' <summary>
    ''' Count of instructions that failed to decode, increased in GetInstructionWithComment. It is
    ''' reset at the start of each open or import and returned through Problems; LoadChildNodes and
    ''' GetNodeCaption compare it before and after building a caption to decide whether to colour a
    ''' node red.
    ''' </summary>
    Private ProblemDecoding As Integer
    ''' <summary>
    ''' Length of the loading document's OuterXml. It is the denominator of the load progress
    ''' percentage.
    ''' </summary>
    Private DocSize As Long
    ''' <summary>
    ''' Running total of OuterXml lengths of elements whose parent tree node is at level 1. For
    ''' example, 2500 loaded characters of a 10000-character document reports 25 percent.
    ''' </summary>
    Private AccLoad As Long

    'Dictionary that contains the now and later corresponding XmlElements and sets up a map
    'of the XmlElements in the running document (gDoc) and those in the document that contains the modified program
   Public gDoc_To_mDoc_Map As New Dictionary(Of XmlElement, XmlElement)
   ''' <summary>
   ''' Reverse of gDoc_To_mDoc_Map. Map_gDoc_to_mDoc rebuilds both maps, and only OpenXML calls it,
   ''' so elements created after loading have no entry.
   ''' </summary>
   Public mDoc_To_gDoc_Map As New Dictionary(Of XmlElement, XmlElement)
   ''' <summary>
   ''' Read from the Project element's PUversion attribute when gDoc is loaded and cleared by
   ''' CloseXML. PopulateIconDictionary falls back to the last available version while this is
   ''' Nothing.
   ''' </summary>
   Public PUversion As Version

   'The running XML document
   Public WithEvents gDoc As XmlDocument
   '************************************

    'Two dictionaries that contain the correspondence between node on screen and XmlElements
    Public iDoc As XmlDocument
    ''' <summary>
    ''' Dictionaries for the main tree tvwBox. MakeTreeNodeDictionary replaces them after every full
    ''' load, and they are Nothing before the first load.
    ''' </summary>
    Public NodePerXML As Dictionary(Of XmlElement, TreeNode) = Nothing
    Public XMLPerNode As Dictionary(Of TreeNode, XmlElement) = Nothing
    ''' <summary>
    ''' Counterparts for the import tree tvwImp, filled by the same routine when ImportXML builds
    ''' that tree.
    ''' </summary>
    Public ImpNodePerXML As Dictionary(Of XmlElement, TreeNode) = Nothing
    Public XMLPerImpNode As Dictionary(Of TreeNode, XmlElement) = Nothing
    ''' <summary>
    ''' Maps instruction keys from XMLPUVersions.MakeKey to image keys. PopulateIconDictionary
    ''' replaces the whole dictionary at once.
    ''' </summary>
    Friend InstructionIconPerKey As New Dictionary(Of String, String) 'Dictionary linking instructions and icons
    ''' <summary>
    ''' Set while the main tree loads from the Machine element's Locked attribute; "1" means locked.
    ''' </summary>
    Public gLocked As Boolean
    ''' <summary>
    ''' True during OpenXML. It makes the gDoc event handlers ignore changes and stops LoadNodeAt
    ''' from removing Checked attributes.
    ''' </summary>
    Public LoadingDocument As Boolean
    Public DocOpened As Date
    ''' <summary>
    ''' Counts elements that LoadChildNodes gets past its skip checks. Only OpenXML resets it.
    ''' </summary>
    Public NodeCount As Integer
    ''' <summary>
    ''' Filled by ValidationEventHandler. ValidateDocumentXML replaces it with an empty builder on
    ''' each call.
    ''' </summary>
    Private ValidationMessages As New Text.StringBuilder

    ''' <summary>
    ''' Adds a Cartiglio element with default attributes as the last child of the root, only when
    ''' the root has no direct Cartiglio child; an existing one is left unchanged. doc defaults to
    ''' gDoc, and when both are Nothing nothing happens.
    ''' </summary>
    Public Sub AppendCartiglio(Optional ByVal doc As XmlDocument = Nothing)

        Dim eCartiglio As XmlElement
        Dim xnCartiglio As XmlNode

        If doc Is Nothing Then doc = gDoc

        If Not doc Is Nothing Then
            xnCartiglio = doc.DocumentElement.SelectSingleNode("Cartiglio")
            If xnCartiglio Is Nothing Then
                eCartiglio = doc.CreateElement("Cartiglio")
                doc.DocumentElement.AppendChild(eCartiglio)
                ' The attributes are set after the element is appended, so when doc is gDoc
                ' outside loading, the NodeChanged handler sees them as changes on an element that
                ' has no tree node yet and ignores them.
                eCartiglio.SetAttribute("Commessa", "00000")
                eCartiglio.SetAttribute("Client", "")
                eCartiglio.SetAttribute("MeridianFileName", "PRM000000_0RA")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the root's Cartiglio child and blanks the three header labels. The labels keep their
    ''' text when there is no Cartiglio. gDoc must be loaded, or the DocumentElement access throws.
    ''' </summary>
    Public Sub ClearCartiglio()
        Dim xnCartiglio As XmlNode = gDoc.DocumentElement.SelectSingleNode("Cartiglio")
        If Not xnCartiglio Is Nothing Then
            gDoc.DocumentElement.RemoveChild(xnCartiglio)
            frmMain.lblCommessa.Text = ""
            frmMain.lblClient.Text = ""
            frmMain.lblMeridian.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Copies the Cartiglio attributes into the header labels. A missing attribute shows as an
    ''' empty string, because GetAttribute returns "" for absent attributes.
    ''' </summary>
    Public Sub ShowCartiglio()
        Dim xnCartiglio As XmlNode = gDoc.DocumentElement.SelectSingleNode("Cartiglio")
        If Not xnCartiglio Is Nothing Then
            ' The implicit narrowing from XmlNode to XmlElement compiles because Option Strict is
            ' not on.
            Dim eCartiglio As XmlElement = xnCartiglio
            frmMain.lblCommessa.Text = eCartiglio.GetAttribute("Commessa")
            frmMain.lblClient.Text = eCartiglio.GetAttribute("Client")
            frmMain.lblMeridian.Text = eCartiglio.GetAttribute("MeridianFileName")
        End If
    End Sub

    ''' <summary>
    ''' Fill the dictionary of instruction name - icon
    ''' </summary>
    Friend Sub PopulateIconDictionary()

        ' Uses the loaded document's version when there is one. Otherwise it reads the version
        ' stored under key Count - 1 of the available versions, which assumes the keys run from 0
        ' without gaps.
        Dim CurrentVersion As Version = PUversion
        If CurrentVersion Is Nothing Then
            Dim Versions As Dictionary(Of Integer, String)
            Versions = XMLPUVersions.GetAvailablePUVersions()
            CurrentVersion = XMLPUVersions.ReadPUVersion(Versions(Versions.Count - 1))
        End If
        ' The map is built in a local dictionary and assigned at the end, so readers see either
        ' the old map or the complete new one. Keys not listed below get no entry, and
        ' GetInstructionIcon then returns "transparent".
        Dim tmpDic As New Dictionary(Of String, String)

        ' Only keys defined by the current version receive an icon. A character listed here but
        ' missing from that version's Instructions is not added.
        For Each InstrKey As String In CurrentVersion.Instructions.Keys
            ' Single-character keys and multi-character keys are handled in separate Select
            ' blocks. Several keys share an icon; for example "#", "<", ">", "=" and "?" all map
            ' to "Routine", and "C", "P", "s" and "E" map to "Branch".
            If InstrKey.Length = 1 Then
                Select Case InstrKey
                    Case "X" : tmpDic.Add(InstrKey, "CoordinateX")
                    Case "Y" : tmpDic.Add(InstrKey, "CoordinateY")
                    Case "Å" : tmpDic.Add(InstrKey, "CoordinateXLeft")
                    Case "Ä" : tmpDic.Add(InstrKey, "CoordinateXRight")
                    Case "]" : tmpDic.Add(InstrKey, "CoordinateZ")
                    Case "S" : tmpDic.Add(InstrKey, "Speed")
                    Case "#" : tmpDic.Add(InstrKey, "Routine")
                    Case "J" : tmpDic.Add(InstrKey, "Return")
                    Case "<" : tmpDic.Add(InstrKey, "Routine")
                    Case ">" : tmpDic.Add(InstrKey, "Routine")
                    Case "=" : tmpDic.Add(InstrKey, "Routine")
                    Case "?" : tmpDic.Add(InstrKey, "Routine")
                    Case "R" : tmpDic.Add(InstrKey, "Return")
                    Case "C" : tmpDic.Add(InstrKey, "Branch")
                    Case "P" : tmpDic.Add(InstrKey, "Branch")
                    Case "s" : tmpDic.Add(InstrKey, "Branch")
                    Case "c" : tmpDic.Add(InstrKey, "TimerSet")
                    Case "'" : tmpDic.Add(InstrKey, "Pause")
                    Case "!" : tmpDic.Add(InstrKey, "Stop")
                    Case "W" : tmpDic.Add(InstrKey, "TimerWait")
                    Case "w" : tmpDic.Add(InstrKey, "TimerWait")
                    Case "L" : tmpDic.Add(InstrKey, "InputRead")
                    Case "l" : tmpDic.Add(InstrKey, "InputRead")
                    Case "@" : tmpDic.Add(InstrKey, "InputPrgReadGroup")
                    Case "N" : tmpDic.Add(InstrKey, "N")
                    Case "*" : tmpDic.Add(InstrKey, "Message")
                    Case "Z" : tmpDic.Add(InstrKey, "LiftExtProg")
                    Case "z" : tmpDic.Add(InstrKey, "LiftExtHist")
                    Case "F" : tmpDic.Add(InstrKey, "AuxOn")
                    Case "f" : tmpDic.Add(InstrKey, "AuxOff")
                    Case "A" : tmpDic.Add(InstrKey, "AuxWait")
                    Case "§" : tmpDic.Add(InstrKey, "transparent")
                    Case "d" : tmpDic.Add(InstrKey, "Code")
                    Case "&" : tmpDic.Add(InstrKey, "transparent")
                    Case "M" : tmpDic.Add(InstrKey, "MoveCell")
                    Case "D" : tmpDic.Add(InstrKey, "CodeHist")
                    Case "m" : tmpDic.Add(InstrKey, "PWM")
                    Case "B" : tmpDic.Add(InstrKey, "FlagOn")
                    Case "b" : tmpDic.Add(InstrKey, "FlagOff")
                    Case "V" : tmpDic.Add(InstrKey, "FlagRead")
                    Case "e" : tmpDic.Add(InstrKey, "TimerRead")
                    Case "a" : tmpDic.Add(InstrKey, "MoveNumber")
                    Case "-" : tmpDic.Add(InstrKey, "CellDec")
                    Case "_" : tmpDic.Add(InstrKey, "Case")
                    Case "E" : tmpDic.Add(InstrKey, "Branch")
                    Case "~" : tmpDic.Add(InstrKey, "MoveShift")
                    Case ":" : tmpDic.Add(InstrKey, "transparent")
                    Case "g" : tmpDic.Add(InstrKey, "OutputRead")
                    Case "O" : tmpDic.Add(InstrKey, "OutputOn")
                    Case "o" : tmpDic.Add(InstrKey, "OutputOff")
                    Case "Q" : tmpDic.Add(InstrKey, "FlagTimedOn")
                    Case "q" : tmpDic.Add(InstrKey, "FlagTimedOff")
                    Case "T" : tmpDic.Add(InstrKey, "OutputTimedOn")
                    Case "t" : tmpDic.Add(InstrKey, "OutputTimedOff")
                    Case "I" : tmpDic.Add(InstrKey, "InputWaitOn")
                    Case "i" : tmpDic.Add(InstrKey, "InputWaitOff")
                    Case "U" : tmpDic.Add(InstrKey, "FlagWaitOn")
                    Case "u" : tmpDic.Add(InstrKey, "FlagWaitOff")
                    Case "(" : tmpDic.Add(InstrKey, "OutputWaitOn")
                    Case ")" : tmpDic.Add(InstrKey, "OutputWaitOff")
                    Case "G" : tmpDic.Add(InstrKey, "FlagConfig")
                    Case "." : tmpDic.Add(InstrKey, "FlagConfig")
                    Case "{" : tmpDic.Add(InstrKey, "InstrConfig")
                    Case "\" : tmpDic.Add(InstrKey, "RS232")
                    Case "," : tmpDic.Add(InstrKey, "TimerWaitReduced")
                End Select
            Else
                ' "Hc00" and "Kc00" match the keys GetInstructionIcon builds by appending "00"
                ' when an instruction's ASCII code ends in "c00".
                Select Case InstrKey
                    Case "Hc" : tmpDic.Add(InstrKey, "BranchCond")
                    Case "HP" : tmpDic.Add(InstrKey, "BranchCond")
                    Case "HS" : tmpDic.Add(InstrKey, "BranchCond")
                    Case "Kc" : tmpDic.Add(InstrKey, "BranchCond")
                    Case "KP" : tmpDic.Add(InstrKey, "BranchCond")
                    Case "KS" : tmpDic.Add(InstrKey, "BranchCond")
                    Case "vY" : tmpDic.Add(InstrKey, "SpdPos")
                    Case "SY" : tmpDic.Add(InstrKey, "SpdPos")
                    Case "Hc00" : tmpDic.Add(InstrKey, "ReturnCond")
                    Case "Kc00" : tmpDic.Add(InstrKey, "ReturnCond")
                End Select
            End If
        Next
        InstructionIconPerKey = tmpDic
    End Sub

    ''' <summary>
    ''' Gets the current Folder of the XML file
    ''' </summary>
    Public Function CurrentPath() As String
        Dim path As String = ""
        If Not gDoc Is Nothing Then
            path = gDoc.BaseURI
            ' "file:///C:/x" keeps "C:/x"; "file:///x", a path with no drive letter, keeps its root "/x".
            If Left(LCase(path), 8) = "file:///" Then path = Mid(path, If(Mid(path, 10, 1) = ":", 9, 8))
            If Left(LCase(path), 8) = "file:///" Then path = Mid(path, 9)
            If LCase(path).StartsWith("file:") Then path = Mid(path, 6)
            path = Replace(path, "/", "\")
        Else
            ' With no document open, the Installations folder under the application path is
            ' returned.
            path = basGlobal.gAppPath & "\Installations"
        End If

        Return path

    End Function

    ''' <summary>
    ''' Rewrites the first "Programs.xsd" in the file on disk to "Programs2008.xsd", the schema
    ''' ValidateDocumentXML loads. The file is written only when the text is found, and an updated
    ''' file is not changed again because "Programs2008.xsd" does not contain "Programs.xsd". Any
    ''' read or write error is swallowed, so the caller's own load reports problems instead.
    ''' </summary>
    Public Sub UpdateSchema(Path As String)

        Try
            Dim fInput As Scripting.ITextStream = fso.OpenTextFile(Path, Scripting.IOMode.ForReading)
            Dim Text As String = fInput.ReadAll()
            fInput.Close()
            Dim found As Integer = InStr(Text, "Programs.xsd")
            If found > 0 Then
                ' Example: with the match at character 20, the result is the first 19 characters,
                ' then "Programs2008.xsd", then the text from character 32, just past the
                ' 12-character old name.
                Text = Microsoft.VisualBasic.Left(Text, found - 1) & "Programs2008.xsd" & Mid(Text, found + "Programs.xsd".Length)
                Dim fOutput As Scripting.TextStream = fso.OpenTextFile(Path, Scripting.IOMode.ForWriting)
                fOutput.Write(Text)
                fOutput.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loads the XML file into the XML Objects and creates the treeview
    ''' </summary>
    ''' <param name="Path">XMl file to be loaded</param>
    ''' <param name="Problems">Count of references incorrectly decoded</param>
    Public Function OpenXML(ByVal Path As String, ByRef Problems As Integer) As Boolean

        ' The schema reference is patched before either load, so gDoc and mDoc read identical
        ' text.
        UpdateSchema(Path)

        ' Set before the new gDoc is assigned, so the NodeChanged and NodeRemoving handlers ignore
        ' the corrections, attribute normalisations and renumbering done during the load.
        LoadingDocument = True
        ProblemDecoding = 0
        gDoc = New XmlDocument
        gDoc.PreserveWhitespace = False
        mDoc = New XmlDocument
        mDoc.PreserveWhitespace = False

        mTree = frmMain.tvwBox
        NodeCount = 0
        Try
            gDoc.Load(Path)

            ' The second copy is the baseline DirtyXML compares against. The element map is built
            ' here, before MakeCorrectionsToXMLfile changes gDoc, so pairs are made while both
            ' trees still have the same shape.
            mDoc.Load(Path)
            Map_gDoc_to_mDoc()

        Catch ex As Exception
            ' On any load or mapping error, the user sees the message, gDoc and mDoc are set to
            ' Nothing, and the function returns False.
            MsgBox(ex.Message & vbCrLf & gTR("Could not open the file"), MsgBoxStyle.Exclamation)
            gDoc = Nothing
            mDoc = Nothing
            Return False
        End Try

        ' Cartiglio is added before the tree is built, and LoadChildNodes skips it, so it never
        ' appears as a tree node.
        AppendCartiglio()
        ShowCartiglio()

        ValidateAndMakeDictionariesAndLoadXml(gDoc, mTree)

        Problems = ProblemDecoding
        ' Both steps look up tree nodes through NodePerXML, which only exists after the tree and
        ' dictionaries have been built in the previous step.
        FillAncestorCheckMarks()
        Call RenumberRobotsAndLiftouts()
        LoadingDocument = False
        ' DocOpened is stamped only after a successful open.
        DocOpened = Now

        Return True

    End Function

    ''' <summary>
    ''' Loads the XML file into the import variables and creates the treeview for import
    ''' </summary>
    ''' <param name="Path">XMl file to be loaded</param>
    ''' <param name="Problems">Count of references incorrectly decoded</param>
    Public Function ImportXML(ByVal Path As String, ByRef Problems As Integer) As Boolean
        ' Works like OpenXML but targets iDoc and tvwImp. It creates no baseline copy, adds no
        ' Cartiglio, fills no check marks and does not set LoadingDocument; iDoc raises no handled
        ' events.
        UpdateSchema(Path)

        ProblemDecoding = 0
        iDoc = New XmlDocument
        iDoc.PreserveWhitespace = False
        mTree = frmMain.tvwImp
        Try
            iDoc.Load(Path)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & gTR("Could not open the file"), MsgBoxStyle.Exclamation)
            iDoc = Nothing
            Return False
        End Try

        ValidateAndMakeDictionariesAndLoadXml(iDoc, mTree)
        Problems = ProblemDecoding
        ' Passing iDoc makes the renumbering use ImpNodePerXML. RenumberRobotsAndLiftouts returns
        ' at once when gDoc is Nothing, so an import with no open document keeps its numbers.
        Call RenumberRobotsAndLiftouts(iDoc)
        Return True

    End Function

    ''' <summary>
    ''' Shared loading pipeline: version, lookup tables, corrections, validation, then tree and
    ''' dictionaries. Doc must be the document whose elements LoadChildNodes walks into mTree.
    ''' </summary>
    Private Sub ValidateAndMakeDictionariesAndLoadXml(ByVal Doc As XmlDocument, ByVal Tree As TreeView)
        Dim eRoot As XmlElement
        Dim eProject As XmlElement

        eRoot = Doc.DocumentElement

        ' Only the running document sets PUversion, so an imported file is decoded with the
        ' running document's version. A root with no Project child makes eProject Nothing, and the
        ' GetAttribute call throws.
        If Doc Is gDoc Then
            eProject = eRoot.SelectSingleNode("Project")
            PUversion = XMLPUVersions.ReadPUVersion(eProject.GetAttribute("PUversion"))
        End If

        ' The instruction lookup tables must exist before LoadChildNodes decodes instruction
        ' captions.
        Call basNodeFinder.MakeInstructionsUsingArgument()
        Call basNodeFinder.MakeDisplayASCCIdictionaries()

        ' Corrections run before validation, so the schema sees the updated structure. For gDoc
        ' they also re-read PUversion after normalising the version attribute.
        Call MakeCorrectionsToXMLfile(Doc)

        Call ValidateDocumentXML(Doc)

        ' Progress counters are reset for each document, and DocSize is taken after corrections.
        AccLoad = 0
        DocSize = Doc.OuterXml.Length

        ' ********* DIFFERENCES IN THIS TO THE IMPORT ENTRY

        If Doc Is gDoc Then basTransactions.ClearUndoRedoManager()
        ' Passing Nothing as parent makes LoadChildNodes add the root at the top level of mTree,
        ' which the caller has already pointed at Tree.
        Call LoadChildNodes(eRoot, Nothing)
        Call MakeTreeNodeDictionary(Tree)

        ' Expands only the first top-level node; an empty tree is left alone.
        If Tree.Nodes.Count > 0 Then Tree.Nodes(0).Expand()

    End Sub

    ''' <summary>
    ''' Recomputes the check icon of every section element in gDoc and of all its ancestors.
    ''' GetElementsByTagName searches the whole document, so sections under every Robot and Liftout
    ''' are covered. Each section must have a node in NodePerXML, or Item throws.
    ''' </summary>
    Public Sub FillAncestorCheckMarks()
        Dim xnList As XmlNodeList
        Dim xn As XmlNode
        ' Names carry underscores, as in the XML. SetNodeIcon compares them after turning
        ' underscores into spaces.
        Dim xeNodes() As String = Split("Programs|Subroutines|Indirect_Call_Subroutines|Procedures|Reserved_Subroutines", "|")
        For x As Integer = 0 To xeNodes.Length - 1
            xnList = gDoc.GetElementsByTagName(xeNodes(x))
            For Each xn In xnList
                PropagateCheckmarkToAncestors(NodePerXML.Item(xn))
            Next xn
        Next x

    End Sub
    ''' <summary>
    ''' Sets a node's icon from its descendants and then repeats for each ancestor up to the root.
    ''' The walk stops at the first node whose icon is not "halfchecked", "checked" or "unchecked";
    ''' an empty ImageKey passes the test, because InStr finds an empty string at position 1.
    ''' </summary>
    Public Sub PropagateCheckmarkToAncestors(ByVal n As TreeNode)

        If InStr(" halfchecked checked unchecked ", n.ImageKey) = 0 Then Exit Sub


        Dim hasChecked As Boolean = False, hasUnchk As Boolean = False

        ' Each helper sets its flag when some R, Messages or PrcNames node in the subtree,
        ' including n itself, has children and shows that icon. Example: a section holding one
        ' checked R and one unchecked R, both with children, becomes "halfchecked".
        HasAnyDescendantChecked(n, hasChecked)
        HasAnyDescendantUnchecked(n, hasUnchk)

        If hasUnchk And hasChecked Then
            n.ImageKey = "halfchecked"
        ElseIf hasChecked Then
            n.ImageKey = "checked"
        ElseIf hasUnchk Then
            n.ImageKey = "unchecked"
        ElseIf Not (hasUnchk Or hasChecked) Then
            n.ImageKey = "unchecked"
        End If
        n.SelectedImageKey = n.ImageKey

        ' Recursion climbs one parent at a time. Each ancestor is recomputed from its whole
        ' subtree, not only from the node that changed.
        If Not n.Parent Is Nothing Then PropagateCheckmarkToAncestors(n.Parent)

    End Sub

    ''' <summary>
    ''' Chooses the icon from the element name with underscores turned into spaces. Names are
    ''' matched between spaces, so the three-word section "Indirect Call Subroutines" is found
    ''' inside Sections.
    ''' </summary>
    Public Sub SetNodeIcon(ByVal n As TreeNode, ByVal xe As XmlElement)
        Dim Sections As String = " Programs Subroutines Indirect Call Subroutines Procedures Reserved Subroutines"
        Dim ImgKey As String = "chess"
        Dim nodeName As String = xe.Name
        nodeName = Replace(nodeName, "_", " ")

        ' Containers start "unchecked". Only R, Messages and PrcNames elements can start
        ' "checked", from Checked="1".
        If InStr(Sections & " Machine Robot Liftout R Messages PrcNames ", " " & nodeName & " ") > 0 Then
            ImgKey = "unchecked"
            If InStr(" R Messages PrcNames ", " " & nodeName & " ") > 0 Then
                If xe.GetAttribute("Checked") = "1" Then ImgKey = "checked"
            End If
        Else
            Select Case nodeName
                ' The icon of a D descriptor depends on its parent's name. A parent not listed
                ' keeps "description".
                Case "D"
                    ImgKey = "description"
                    If xe.ParentNode.Name = "CoordinatesX" Then ImgKey = "X"
                    If xe.ParentNode.Name = "CoordinatesY" Then ImgKey = "Y"
                    If xe.ParentNode.Name = "Inputs" Then ImgKey = "input"
                    If xe.ParentNode.Name = "Outputs" Then ImgKey = "output"
                    If xe.ParentNode.Name = "Numbers" Then ImgKey = "number"
                    If xe.ParentNode.Name = "Cases" Then ImgKey = "case"
                    If xe.ParentNode.Name = "Cells" Then ImgKey = "cell"
                    If xe.ParentNode.Name = "Flags" Then ImgKey = "flag"
                    If xe.ParentNode.Name = "Timers" Then ImgKey = "timer"
                    If xe.ParentNode.Name = "Auxiliaries" Then ImgKey = "auxiliarie"
                    If xe.ParentNode.Name = "PrcNames" Then ImgKey = "prcnames"
                    If xe.ParentNode.Name = "Messages" Then ImgKey = "messages"
                Case "I" : ImgKey = GetInstructionIcon(xe)
                Case "CoordinatesX" : ImgKey = "X"
                Case "CoordinatesY" : ImgKey = "Y"
                Case "Descriptions" : ImgKey = "description"
                Case "DestinationsTable" : ImgKey = "table"
                Case "GeneralInfo" : ImgKey = "general"
                Case "Project" : ImgKey = "project"
                ' A child of Descriptions uses its lowercased name minus the last character. For
                ' example, "Inputs" gives "input", "Flags" gives "flag" and "Auxiliaries" gives
                ' "auxiliarie", matching the D icons above. Any other element keeps "chess".
                Case Else
                    If xe.ParentNode.Name = "Descriptions" Then _
                        ImgKey = Left(LCase(nodeName), nodeName.Length - 1)
            End Select
        End If

        n.ImageKey = ImgKey
        n.SelectedImageKey = ImgKey

    End Sub

    ''' <summary>
    ''' Finds the node's element in the dictionary of the tree the node belongs to. A node not in
    ''' tvwBox, including one detached from any tree, is looked up in XMLPerImpNode. Any failure
    ''' returns "".
    ''' </summary>
    Friend Function GetInstructionIcon(ByVal n As TreeNode) As String

        Dim iName As String = ""
        Try

            Dim xe As XmlElement
            If n.TreeView Is frmMain.tvwBox Then
                xe = XMLPerNode.Item(n)
            Else
                xe = XMLPerImpNode.Item(n)
            End If
            iName = GetInstructionIcon(xe)
        Catch ex As Exception
        End Try

        Return iName

    End Function
    ''' <summary>
    ''' Uses the element's A attribute as the instruction code. A failure returns "".
    ''' </summary>
    Friend Function GetInstructionIcon(ByVal xe As XmlElement) As String

        Dim iName As String = ""
        Try
            iName = GetInstructionIcon(xe.GetAttribute("A"), True)
        Catch ex As Exception

        End Try
        Return iName

    End Function

    ''' <summary>
    ''' When line numbers are shown and Instruction is True, every instruction gets the "Line" icon
    ''' except codes starting with "§", which stay "transparent". Otherwise the icon comes from the
    ''' key MakeKey builds and falls back to "transparent".
    ''' </summary>
    Friend Function GetInstructionIcon(ByVal ASCII As String, Optional ByVal Instruction As Boolean = True) As String

        Dim iName As String = "transparent"


        If frmMain.mnuShowLineNumbers.Checked AndAlso Instruction Then
            If Not Left(ASCII, 1) = "§" Then iName = "Line"
        Else
            Dim Key As String = XMLPUVersions.MakeKey(ASCII, Instruction)

            ' Example: a code ending in "c00" gets "00" appended to its key, so it can reach the
            ' "Hc00" or "Kc00" entries.
            If Right(ASCII, 3) = "c00" Then Key = Key & "00"

            If InstructionIconPerKey.ContainsKey(Key) Then iName = InstructionIconPerKey.Item(Key)

            ' Speed icons are chosen by the code's last character. For example, a code ending in
            ' "3" gives "Speed3", replacing the dictionary's "Speed".
            If Key = "S" Then iName = "Speed" & Right(ASCII, 1)
        End If

        Return iName

    End Function

    ''' <summary>
    ''' Refreshes an existing node's icon from its element's current A attribute.
    ''' </summary>
    Friend Sub SetInstructionIcon(ByVal n As TreeNode)
        Dim iName As String = GetInstructionIcon(n)
        n.ImageKey = iName
        n.SelectedImageKey = iName
    End Sub

    ''' <summary>
    ''' Depth-first build of tree nodes for xp and its element descendants, in document order. With
    ''' IncludeParent False, p itself stands for xp and only the children are added under it.
    ''' </summary>
    Public Sub LoadChildNodes(ByVal xp As XmlElement, ByVal p As TreeNode, Optional ByVal IncludeParent As Boolean = True)
        Dim tChildNode As TreeNode = Nothing
        If IncludeParent Then

            Dim ErrorCount As Integer
            Dim NodeName As String
            Dim s As String
            Dim ni As clsNodeInfo

            NodeName = xp.Name
            NodeName = Replace(NodeName, "_", " ")

            ' ReceivedFile, BasicInformation and Cartiglio are skipped together with their whole
            ' subtrees, before any counting or progress update.
            If NodeName = "ReceivedFile" Then Exit Sub
            If InStr(" BasicInformation Cartiglio ", " " & NodeName & " ") > 0 Then GoTo NextChildNode
            ' This snapshot lets decoding failures during this element's caption turn its node
            ' red.
            ErrorCount = ProblemDecoding
            ' An Auxiliaries child's X is rewritten as whole-number text. For example, "07"
            ' becomes "7", and non-numeric text becomes "0" through Val.
            If xp.ParentNode.Name = "Auxiliaries" Then xp.SetAttribute("X", Val(xp.GetAttribute("X")).ToString("0"))
            ' Normalises the type "Sbr" to "SbR". For gDoc this runs while LoadingDocument is
            ' True, so it is not recorded as an edit.
            If xp.HasAttribute("T") Then _
                If xp.GetAttribute("T") = "Sbr" Then xp.SetAttribute("T", "SbR")

            ' xp is passed, so GetNodeCaption treats this as a new node and p as its parent.
            s = GetNodeCaption(p, xp, NodeName)
            If p Is Nothing Then
                tChildNode = mTree.Nodes.Add(s)
            Else
                tChildNode = p.Nodes.Add(s)
            End If
            'Fill node info
            ni = New clsNodeInfo
            ' The clsNodeInfo in Tag links the node back to its element. mMakeTreeNodeDictionary
            ' later reads it to fill the lookup dictionaries.
            tChildNode.Tag = ni
            ni.XMLelement = xp

            ' Only the main tree sets gLocked, so importing a locked Machine does not lock the
            ' editor.
            If xp.Name = "Machine" Then If tChildNode.TreeView.Name = "tvwBox" Then gLocked = xp.GetAttribute("Locked") = "1"

            If xp.Name = "Project" Then
                ' Any value other than "0" enables move instructions. A missing attribute leaves
                ' the previous setting.
                If xp.HasAttribute("UseMoveInstructions") Then basGlobal.UseMoveInstructions = xp.GetAttribute("UseMoveInstructions") <> "0"
            End If

            If ProblemDecoding > ErrorCount Then tChildNode.ForeColor = Color.Red

            SetNodeIcon(tChildNode, xp)

        Else
            tChildNode = p
        End If

        ' Counted after the parent step, including when IncludeParent is False.
        NodeCount += 1
        Dim oChild As XmlNode
        Dim eChild As XmlElement
        Dim sType As XmlNodeType
        ' Only element children are loaded. Text and comments, such as the ones corrections leave
        ' behind, get no node.
        For Each oChild In xp.ChildNodes
            sType = oChild.NodeType
            If sType = Xml.XmlNodeType.Element Then
                eChild = oChild
                Call LoadChildNodes(eChild, tChildNode)
            Else

            End If
        Next

        ' Progress advances when finishing an element whose parent node is at level 1. Integer
        ' division gives whole percents; for example, 2500 of 10000 characters reports 25.
        If (frmMain.StatusProgress.Visible) Then
            If Not p Is Nothing AndAlso p.Level = 1 Then
                AccLoad += xp.OuterXml.Length
                frmMain.LoadProgressUpdate(CInt(AccLoad * 100 \ DocSize))
            End If
        End If

NextChildNode:
    End Sub

    ''' <summary>
    '''  Adds the XmlElement given and its descendants to the tree
    ''' </summary>
    ''' <param name="xe">The XmlElement to add to the TreeView</param>
    ''' <param name="p">The parent node where the new one is going to be added as child</param>
    ''' <param name="n">The base node where the new one is added as brother.
    ''' If n is nothing, the node is added as the last child of p</param>
    Public Function LoadNodeAt(ByVal xe As XmlElement, ByVal p As TreeNode, ByVal n As TreeNode) As TreeNode
        ' Adds an already-built element and its element descendants to the tree after loading. It
        ' returns Nothing when p is Nothing or the main tree is empty. The lookup dictionaries are
        ' not changed here.
        Dim tChildNode As TreeNode = Nothing
        If p Is Nothing Then Return Nothing

        Dim ni As clsNodeInfo
        Dim nds As System.Windows.Forms.TreeNodeCollection
        nds = frmMain.tvwBox.Nodes
        If nds.Count = 0 Then Return Nothing

        Dim s As String
        s = xe.Name
        s = Replace(s, "_", " ")
        s = GetNodeCaption(p, xe, s)
        If n Is Nothing Then
            tChildNode = p.Nodes.Add(s)
        Else
            ' Inserting at n's index places the new node just before n.
            tChildNode = p.Nodes.Insert(n.Index, s)
        End If
        'Fill node info
        ni = New clsNodeInfo
        tChildNode.Tag = ni
        ni.XMLelement = xe
        ' Outside loading, the Checked attribute is dropped, so an inserted or pasted R, Messages
        ' or PrcNames starts with the "unchecked" icon.
        If Not LoadingDocument Then xe.RemoveAttribute("Checked")
        SetNodeIcon(tChildNode, xe)

        For Each oChild As XmlNode In xe.ChildNodes
            ' Children are appended in document order by passing Nothing as the sibling.
            If oChild.NodeType = Xml.XmlNodeType.Element Then LoadNodeAt(oChild, tChildNode, Nothing)
        Next

        Return tChildNode

    End Function

    ''' <summary>
    ''' Returns the string to be used as caption of the given node.
    ''' </summary>
    ''' <param name="n">The Node</param>
    ''' <returns>The caption for the node</returns>
    Public Function GetNodeCaption(ByVal n As TreeNode, Optional ByVal xp As XmlElement = Nothing, Optional ByVal s As String = Nothing) As String

        ' Works in two modes. When xp is given, a node is being created: n is its future parent
        ' and s its display name. Otherwise n is an existing node, and the element and name are
        ' read from its Tag.
        Dim NewNodeSection As Boolean = xp IsNot Nothing
        Dim ErrorCount As Integer
        Dim xn As XmlElement
        Dim ni As clsNodeInfo
        Dim tn As TreeNode

        ' An existing-node call with no node has nothing to describe.
        If Not NewNodeSection And n Is Nothing Then Return ""

        If Not NewNodeSection Then
            ni = n.Tag
            xp = ni.XMLelement
            s = xp.Name
            s = Replace(s, "_", " ")
        End If

        Select Case s
            Case "I"
                ErrorCount = ProblemDecoding
                s = GetInstructionWithComment(xp, n, NewNodeSection)
                ' Only existing nodes are recoloured here. New nodes are coloured by
                ' LoadChildNodes after this returns.
                If Not NewNodeSection Then
                    If ProblemDecoding > ErrorCount Then
                        n.ForeColor = Color.Red
                    Else
                        n.ForeColor = Color.Black
                    End If
                End If
            Case "D"
                ' Example: X="3" with D="Clamp" gives "3 - Clamp".
                s = xp.GetAttribute("X") & " - " & xp.GetAttribute("D")
            Case "R"
                s = xp.GetAttribute("T") & " N°" & xp.GetAttribute("X")

                If xp.ChildNodes.Count > 0 Then
                    xn = xp.SelectSingleNode("I")
                    If Not xn Is Nothing Then
                        s = s & " " & xn.GetAttribute("C")
                    End If
                End If
            ' Joins the translated word, Number, T, the translated Grip and N, with single spaces.
            Case "Robot"
                s = gTR(s) & " " & xp.GetAttribute("Number") & " " & xp.GetAttribute("T") _
                    & " " & gTR(xp.GetAttribute("Grip")) & " " & xp.GetAttribute("N")
            Case "Liftout"
                s = gTR(s) & " " & xp.GetAttribute("Number") & " " & xp.GetAttribute("N")
            Case "Project"
                s = gTR(s)
                ' The Project caption lists every attribute as translated name=value.
                s &= GetAttributesString(xp)
            Case "Machine"
                s = gTR(s) & " " & xp.GetAttribute("N") & " " & gTR("Revision") & " " & xp.GetAttribute("Revision")
                If xp.GetAttribute("Locked") = "1" Then s &= " " & gTR("Locked")
            ' Names of up to five characters stay untranslated. Longer ones use the parent tree
            ' node: tn is n itself in new-node mode and n's parent otherwise.
            Case Else
                If s.Length > 5 Then
                    If NewNodeSection Then
                        tn = n
                    Else
                        tn = n.Parent
                    End If
                    If Not tn Is Nothing Then
                        ' Section names get their count of direct R children, for example
                        ' "Programs (3)". The name is searched inside the list, so any name found
                        ' there, such as "Subroutines", takes this path.
                        If InStr("Programs Subroutines Procedures Indirect Call Subroutines Reserved Subroutines", s) > 0 Then
                            s = gTR(s) & " (" & xp.SelectNodes("R").Count & ")"
                        Else
                            ni = tn.Tag
                            ' The element compared here is the parent's. Names directly under
                            ' Configuration keep their raw text.
                            If Not ni.XMLelement.Name = "Configuration" Then s = gTR(s)
                        End If
                    End If
                End If
                ' Configuration entries show their V value, as "Name = value".
                If xp.ParentNode.Name = "Configuration" Then s &= " = " & xp.GetAttribute("V")

        End Select
        Return s

    End Function

    ''' <summary>
    ''' Clears the running document's state. mDoc, the maps, XMLPerNode and the tree are left as
    ''' they are. With gDoc Nothing, DirtyXML returns False and SaveXML does nothing.
    ''' </summary>
    Public Sub CloseXML()
        gDoc = Nothing
        gLocked = False
        PUversion = Nothing

        NodePerXML = Nothing
        basGlobal.UseMoveInstructions = False
    End Sub

    ''' <summary>
    ''' Compares the full serialised text. Any difference counts, including corrections applied to
    ''' gDoc while loading, which mDoc does not receive.
    ''' </summary>
    Public Function DirtyXML() As Boolean

        If gDoc Is Nothing OrElse mDoc Is Nothing Then Return False

        DirtyXML = mDoc.OuterXml <> gDoc.OuterXml

    End Function

    ''' <summary>
    ''' Validation messages are shown without stopping the save. LastSaved is set after loading, so
    ''' it fires NodeChanged and can add a transaction, but the undo history is cleared after a
    ''' successful save. A failed save keeps the history.
    ''' </summary>
    Public Sub SaveXML(Optional ByVal Path As String = "")
        If gDoc Is Nothing Then Exit Sub

        Try
            ValidateDocumentXML(gDoc)
        Catch ex As Exception

        End Try

        ' Takes the first Project element anywhere in the document. With none, eProject is Nothing
        ' and SetAttribute throws.
        Dim eProject As Xml.XmlElement = gDoc.GetElementsByTagName("Project").Item(0)
        eProject.SetAttribute("LastSaved", Now.ToShortDateString & " " & Now.ToLongTimeString)

        Try
            If Len(Path) = 0 Then
                Path = CurrentPath()
                gDoc.Save(Path)
                ' Reloading the baseline after saving in place makes DirtyXML False. Saving to
                ' another path leaves mDoc unchanged, and the element maps are not rebuilt in
                ' either case.
                mDoc.Load(Path)
            Else
                gDoc.Save(Path)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & gTR("Could not save the file"), MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        ClearUndoRedoManager()

    End Sub

    ''' <summary>
    ''' Assigns fresh dictionaries to the main or import globals first, then fills them from the
    ''' first top-level node down. An empty tree makes Nodes(0) throw.
    ''' </summary>
    Public Sub MakeTreeNodeDictionary(ByVal Tree As TreeView)
        Dim dd As New Dictionary(Of XmlElement, TreeNode)
        Dim tt As New Dictionary(Of TreeNode, XmlElement)
        If Tree Is frmMain.tvwBox Then
            NodePerXML = dd
            XMLPerNode = tt
        Else
            ImpNodePerXML = dd
            XMLPerImpNode = tt
        End If
        mMakeTreeNodeDictionary(Tree.Nodes(0), dd, tt)
    End Sub

    ''' <summary>
    ''' Example: PUversion="01.01" gives " " plus the translated name, then "=01.01". Each attribute
    ''' adds a leading space.
    ''' </summary>
    Public Function GetAttributesString(ByVal xp As XmlElement) As String
        Dim s As String = ""
        Dim Attr As XmlAttribute
        For Each Attr In xp.Attributes
            s &= " " & gTR(Attr.Name) & "=" & Attr.Value
        Next Attr
        Return s
    End Function

    ''' <summary>
    ''' Removes backslashes, then replaces each leading single-digit range of the form "[d-d]" with
    ''' "#". Example: "AB\[0-9]" becomes "AB[0-9]" and then "AB#", and "[0-9][0-9]" becomes "##".
    ''' </summary>
    Public Function GetPatternString(ByVal Pattern As String) As String
        Dim s As String = Pattern


        s = Replace(s, "\", "")

        Dim p, p2 As Integer
        Do
            p = InStr(1, s, "[")
            If p = 0 Then Exit Do
            p2 = InStr(1, s, "]")
            If p2 = 0 Then Exit Do
            ' The loop stops at the first "[" not followed by digit, "-", digit. Because p2 is the
            ' first "]" in the whole string, a "]" appearing before the "[" also ends the
            ' replacements.
            If Mid(s, p + 2, 1) <> "-" Then Exit Do
            If Not IsNumeric(Mid(s, p + 1, 1)) Then Exit Do
            If Not IsNumeric(Mid(s, p2 - 1, 1)) Then Exit Do
            'We have an appropriate situation
            s = Left(s, p - 1) & "#" & Mid(s, p2 + 1)
        Loop
        GetPatternString = s

    End Function

    ''' <summary>
    ''' Corrects the linear numbers of robots and liftouts
    ''' </summary>
    ''' <param name="tDoc">If Nothing, refers to gDoc, otherwise, to the XmlDocument passed</param>
    ''' <history>
    ''' Updates attribute "Number" of Robot and Liftout, also when loading or
    ''' importing a new file, and renames the tree nodes to meet the new numbering
    ''' </history>
    Public Sub RenumberRobotsAndLiftouts(Optional ByVal tDoc As XmlDocument = Nothing)
        ' Numbers Robots 01, 02 and so on in document order, then numbers Liftouts starting again
        ' from 01, and renames each node's caption. gDoc must be loaded even when tDoc is another
        ' document.
        If gDoc Is Nothing Then Exit Sub

        If tDoc Is Nothing Then tDoc = gDoc

        Dim Robot As Integer = 0
        Dim s As String = ""

        For Each NodeName As String In Split("Robot Liftout", " ")
            ' s holds the previous name, so the count restarts when moving from Robot to Liftout.
            If NodeName = "Liftout" And s = "Robot" Then Robot = 0
            For Each xe As Xml.XmlElement In tDoc.DocumentElement.GetElementsByTagName(NodeName)
                Robot += 1
                ' Example: the third Robot gets "03". After loading, this fires NodeChanged, and
                ' ChangeTransaction runs when the value actually changes.
                xe.SetAttribute("Number", Format(Robot, "00"))
                Dim n As TreeNode = Nothing

                If tDoc Is gDoc Then
                    ' Every Robot and Liftout needs a node in the matching dictionary, or Item
                    ' throws.
                    n = NodePerXML.Item(xe)
                Else
                    n = ImpNodePerXML.Item(xe)
                End If
                RenameNode(n, GetNodeCaption(n), True)
            Next
            s = NodeName
        Next
    End Sub

#Region " DETECTION OF MODIFICATIONS BY THE OBJECTS "

    ''' <summary>
    ''' Records attribute value edits. It acts only when the changed node's parent is an attribute,
    ''' its value really differs, and the owning element has a tree node; insertions and removals
    ''' pass through without action.
    ''' </summary>
    Private Sub gDoc_NodeChanged(ByVal sender As Object, ByVal e As System.Xml.XmlNodeChangedEventArgs) Handles gDoc.NodeChanged

        If LoadingDocument Then Exit Sub

        Select Case e.Action

                'The node changed could be each one:  Element, Attribut or Text

            Case XmlNodeChangedAction.Insert
                'Insert Attribute: The node changed would be the owner of the attribute

            Case XmlNodeChangedAction.Remove
                'Probably the attribute was removed when loading...

            Case XmlNodeChangedAction.Change

                If e.OldValue <> e.NewValue Then

                    Dim xp As XmlNode
                    Dim xa As XmlAttribute
                    Dim xe As XmlElement
                    xp = e.Node.ParentNode

                    'The change is the node is an attribute
                    If xp.NodeType = XmlNodeType.Attribute Then

                        xa = CType(xp, XmlAttribute)
                        xe = xa.OwnerElement

                        If NodePerXML.ContainsKey(xe) Then

                            ' Passes the element, its tree node, the attribute and both values so
                            ' the change can be undone.
                            ChangeTransaction(xe, NodePerXML.Item(xe), xa, e.OldValue, e.NewValue)

                        End If


                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Inserted nodes are not recorded here. Every case is empty once loading has ended.
    ''' </summary>
    Private Sub gDoc_NodeInserted(ByVal sender As Object, ByVal e As System.Xml.XmlNodeChangedEventArgs) Handles gDoc.NodeInserted

        'The node inserted could be each one:  Element, Attribut or Text

        'At the time of loading, is managed explicitely in LoadChildNodes
        If LoadingDocument Then Exit Sub

        Select Case e.Node.NodeType
            Case XmlNodeType.Element
            Case XmlNodeType.Attribute
            Case XmlNodeType.Text
        End Select

    End Sub

    ''' <summary>
    ''' Runs before the removal, while the element still has its parent and next sibling. The
    ''' deletion is recorded along with the next element sibling, which marks the position it held.
    ''' </summary>
    Private Sub gDoc_NodeRemoving(ByVal sender As Object, ByVal e As System.Xml.XmlNodeChangedEventArgs) Handles gDoc.NodeRemoving

        'At the time of loading, is managed explicitely in LoadChildNodes
        If LoadingDocument Then Exit Sub

        If e.Node.NodeType = XmlNodeType.Element Then

            Dim xeNode = CType(e.Node, XmlElement)
            Dim xeNext As XmlElement = Nothing

            ' For the last child, xeNext stays Nothing. Otherwise text and comment siblings are
            ' skipped until an element is found.
            If Not e.OldParent.LastChild Is xeNode Then
                'Get the new next node after... the old
                Dim xnNext As XmlNode = xeNode.NextSibling
                While (Not xnNext Is Nothing)
                    If xnNext.NodeType = XmlNodeType.Element Then
                        xeNext = xnNext
                        Exit While
                    Else
                        xnNext = xnNext.NextSibling
                    End If
                End While
            End If

            Dim sCaption As String = ""
            ' The node's caption is stored with the deletion. It is "" when the element has no
            ' tree node.
            If NodePerXML.ContainsKey(xeNode) Then sCaption = NodePerXML.Item(xeNode).Text
            DeleteTransaction(xeNode, e.OldParent, xeNext, sCaption, "")


        End If

    End Sub

#End Region

#Region " DISPLAY OF xm ENTITIES NAMES AS INSTRUCTIONS "

    ''' <summary>
    ''' Builds an instruction caption: optional line number, decoded instruction padded to 31
    ''' characters, then the C comment, joined by single spaces. In loading mode p is the parent;
    ''' otherwise p is the node being recaptioned.
    ''' </summary>
    Private Function GetInstructionWithComment(ByVal xn As XmlElement, ByVal p As TreeNode, Optional ByVal Loading As Boolean = False) As String
        Dim sASCII As String
        Dim sText(2) As String
        Dim sPreviousCode As String
        Dim Err As Boolean

        If frmMain.mnuShowLineNumbers.Checked Then
            Dim ln As Integer
            If Loading Then
                ln = GetNextLineNumber(p)
            Else
                Dim prevNode As TreeNode = p.PrevNode
                If prevNode IsNot Nothing Then
                    ' Example: a previous caption "07 - ..." gives "07 ", which IsNumeric accepts,
                    ' so this line becomes 8. With no numeric previous caption, ln stays 0.
                    sPreviousCode = Left(prevNode.Text, 3)
                    ' Reads the first three characters of the previous caption.
                    If IsNumeric(sPreviousCode) Then ln = CInt(sPreviousCode) + 1
                End If
            End If

            ' 7 formats as "07 -" and 100 as "100-", so both prefixes are four characters wide.
            sText(0) = Format(CInt(ln), "00") & " -"

            If ln > 99 Then sText(0) = CInt(ln).ToString("000") & "-"

        Else
            sText(0) = ""
        End If

        sASCII = xn.GetAttribute("A")

        Try
            ' A bare "§" decodes to empty instruction text.
            If sASCII = "§" Then
                sText(1) = ""
            Else
                sText(1) = basNodeFinder.DecodeEncodeInstruction(sASCII, True, Err)
                ' On a decode error, the raw ASCII code is shown and counted.
                If Err Then ProblemDecoding += 1 : sText(1) = sASCII
            End If
            sText(2) = xn.GetAttribute("C")
        Catch ex As Exception

        End Try

        'Here goes the comment in free case...
        If xn.GetAttribute("Commented") = "1" Then
            ' A commented instruction is shifted right by 32 spaces and shows " § " and its
            ' comment inline. The separate comment slot is emptied.
            sText(1) = StrDup(32, " ") & sText(1) & " § " & sText(2)
            sText(2) = ""
        Else
            ' Shorter text is padded to 31 characters, so comments line up; longer text is not
            ' cut. Without line numbers, the joined caption starts with a space.
            If sText(1).Length <= 31 Then sText(1) &= StrDup(31 - Len(sText(1)), " ")
        End If

        Return Join(sText, " ")

    End Function

    ''' <summary>
    ''' Scans p's children backwards for the last caption starting with three numeric characters and
    ''' returns one more; it returns 0 if none is found. Example: "12 -..." gives 13, and "100-..."
    ''' gives 101.
    ''' </summary>
    Private Function GetNextLineNumber(ByVal p As TreeNode) As Integer
        Dim sLine As String
        Dim LineNumber As Integer
        Dim n As TreeNode
        n = p.LastNode
        Do While n IsNot Nothing
            sLine = Left(n.Text, 3)
            If sLine.Trim.Length > 0 Then
                If IsNumeric(sLine) Then
                    LineNumber = CInt(sLine) + 1
                    Exit Do
                End If
            End If
            n = n.PrevNode
        Loop
        Return LineNumber

    End Function

#End Region

    ''' <summary>
    ''' Preorder walk. Every node's Tag must hold a clsNodeInfo, and an element or node appearing
    ''' twice makes Add throw.
    ''' </summary>
    Private Sub mMakeTreeNodeDictionary(ByVal n As TreeNode, ByVal dd As Dictionary(Of XmlElement, TreeNode), ByVal tt As Dictionary(Of TreeNode, XmlElement))
        Dim ni As clsNodeInfo = n.Tag
        dd.Add(ni.XMLelement, n)
        tt.Add(n, ni.XMLelement)
        Dim NodeChild As TreeNode
        For Each NodeChild In n.Nodes
            mMakeTreeNodeDictionary(NodeChild, dd, tt)
        Next
    End Sub

#Region "VALIDATION"

    ''' <summary>
    ''' Adds Programs2008.xsd from the application folder with an empty target namespace and
    ''' validates the whole document. Problems are collected through the handler instead of raised.
    ''' The result is True in every case; problems are only reported in the message box.
    ''' </summary>
    Public Function ValidateDocumentXML(ByVal Doc As XmlDocument) As Boolean

        Dim ValidationOK As Boolean = True
        Dim SchemaPath As String

        ValidationMessages = New System.Text.StringBuilder

        SchemaPath = gAppPath & "\Programs2008.xsd"

        gSchema = Doc.Schemas.Add("", SchemaPath)

        Dim eh As New System.Xml.Schema.ValidationEventHandler(AddressOf ValidationEventHandler)

        Call Doc.Validate(eh)

        If gExec = False Then
            Dim ms As String
            ms = ValidationMessages.ToString
            If ms.Length > 0 Then
                ' Long reports keep the first 700 and last 701 characters. Example: a
                ' 2000-character report notes 600 removed characters and resumes at character
                ' 1300.
                If ms.Length > 1400 Then ms = Left(ms, 700) & vbCrLf & "....(removed characters = " & CInt(ms.Length - 1400) & ")" & vbCrLf & Mid(ms, ms.Length - 700)
                MsgBox(ms, MsgBoxStyle.Information, gTR("Validation"))
            End If

        End If

        Return ValidationOK
    End Function

    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        ValidationMessages.AppendLine(e.Message)
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds both maps from the document roots, pairing elements by position.
    ''' </summary>
    Private Sub Map_gDoc_to_mDoc()
        gDoc_To_mDoc_Map = New Dictionary(Of XmlElement, XmlElement)
        mDoc_To_gDoc_Map = New Dictionary(Of XmlElement, XmlElement)
        mNodeMapper(gDoc.DocumentElement, mDoc.DocumentElement)
    End Sub
    ''' <summary>
    ''' Walks both child lists in step and pairs nodes at the same index only when both are
    ''' elements. It relies on both documents having identical structure, as they do when loaded
    ''' from the same file with the same whitespace setting.
    ''' </summary>
    Private Sub mNodeMapper(ByVal g As XmlElement, ByVal m As XmlElement)
        gDoc_To_mDoc_Map.Add(g, m)
        mDoc_To_gDoc_Map.Add(m, g)
        Dim gx As XmlNode = g.FirstChild, mx As XmlNode = m.FirstChild
        While (Not gx Is Nothing)
            If TypeOf gx Is XmlElement AndAlso TypeOf mx Is XmlElement Then
                mNodeMapper(CType(gx, XmlElement), CType(mx, XmlElement))
            End If
            gx = gx.NextSibling : mx = mx.NextSibling
        End While
    End Sub

    ''' <summary>
    ''' Sets r when an R, Messages or PrcNames node with children carries "checked". The search does
    ''' not descend below such nodes, so their own icon decides. Nodes without an element are
    ''' skipped, and once r is True further calls return at once.
    ''' </summary>
    Friend Sub HasAnyDescendantChecked(ByVal n As TreeNode, ByRef r As Boolean)

        Dim xe As XmlElement, s As String

        xe = (CType(n.Tag, clsNodeInfo)).XMLelement

        If xe Is Nothing Then Exit Sub

        s = xe.Name
        s = Replace(s, "_", " ")

        If r Then Exit Sub

        If InStr(" R Messages PrcNames ", " " & s & " ") > 0 Then
            If n.ImageKey = "checked" AndAlso n.Nodes.Count > 0 Then
                r = True
            Else
                'Nothing by the way
            End If

        Else
            Dim nc As TreeNode
            For Each nc In n.Nodes
                HasAnyDescendantChecked(nc, r)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Mirror of HasAnyDescendantChecked for "unchecked". It also leaves the child loop as soon as
    ''' a match is found.
    ''' </summary>
    Friend Sub HasAnyDescendantUnchecked(ByVal n As TreeNode, ByRef r As Boolean)

        Dim xe As XmlElement, s As String

        xe = (CType(n.Tag, clsNodeInfo)).XMLelement

        If xe Is Nothing Then Exit Sub

        s = xe.Name
        s = Replace(s, "_", " ")

        If r Then Exit Sub

        If InStr(" R Messages PrcNames ", " " & s & " ") > 0 Then
            If n.ImageKey = "unchecked" AndAlso n.Nodes.Count > 0 Then
                r = True
            Else
                'Nothing by the way
            End If

        Else
            Dim nc As TreeNode
            For Each nc In n.Nodes
                HasAnyDescendantUnchecked(nc, r)
                If r Then Exit Sub
            Next
        End If

    End Sub

#Region " CONVERSIONS TO PU53 INTO PU54 "

    ''' <summary>
    ''' Passes run in order: version attribute, number padding, then the Liftout, Robot and
    ''' instruction fixes. Later passes read PUversion, which the first pass refreshes for gDoc.
    ''' </summary>
    Private Sub MakeCorrectionsToXMLfile( _
        ByVal doc As XmlDocument)

        '====================================================
        ' PROCEDURE         : MakeCorrectionsToXMLfile
        '====================================================
        ' Here corrections to the documents are applied in order to update
        ' valid data or move data to its correct place, for compatibility.
        '****************************************************

        Dim eRoot = doc.DocumentElement
        Dim xmProject As Xml.XmlNode

        ' Only a Project under a Machine root is touched. Version is renamed to PUversion, a
        ' missing one becomes "01.01", and "##.##.##" keeps five characters; for example,
        ' "05.04.02" becomes "05.04".
        xmProject = doc.SelectSingleNode("Machine/Project")
        If Not xmProject Is Nothing Then
            eRoot = xmProject
            If eRoot.HasAttribute("Version") Then
                eRoot.SetAttribute("PUversion", eRoot.GetAttribute("Version"))
                eRoot.RemoveAttribute("Version")
            End If
            If Not eRoot.HasAttribute("PUversion") Then
                eRoot.SetAttribute("PUversion", "01.01")
            Else
                If eRoot.GetAttribute("PUversion") Like "##.##.##" Then _
                    eRoot.SetAttribute("PUversion", Left(eRoot.GetAttribute("PUversion"), 5))
            End If
            If doc Is gDoc Then PUversion = XMLPUVersions.ReadPUVersion(eRoot.GetAttribute("PUversion"))
        End If

        ' Adds the 0 to the small numbers of liftouts and robots
        Dim PrcNumber As String
        ' One-character numbers get a leading zero, for example "7" becomes "07". Other values are
        ' left unchanged.
        For Each TypeName As String In Split("Robot Liftout", " ")
            For Each eRoot In doc.GetElementsByTagName(TypeName)
                PrcNumber = eRoot.GetAttribute("Number")
                If PrcNumber.Length = 1 Then
                    PrcNumber = "0" & PrcNumber
                    eRoot.SetAttribute("Number", PrcNumber)
                End If
            Next
        Next

        ' ****************************************
        ' ***** MAKES CONVERSIONS AFTER 52.0.0
        ' ****************************************

        xmProject = doc.SelectSingleNode("Machine/Project/DestinationsTable")
        If Not xmProject Is Nothing Then
            ' The table is replaced by a comment holding its markup, so it leaves the tree and
            ' validation but remains in the saved file.
            xmProject.ParentNode.ReplaceChild(CType(doc.CreateComment(xmProject.OuterXml), XmlNode), xmProject)
        End If

        Dim xeLiftout As XmlElement, xeDescriptions As XmlElement, xeMessages As XmlElement
        For Each xeLiftout In doc.GetElementsByTagName("Liftout")
            Dim dMsg As Instruction
            xeMessages = xeLiftout("Messages")
            xeDescriptions = xeLiftout("Descriptions")

            ' Ensures Messages exists, placed before Descriptions when Descriptions is present.
            ' Descriptions is created with Inputs, Outputs and Flags when missing.
            If xeDescriptions Is Nothing AndAlso xeMessages Is Nothing Then
                xeLiftout.AppendChild(doc.CreateElement("Messages"))
            ElseIf xeMessages Is Nothing Then
                xeLiftout.InsertBefore(doc.CreateElement("Messages"), xeDescriptions)
            End If

            If xeDescriptions Is Nothing Then
                xeDescriptions = CType(xeLiftout.AppendChild(doc.CreateElement("Descriptions")), XmlElement)
                xeDescriptions.AppendChild(doc.CreateElement("Inputs"))
                xeDescriptions.AppendChild(doc.CreateElement("Outputs"))
                xeDescriptions.AppendChild(doc.CreateElement("Flags"))
            End If
            ' Uses PUversion, which for an imported file is the running document's version. When
            ' the "*" instruction's Use lacks bit 2, Messages is turned into a comment.
            If PUversion.Instructions.ContainsKey("*") Then
                dMsg = PUversion.Instructions.Item("*")
                If (dMsg.Use And 2) = 0 Then
                    Dim nx As XmlNode
                    nx = xeLiftout.SelectSingleNode("Messages")
                    If Not nx Is Nothing Then xeLiftout.ReplaceChild(doc.CreateComment(nx.OuterXml), nx)
                ElseIf (dMsg.Use And 2) = 2 Then

                End If
            End If
        Next

        Dim xnNode As XmlNode
        Dim xeCartelas As XmlElement
        For Each eRoot In doc.GetElementsByTagName("Robot")
            For Each xnNode In eRoot.SelectNodes("descendant::R")
                xeCartelas = xnNode
                Dim sType As String = xeCartelas.GetAttribute("T")
                ' Types matching "SBR" or "SBX" in any case are normalised. For example, "sbr"
                ' becomes "SbR", while "SbX" and "SbR" stay as they are.
                If InStr("SBR SBX", UCase(sType)) > 0 Then
                    If Not (InStr("SbX SbR", sType) > 0) Then
                        xeCartelas.SetAttribute("T", "Sb" & UCase(Right(sType, 1)))
                    End If
                End If
            Next

            ' Every Robot with Descriptions gets an Auxiliaries container if it has none.
            xeDescriptions = eRoot("Descriptions")
            If Not xeDescriptions Is Nothing Then
                xeCartelas = xeDescriptions("Auxiliaries")
                If xeCartelas Is Nothing Then
                    xeCartelas = xeDescriptions.AppendChild(doc.CreateElement("Auxiliaries"))
                End If
            End If

            Dim xnCoordinates, xnCoordinateX, xnCoordinateY As XmlNode

            xnCoordinates = eRoot.SelectSingleNode("Coordinates")
            xnCoordinateX = eRoot.SelectSingleNode("CoordinatesX")
            xnCoordinateY = eRoot.SelectSingleNode("CoordinatesY")


            ' Without an old Coordinates element, only the ax, Loc and PIX attributes are removed
            ' from the existing descriptors.
            If xnCoordinates Is Nothing Then

                'This Is a new file. Coordinates have been moved to CoordinatesX and CoordinatesY
                'and RENAMED
                '*******************************************

                If Not xnCoordinateX Is Nothing Then
                    For Each xnDescriptor As XmlNode In xnCoordinateX.ChildNodes
                        If TypeOf xnDescriptor Is XmlElement Then
                            Dim xeDescriptor As XmlElement = xnDescriptor
                            xeDescriptor.RemoveAttribute("ax")
                            xeDescriptor.RemoveAttribute("Loc")
                            xeDescriptor.RemoveAttribute("PIX")
                        End If
                    Next xnDescriptor
                End If
                If Not xnCoordinateY Is Nothing Then
                    For Each xnDescriptor As XmlNode In xnCoordinateY.ChildNodes
                        If TypeOf xnDescriptor Is XmlElement Then
                            Dim xeDescriptor As XmlElement = xnDescriptor
                            xeDescriptor.RemoveAttribute("ax")
                            xeDescriptor.RemoveAttribute("Loc")
                            xeDescriptor.RemoveAttribute("PIX")
                        End If
                    Next xnDescriptor
                End If
            Else
                'Coordinate nodes under the Coordinates node are moved to CoordinatesX and CoordinatesY
                If xnCoordinateX Is Nothing Then xnCoordinateX = xnCoordinates.ParentNode.InsertBefore(doc.CreateElement("CoordinatesX"), xnCoordinates)
                If xnCoordinateY Is Nothing Then xnCoordinateY = xnCoordinates.ParentNode.InsertBefore(doc.CreateElement("CoordinatesY"), xnCoordinates)
                For Each xnDescriptor As XmlNode In xnCoordinates.ChildNodes
                    If TypeOf xnDescriptor Is XmlElement Then
                        Dim xeDescriptor As XmlElement = xnDescriptor
                        Dim newDescr As XmlElement
                        newDescr = doc.CreateElement("D")
                        ' ax="0" goes to CoordinatesX, and any other value, or none, goes to
                        ' CoordinatesY. N becomes D, and other attributes except ax are copied.
                        ' Example: ax="1" N="Lift" X="2" becomes a D under CoordinatesY with
                        ' D="Lift" X="2".
                        If xeDescriptor.GetAttribute("ax") = "0" Then
                            xnCoordinateX.AppendChild(newDescr)
                        Else
                            xnCoordinateY.AppendChild(newDescr)
                        End If
                        For Each aAttr As XmlAttribute In xeDescriptor.Attributes
                            If aAttr.Name = "N" Then
                                newDescr.SetAttribute("D", xeDescriptor.GetAttribute("N"))
                            ElseIf aAttr.Name <> "ax" Then
                                newDescr.SetAttribute(aAttr.Name, xeDescriptor.GetAttribute(aAttr.Name))
                            End If
                        Next aAttr
                    End If
                Next xnDescriptor
                ' The old container is removed only after all of its descriptors have been copied.
                xnCoordinates.ParentNode.RemoveChild(xnCoordinates)
            End If

            Dim xnConf As XmlNode
            xnConf = eRoot.SelectSingleNode("Configuration")

            ' A Trolley attribute becomes Number. A Configuration/Trolley V value then takes
            ' precedence, and the whole Configuration child is removed.
            If eRoot.HasAttribute("Trolley") Then
                eRoot.SetAttribute("Number", eRoot.GetAttribute("Trolley"))
                eRoot.RemoveAttribute("Trolley")
            End If
            eRoot.RemoveAttribute("SerialPort")

            If Not xnConf Is Nothing Then
                Dim xeConf As XmlElement = xnConf

                Dim xeTrolley As XmlNode
                xeTrolley = xeConf.SelectSingleNode("Trolley")
                If Not xeTrolley Is Nothing Then eRoot.SetAttribute("Number", CType(xeTrolley, XmlElement).GetAttribute("V"))

                eRoot.RemoveChild(xeConf)
            End If

            xnNode = eRoot.SelectSingleNode("descendant::Cells")
            If Not xnNode Is Nothing Then xmProject = xnNode.SelectSingleNode("D[@X='65']")
        Next

        ' For each Liftout, the SerialPort attribute and any Descriptions/Timers container are
        ' removed.
        For Each xeLiftout In doc.GetElementsByTagName("Liftout")
            xeLiftout.RemoveAttribute("SerialPort")
            xmProject = xeLiftout.SelectSingleNode("Descriptions")
            If Not xmProject Is Nothing Then
                xnNode = xmProject.SelectSingleNode("Timers")
                If Not xnNode Is Nothing Then xmProject.RemoveChild(xnNode)
            End If
        Next
        ' Verify if these attributes exist in every instruction
        ' in older documents old versions hadn't some attributes
        For Each xNode As XmlElement In doc.GetElementsByTagName("I")
            If Not xNode.HasAttribute("Commented") Then xNode.SetAttribute("Commented", "0")
            If Not xNode.HasAttribute("Note") Then xNode.SetAttribute("Note", "")
            If Not xNode.HasAttribute("Reminder") Then xNode.SetAttribute("Reminder", "0")
        Next
        ' Corrects the ASCII code in X and Y instructions
        ' FROM THIS VERSION THE INTERMEDIATE CODE IS UNIQUE, SO THE
        ' CONVERSION OF THE INSTRUCTION IS UNIQUE. IT DOESN'T MATTER IF IT'S LINEAR OR AREA POINT
        Dim xmList As XmlNodeList
        Dim AsciiCode As String

        xmList = doc.SelectNodes("descendant::I")
        For Each xnDescendant As XmlNode In xmList
            Dim xeInstruction As XmlElement = xnDescendant
            AsciiCode = xeInstruction.Attributes("A").Value
            ' A leading Chr(8) becomes "Å" and a leading Chr(9) becomes "Ä", which are the keys
            ' PopulateIconDictionary maps to CoordinateXLeft and CoordinateXRight.
            If AsciiCode.StartsWith(Chr(8)) Then Mid(AsciiCode, 1, 1) = "Å" : xeInstruction.Attributes("A").Value = AsciiCode
            If AsciiCode.StartsWith(Chr(9)) Then Mid(AsciiCode, 1, 1) = "Ä" : xeInstruction.Attributes("A").Value = AsciiCode
        Next

    End Sub

#End Region

End Module
