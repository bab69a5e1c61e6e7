Option Explicit On
Imports System.Xml
Imports System.Windows.Forms
Imports System.Text

Module basCompare
    Private tt As DateTime
    Private tp As TimeSpan

    ''' <summary>
    ''' Confronta due percorsi. Al ritorno il treenode n sarà abbellito perché diverso e con le proprietà dei comando 
    ''' specificate nel xelement xp
    ''' </summary>
    ''' <param name="n">Il nodo n sul treeview che deve essere confrontato col percorso originale (se TR2008augmented) e col secondo se 
    ''' siamo in modalità confronto.
    ''' </param>
    ''' <param name="xp">
    ''' L'elemento iniziale del percorso.  Al ritorno conterrà gli attributi da utilizzare (e eventualmente updatare) per creare 
    ''' il nodo identificato da n
    ''' </param>
    ''' <param name="Cur">il padre del percorso. NOta
    ''' </param>
    ''' <remarks>Questa funzione pratica una comparazione dei nodi passati sotto forma di localizzatori sotto percorso
    ''' a seconda del contenuto dei nodi attuali.
    ''' I nodi presi in considerazione del confronto sono sono blockdefinition e toolinstallation. All'interno di essi ci sono dei nodi:
    ''' toolData, frameData, userData. Se i corrispondenti x:data data sono identici, allora lastato dei nodi sotto toolinstallation
    ''' sono identici
    ''' </remarks>
    Public Function ConfrontRoutine(ByVal n As System.Windows.Forms.TreeNode, ByVal xp As System.Xml.XmlElement, Cur As System.Xml.XmlElement) As Boolean
        If n Is Nothing Then Exit Function
        ' Only the left-tree pass of CompareNodes gets past this check, so the right routine's
        ' rows are marked from here through nimp.
        If n.TreeView.Name <> "tvwBox" Then Exit Function
        If basXML.iDoc Is Nothing Then Exit Function

        ' le roitine da confrontare sono nell'altra tree view. Le cerco lì
        Dim [iN] As XmlNode
        ' Cur is the matched parent on the other side. The routine with the same T and X is looked
        ' up among its R children.
        [iN] = Cur.SelectSingleNode("R[@T='" & xp.GetAttribute("T") & "' and @X='" & xp.GetAttribute("X") & "']")
        If [iN] Is Nothing Then Exit Function
        Dim xpi As XmlElement = CType([iN], XmlElement)
        Dim nimp As TreeNode = basXML.ImpNodePerXML(xpi)
        Dim NodeListPath As TreeNodeCollection

        ' distruggo tutti gli eventuali nodi non Element
        RemoveNonXmlElementNodes(xp)
        RemoveNonXmlElementNodes(xpi)

        ' Se sono un punto R, effettuo un'attenta analisi!
        If xp.Name <> "R" Then Exit Function
        ' Selezione della lista dei nodi
        Dim CodeNode As String = "", listacodicerManaging As String = ""

        Try
            ' Builds the encoded row list for the left routine (i = 0, from n) and for the right
            ' one (i = 1, from nimp). The Chr(2) separator keeps one row's text from running into
            ' the next.
            For i As Integer = 0 To 1
                NodeListPath = n.Nodes
                If i = 1 Then NodeListPath = nimp.Nodes
                Dim sb1 As New System.Text.StringBuilder
                For Each nD As TreeNode In NodeListPath
                    Dim Ni As clsNodeInfo = nD.Tag
                    ' Seleziono l'XmlDOcumento per il nodo correntemente selezionato. La potrei usare più avnti
                    Dim XmlNodo As XmlElement
                    If i = 0 Then
                        XmlNodo = basXML.XMLPerNode(nD)
                    Else
                        XmlNodo = basXML.XMLPerImpNode(nD)
                    End If
                    ' Sono SEMPRE DEI PERCORSI, e non più dei particolari, quindi memorizzo solo le parti indispensabili
                    ' Memorizzo testo ID + testo A, ossia del tipo "Solder 12"
                    sb1.Append(Chr(2))
                    If XmlNodo.GetAttribute("Commented") = "1" Then sb1.Append("§")
                    sb1.Append(XmlNodo.GetAttribute("A"))
                Next

                If i = 0 Then CodeNode = sb1.ToString Else listacodicerManaging = sb1.ToString
            Next

        Catch ex As Exception
            ' When gExec is set the error is dropped without a message.
            If Not gExec Then MsgBox(ex.Message)
            Exit Function
        End Try

        ' Memorizzo anche l'attributo C (il commento all'interno della matrice
        Dim LL As New Dictionary(Of String, List(Of TreeNode)), TG As New Dictionary(Of String, List(Of TreeNode))
        ' "Missing" exists in both dictionaries before any block key. It collects rows whose text
        ' appears nowhere on the other side.
        LL.Add("Missing", New List(Of TreeNode)) : TG.Add("Missing", New List(Of TreeNode))
        Dim deltaCount As Integer = 0, ll1 As New List(Of TreeNode)
        ' Ora scorro nei nodi e metto in liste per la comparazione i nodi eventualmente mancanti
        Dim sBack As String, sPrev As String, X As String, f As Integer
        Dim sb As System.Text.StringBuilder
        Dim Xml As XmlElement, Ni1 As clsNodeInfo, nX As TreeNode
        Dim target As Dictionary(Of String, List(Of TreeNode))
        Dim comparison As String
        Dim mymux1 As TreeNodeCollection
        Try
            For i As Integer = 0 To 1

                ' The first pass walks the left routine's rows against the right encoding and
                ' fills LL. The second pass walks the right rows against the left encoding and
                ' fills TG.
                target = LL
                mymux1 = n.Nodes
                comparison = listacodicerManaging
                Dim dxml As Dictionary(Of TreeNode, XmlElement) = basXML.XMLPerNode
                If i = 1 Then
                    target = TG
                    mymux1 = nimp.Nodes
                    comparison = CodeNode
                    dxml = basXML.XMLPerImpNode
                End If

                ' Memorizza la soluzione precedente
                ll1 = New List(Of TreeNode)
                deltaCount = 0
                sb = New StringBuilder

                sBack = ""
                Dim f1 As Integer
                sPrev = ""
                f1 = 0
                f = 0
                ' Se sono nel treeview a destra del confronto, le forme sono TG(X), altriment LL(X)
                Do Until deltaCount > mymux1.Count - 1
                    ' The Do loop is skipped when this side of the routine has no rows.
                    nX = mymux1(deltaCount)
                    Ni1 = nX.Tag
                    Xml = dxml(nX)
                    Dim addToList As Boolean = True
                    ' incremento il rotuine set seguente invece che aggiungere al precedente
                    sBack = Chr(2)
                    If Xml.GetAttribute("Commented") = "1" Then sBack &= "§"
                    sBack &= Xml.GetAttribute("A")
                    ' Each row is encoded as Chr(2), then "§" if it is commented, then its A
                    ' attribute. For example, rows "Solder 12" and a commented "Move 3" give
                    ' Chr(2) & "Solder 12" & Chr(2) & "§Move 3". f stays nonzero while the run
                    ' gathered so far, plus this row, still occurs as one contiguous block in the
                    ' other side's string.
                    f = InStr(comparison, sb.ToString() & sBack)
                    ' IF MISSING ROW FROM COMPARISON
                    If f = 0 Then
                        X = sb.ToString()
                        ' If the same block text already closed earlier on this side, only the
                        ' first list is kept under that key.
                        If Not target.ContainsKey(X) Then target.Add(X, ll1)
                        sb = New StringBuilder : ll1 = New List(Of TreeNode)

                        If InStr(comparison, sBack) = 0 Then
                            ' Se è una row mancante, usalo per individuare le delta sullo stato di commentato
                            If sBack = Chr(2) & "§" Then ' Allora  n è commentato e nn(deltaCount) no
                                ' Chr(2) & "§" is a commented row with an empty A. Such a row is
                                ' marked as a comment difference instead of as missing.
                                Ni1.CompareStatus = "Different Comment"

                            Else
                                target("Missing").Add(nX)
                                addToList = False
                            End If
                        ElseIf (sPrev = sBack And sBack <> Chr(2) & "§") AndAlso InStr(comparison, sBack & sBack) = 0 Then
                            ' è stata riscontrata la seconda volta del medesimo set di codice, nel treview opposto. Quindi siamo di fronte ad un delta associato
                            If Not target.ContainsKey(sBack) Then target.Add(sBack, New List(Of TreeNode))
                            target(sBack).Add(nX)
                            addToList = False
                        End If
                    End If

                    If addToList Then
                        sb.Append(sBack)
                        ll1.Add(nX)
                    End If
                    sPrev = sBack
                    deltaCount += 1
                Loop
                ' Stores the block still open after the last row
                X = sb.ToString()
                If ll1.Count > 0 AndAlso Not target.ContainsKey(X) Then target.Add(X, ll1)
            Next
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
            Exit Function
        End Try

        ' Valuto se c'è possibiltà di operare associazioni
        Dim l As Integer
        Try
            For Each X In LL.Keys
                If X <> "Missing" Then
                    If TG.ContainsKey(X) Then
                        l = 0
                        ' Rows of the same block are paired by position: the l-th node in LL(X)
                        ' with the l-th in TG(X). If TG(X) is shorter, TG(X)(l) throws and the
                        ' inner Catch reports it. The remaining nodes of this block then fail the
                        ' same way.
                        For Each n1 As TreeNode In LL(X)
                            Try
                                Dim Xn As XmlElement = CType(n1.Tag, clsNodeInfo).XMLelement
                                Dim n1o As TreeNode = TG(X)(l), XNo As XmlElement = CType(n1o.Tag, clsNodeInfo).XMLelement
                                ' Siamo di fronte ad un caso di delta sullo stato del commento
                                If Not Xn.GetAttribute("C") = XNo.GetAttribute("C") Then
                                    CType(n1.Tag, clsNodeInfo).CompareStatus = "Different Comment"
                                    CType(n1o.Tag, clsNodeInfo).CompareStatus = "Different Comment"
                                End If

                                l += 1
                            Catch ex As Exception
                                If Not gExec Then MsgBox(ex.Message)
                            End Try
                        Next
                        l = 0
                    End If
                End If
            Next
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
            Exit Function
        End Try


        'elenco le possibilità di abbinamento tra le liste per il confronto
        ' a questo punto ho le liste dei deltaCount, ma non so chi può
        ' corrispondere a chi. Dovrei allora che un nodo è individuato 
        ' unvocamente dalla propeità else. ora, le liste abbinabili, ossia con la stessa proprietà e con totale corrispondenza a livello delle 
        ' Properties potrebbero essere individuate.
        If LL.Count >= 3 Then


        ' Dò un numero progressivo ai deltaCount. Se liste con lo stesso rumero progressivo sono abbinabili...
        ' Metto in un dizionario quelle identificate con lo stesso codice ma con differenti la posizione o canali.

        Dim Abbinabili As New Dictionary(Of String, List(Of List(Of TreeNode)))
        Try
            Dim _nl As New Dictionary(Of String, Integer), _nt As New Dictionary(Of String, Integer)

            deltaCount = 0
            For Each X In LL.Keys
                ' Positions count keys in enumeration order, starting from 0, and the first two
                ' keys and the last one are skipped. TG positions also start counting at 0, so a
                ' key at the same position in LL and TG counts as the same place and is not
                ' pairable.
                If deltaCount > 1 AndAlso deltaCount < LL.Keys.Count - 1 Then
                    _nl.Add(X, deltaCount)
                    If TG.ContainsKey(X) Then
                        l = 0
                        For Each XT As String In TG.Keys
                            If XT = X Then
                                _nt.Add(X, l)
                                Exit For
                            End If
                            l += 1
                        Next
                    End If
                End If
                deltaCount += 1
            Next

            For Each X In _nl.Keys
                If _nt.ContainsKey(X) Then
                    ' Only blocks found on both sides at different positions become pairable.
                    ' Abbinabili(X)(0) is the left list and (1) is the right one.
                    If _nt(X) <> _nl(X) Then
                        Abbinabili.Add(X, New List(Of List(Of TreeNode)))
                        Abbinabili(X).Add(LL(X)) : Abbinabili(X).Add(TG(X))
                    End If
                Else
                    ' Se il Treegrid non contiene invece la stessa chiave dell'altra treeview allora 
                    ' devo averli collassati. Di fatto la distinzione avviene in base alla collezione Complete Set !!
                End If
            Next
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
            Exit Function
        End Try

        ' Coloriamole con lo stesso colore !!! Ogni elemento dell'array fornisce una liesta di chiavi di LL e TG relative
        ' a liste abbinabili con quell'elemento dell'items array.
        Try
            ' New Color(4) holds five entries, indexes 0 to 4.
            Dim Ncolors As System.Drawing.Color() = New System.Drawing.Color(4) {System.Drawing.Color.LightGreen, _
               System.Drawing.Color.Magenta, _
               System.Drawing.Color.LightBlue, _
               System.Drawing.Color.LightGray, _
               System.Drawing.Color.Cyan}

            Dim XX As New Dictionary(Of Integer, List(Of String))


            If Abbinabili.Count > 1 Then

                ' Buckets 0 to 100 are keyed by the left block's length. A block longer than 100
                ' rows gets no bucket, as only lengths 1 to 10 are coloured.
                For l = 0 To 100
                    XX.Add(l, New List(Of String))
                Next

                For Each X In Abbinabili.Keys
                    If XX.ContainsKey(Abbinabili(X)(0).Count) Then XX(Abbinabili(X)(0).Count).Add(X)
                Next
                Dim RowCount As Integer = 0, RowDoneCount As Integer = 0

                ' Only blocks of 1 to 10 rows are coloured, shortest first. Every bucket 1..10
                ' exists, so RowCount advances once per length even when its bucket is empty.
                ' Lengths 1 to 4 get the first four colours, and 5 to 10 all get Cyan.
                For j As Integer = 1 To 10
                    If XX.ContainsKey(j) Then
                        For Each X In XX(j)

                            For i As Integer = 0 To 1

                                For Each n1 As TreeNode In Abbinabili(X)(i)
                                    n1.BackColor = Ncolors(RowCount)
                                Next
                            Next
                            RowDoneCount += 1
                            ' RowDoneCount is not reset per bucket. With 4 pairable blocks the
                            ' limit is 2; once it is reached, each later bucket colours only its
                            ' first block before leaving.
                            If RowDoneCount >= Abbinabili.Count \ 2 Then ' stipuliamo che nn possono esserci più liste associabili di questo numero 
                                Exit For
                            End If
                        Next

                        If Ncolors.Length - 1 > RowCount Then RowCount += 1
                    End If


                Next
            End If
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
            Exit Function
        End Try

        End If

        ' Questa parte potrebbe sostituire tranquillamente la parte che aggiunge Not found on the other side a tutte
        ' le missing rows
        For Each n1 As TreeNode In LL("Missing")
            CType(n1.Tag, clsNodeInfo).CompareStatus = "Not found on other side"
        Next
        For Each n1 As TreeNode In TG("Missing")
            CType(n1.Tag, clsNodeInfo).CompareStatus = "Not found on other side"
        Next
    End Function

    ''' <summary>
    ''' Only CompareStatus and MovedNode are reset. Colours and fonts already applied to tree nodes
    ''' stay as they are.
    ''' </summary>
    Public Sub ClearCompareStatus()
        If Not gDoc Is Nothing Then
            If frmMain.tvwBox.Nodes.Count > 0 Then
                ClearNodeCompareStatusRecursive(frmMain.tvwBox.Nodes(0))
            End If
        End If

        ' in origine era cancellate solo quelle nel confronto pariti pari - cifre. Il problema sembra essere stato risolto
        If Not iDoc Is Nothing Then
            If frmMain.tvwImp.Nodes.Count > 0 Then
                ClearNodeCompareStatusRecursive(frmMain.tvwImp.Nodes(0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters: statuses are cleared, the structure is checked, both directions are compared,
    ''' and only then is colouring applied.
    ''' </summary>
    Public Sub Compare()
        tt = Now
        LoadingDocument = True
        ' Ramo Sinistro
        ClearCompareStatus()
        ' Devo controllare la struuttura del programma e verificare eventuali errori e non mandare a monte 
        ' il confronto causa presenza di eventuali errori
        Dim healthy As Boolean = CheckStructure()
        If Not healthy Then
            LoadingDocument = False
            Exit Sub
        End If

        ' Analizzo ogni elemento dell'xml attuale. Se il nodo è stato commentato etc.
        CompareNodes(gDoc.DocumentElement, iDoc, gDoc.DocumentElement)

        ' The second pass walks the right document against the left and marks the right tree's
        ' nodes. ConfrontRoutine does no work in this pass.
        CompareNodes(iDoc.DocumentElement, gDoc, iDoc.DocumentElement)
        ' ColorateDifferences
        ColorateDifferences(frmMain.tvwBox.Nodes(0))
        ColorateDifferences(frmMain.tvwImp.Nodes(0))

        LoadingDocument = False
    End Sub

    ''' <summary>
    ''' Returns True when counts, numbers and duplicates agree, or when the user chooses to continue
    ''' after seeing the differences. False stops Compare before any node is compared.
    ''' </summary>
    Private Function CheckStructure() As Boolean
        ' Per prima cosa deeteziono le differenze nel numero di nodi specifici (robot
        Dim Msg As String = "", PreFormat As String = "", _
                codeText As String = "", DoSomethOtherMore As Boolean = True
        Dim Missing3 As String = ""

        ' Questa parte la prendo dal confronto della struttura
        Dim CodeNode As String = "", MsgDup As String, _
                ControllerCodeLeft As String = "", ControllerCodeRight As String = "", p As Integer, _
                ControllerCodeLeft1 As String = ""

        Dim nG As Integer = (gdoc.SelectNodes("descendant::Robot")).Count
        Dim nR As Integer = (iDoc.SelectNodes("descendant::Robot")).Count
        Dim lG As Integer = (gDoc.SelectNodes("descendant::Liftout")).Count
        Dim lR As Integer = (iDoc.SelectNodes("descendant::Liftout")).Count

        If Not nR = nG Or Not lR = lG Then
            Msg = basTranslator.gTR("Different number of Robots / Liftouts") & ":"
            If nR = nG Then PreFormat = " = " Else PreFormat = " <> "
            Msg = Msg & vbCrLf & basTranslator.gTR("Robots") & ": " & nG.ToString & PreFormat & nR.ToString


            If lR = lG Then
                PreFormat = " = "
            Else
                PreFormat = " <> "
            End If
            Msg = Msg & vbCrLf & basTranslator.gTR("Liftouts") & ": " & lG.ToString & PreFormat & lR.ToString

        End If

            ' Ora mi occupo del secondo criterio: verificare che ogni elemento abbia un numero ed verificare che non esistano
            ' elementi doppi e che ci siano gli identici punti Robot pari ai liftout 
            For i as Integer = 0 To 1

            PreFormat = "" : CodeText = "" 
            Dim Doc as XmlDocument
            if i = 0 then Doc = gDoc Else Doc = iDoc

            For Each Chr As String In Split("Robot Liftout", " ")
                If Chr = "Liftout" Then CodeText &= " / "
                ' Verifico che non si ripetano i punti XYZ
                For Each robot As XmlNode In Doc.SelectNodes("descendant::" & Chr)
                    CodeNode = CType(robot, XmlElement).GetAttribute("Number")
                    ' An element without a Number is listed by its tree text and is still added as
                    ' an empty entry.
                    If CodeNode.Length = 0 Then ControllerCodeLeft1 &= vbCrLf & If(i = 0, NodePerXML(robot), ImpNodePerXML(robot)).Text
                    ' One-digit numbers get a leading zero, so "7" and "07" compare equal.
                    If CodeNode.Length = 1 Then CodeNode = "0" & CodeNode ' E' andato bene per comporre una stringa ad hoc
                    ' di codice che volendo potremmo utilizzare anche per verificare bibbiotecamente la posizione nello stack muldimen-
                    ' sioale
                    MsgDup = CodeText
                    ' For liftouts only the text after " /" is searched, so a liftout sharing a
                    ' robot's number is not counted as a duplicate.
                    p = InStr(MsgDup, " /")
                    If p > 0 Then MsgDup = Mid(MsgDup, p + 2)
                    ' The surrounding spaces make this match whole numbers only, so "12" is not
                    ' found inside "112".
                    If InStr(" " & MsgDup & " ", " " & codeNode & " ") > 0 Then
                        ' This assigns rather than appends, so the duplicate message appears once
                        ' however many duplicates exist.
                        Missing3 = vbCrLf & basTranslator.gTR("Duplicate number of Robot / Liftout found")
                    End If
                    CodeText &= PreFormat & CodeNode : PreFormat = " "
                Next
            Next
                If i = 0 Then ControllerCodeLeft = codeText Else ControllerCodeRight = CodeText
        Next
        If Not (ControllerCodeLeft = ControllerCodeRight AndAlso Missing3.Length <= 0) Then
            If Msg.Length > 0 Then Msg &= vbCrLf
            If Not ControllerCodeLeft = ControllerCodeRight Then Msg &= vbCrLf & basTranslator.gTR("Unmatching Robot / Liftout numbers found") & ":"
            Msg &= Missing3 & vbCrLf & basTranslator.gTR("Left side") & ": " & ControllerCodeLeft
            Msg &= vbCrLf & basTranslator.gTR("Right side") & ": " & ControllerCodeRight
            If ControllerCodeLeft1.Length > 0 Then Msg &= vbCrLf & vbCrLf & basTranslator.gTR("Robot / Liftout without number") & ":" & ControllerCodeLeft1
        End If


        If Msg.Length > 0 Then
            Msg &= vbCrLf & vbCrLf & basTranslator.gTR("Continue anyway?")
            DoSomethOtherMore = (MsgBox(Msg, vbYesNo + vbQuestion) = vbYes)
        End If

        ' Devo poi prendere in considerazione la lista dei codici ed il numere dei tools, aprobo quest'ultimo criterio
        ' perché il numeor non posso verificarlo
        Return DoSomethOtherMore
    End Function

    ''' <summary>
    ''' Nodes are coloured pre-order, each before its children. A child's red propagation can
    ''' therefore later recolour an ancestor already set green, while green propagation never
    ''' replaces red.
    ''' </summary>
    Private Sub ColorateDifferences(ByVal n As TreeNode)
        ' Ora per i nodi che sono stati eliminati li travo il corrispondente ed effettuo la modifica proprio là, dove 
        ' altro scegliendo l' iPadre corrispondetne deve esserci anche il nodo che è stato eliminato
        Dim inf As clsNodeInfo = n.Tag
        ' Evaluate FONT Properties
        Dim fbold As New Font(n.TreeView.Font, FontStyle.Bold)
        Dim Fita As New Font(n.TreeView.Font, FontStyle.Italic)

        Dim thisNode As TreeNode
        Select Case inf.CompareStatus
            Case "Not found on other side"
                n.BackColor = Color.Yellow
                ' Colore il posto giusto nel padre del nodo eliminato
                If n.Nodes.Count > 0 Then PropagateRedMarkToAncestor(n, fbold)
            Case "Different"
                n.ForeColor = Color.Red
                n.NodeFont = fbold
                If n.Nodes.Count > 0 Then PropagateRedMarkToAncestor(n, fbold)
            Case "Different Comment" ' As certe modifiche nn dovrebbero propagare l'errore, ma qui, in ambiente confuso fa figo....
                n.ForeColor = Color.Green
                n.NodeFont = Fita
                PropagateForeColorToAncestor(n, Fita, Color.Green)
            Case "Different Time"
                n.BackColor = Color.Cyan
        End Select

        For Each thisNode In n.Nodes
            ColorateDifferences(thisNode)
        Next
    End Sub

    Private Sub PropagateRedMarkToAncestor(ByVal n As TreeNode, ByVal f As Font)
        Dim n1 As TreeNode = n.Parent
        Do While Not n1 Is Nothing
            n1.ForeColor = Color.Red
            ' Every ancestor needs NodeCompare set. CompareNodes sets it on each element it
            ' matched and descended into.
            CType(n1.Tag, clsNodeInfo).NodeCompare.ForeColor = Color.Red
            n1.NodeFont = f
            n1 = n1.Parent
        Loop
    End Sub

    Private Sub PropagateForeColorToAncestor(ByVal n As TreeNode, ByVal f As Font, ByVal c As Color)
        Dim n1 As TreeNode = n.Parent
        Do While Not n1 Is Nothing
            If Not n1.ForeColor = Color.Red Then
                n1.ForeColor = c
                n1.NodeFont = f
            End If
            n1 = n1.Parent
        Loop
    End Sub

    ''' <summary>
    ''' Compares xp with its counterpart under Cur in Doc and writes statuses on xp's own tree node.
    ''' It recurses only into matched elements, so children are looked up only under their matched
    ''' parent.
    ''' </summary>
    Private Sub CompareNodes(ByVal xp As XmlElement, ByVal Doc As XmlDocument, ByVal Cur As XmlElement)
        ' Deterimino se sono un toolInstallation o un Blockdefinition.
        If xp.Name = "ReceivedFile" Then Exit Sub
        If xp.Name = "Cartiglio" Then Exit Sub
        If xp.Name = "BasicInformation" Then Exit Sub
        Dim xm As XmlNode = Nothing
        Dim Es As String, nn As TreeNode

        ' When xp comes from the left document (Doc is iDoc), it maps to the left tree through
        ' NodePerXML; otherwise it maps to the right tree.
        If Doc Is iDoc Then nn = NodePerXML(xp) Else nn = ImpNodePerXML(xp)
        Dim Ni As clsNodeInfo = nn.Tag

        If xp.Name = "Machine" Then
            xm = Doc.DocumentElement
        Else
            If InStr(" Robot Liftout ", " " & xp.Name & " ") > 0 Then
                ' cerca il figlio corrispondetne sul ramo opposto
                xm = Cur.SelectSingleNode(xp.Name & "[@Number='" & xp.GetAttribute("Number") & "']")
            Else

                If InStr(" Programs Subroutines Indirect_Call_Subroutines Procedures Reserved_Subroutines ", " " & xp.Name & " ") > 0 Then
                    ' Container sections match the first child of that name under Cur.
                    xm = Cur.SelectSingleNode(xp.Name)
                Else
                    If xp.Name = "R" Then
                        ' Valuta se il codice della routine corrispondente è stato modificato !
                        xm = Cur.SelectSingleNode("R[@T='" & xp.GetAttribute("T") & "' and @X='" & xp.GetAttribute("X") & "']")
                        If Not xm Is Nothing Then
                            If IsRoutineDifferent(Ni, xp, xm) Then Ni.CompareStatus = "Different"
                            ' se stiamo partendo dal ramo destro, allora vediamo se la routine sia stata eliminata
                            If Doc Is iDoc Then ConfrontRoutine(nn, xp, Cur)
                        End If
                    Else

                        If xp.Name = "I" Then
                            If Not gExec Then Debugger.Break()
                        Else


                            If xp.Name = "D" Then
                                ' Verifichiamo se sono stati cambiati i valori numerici a liv. Punti e Vel per i singoli punti
                                xm = Cur.SelectSingleNode("D[@X='" & xp.GetAttribute("X") & "']")
                                If Not xm Is Nothing Then
                                    ' Coordinate points compare both D and T; other D elements
                                    ' compare only D. A change marks both the point and its
                                    ' parent.
                                    If xp.ParentNode.Name = "CoordinatesX" Or xp.ParentNode.Name = "CoordinatesY" Then
                                        Dim xgg As XmlElement = CType(xm, XmlElement)
                                        If xp.GetAttribute("D") <> xgg.GetAttribute("D") Or xp.GetAttribute("T") <> xgg.GetAttribute("T") Then
                                            CType(nn.Parent.Tag, clsNodeInfo).CompareStatus = "Different"
                                            Ni.CompareStatus = "Different"
                                        End If
                                    Else
                                        If xp.GetAttribute("D") <> CType(xm, XmlElement).GetAttribute("D") Then
                                            CType(nn.Parent.Tag, clsNodeInfo).CompareStatus = "Different"
                                            Ni.CompareStatus = "Different"
                                        End If
                                    End If

                                End If

                            Else

                                If InStr(" Messages PrcNames ", xp.Name) = 0 Then
                                    ' elements output date e version
                                    xm = Cur.SelectSingleNode(xp.Name)
                                    If Not xm Is Nothing Then
                                        Dim xo1 As XmlElement = CType(xm.Clone, XmlElement)
                                        Dim xo2 As XmlElement = CType(xp.Clone, XmlElement)
                                        If CEWS(xo1.OuterXml) <> CEWS(xo2.OuterXml) Then Ni.CompareStatus = "Different"
                                    End If
                                Else
                                        ' Elemento data. Ne inizializzo il contenuto e poi lo confronto
                                        If InStr(" Messages PrcNames ", xp.Name) > 0 Then
                                            xm = Cur.SelectSingleNode(xp.Name)
                                            If Not xm Is Nothing Then
                                                ' Only the inner XML is compared, so attributes of
                                                ' Messages and PrcNames themselves are ignored.
                                                If CEWS(xm.InnerXml) <> CEWS(xp.InnerXml) Then Ni.CompareStatus = "Different"
                                            End If
                                        End If
                                    End If

                                End If
                        End If
                    End If
                End If
            End If
        End If

        ' Se non è stato trovato il corrispondente, chiaramente qualcosa è cambiato
        If xm Is Nothing Then
            ' Forse era commentato. Le I sono commentate intrinsecamente. non andiamo a modificare il loro stato
            If xp.Name = "I" Then Exit Sub
            Ni.CompareStatus = "Not found on other side"

        ElseIf CType(xm, XmlElement).GetAttribute("Commented").Length > 0 Then
            '  è diventato commentato se l'attributo Commented è >0
            Ni.CompareStatus = "Not found on other side"

        Else

            Ni.XmlCompare = CType(xm, XmlElement)
            Es = nn.TreeView.Name
            If Doc Is iDoc Then
                nn = ImpNodePerXML(Ni.XmlCompare)
            Else
                nn = NodePerXML(Ni.XmlCompare)
            End If
            ' Allego il riferimento inverso
            Ni.NodeCompare = nn
            ' Recursion continues even for nodes already marked Different, with the counterpart as
            ' the new parent for lookups.
            Cur = CType(xm, XmlElement)
            For Each xc As XmlNode In xp.ChildNodes
                If xc.NodeType = XmlNodeType.Element Then CompareNodes(CType(xc, XmlElement), Doc, Cur)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Works on deep clones, so the documents stay untouched. Code text is A plus "1" when the row
    ''' is commented; comment text is A plus C. Equal code with different comments gives "Different
    ''' Comment", and different code gives "Different". Returns True only when the code text
    ''' differs.
    ''' </summary>
    Private Function IsRoutineDifferent(ByVal ni As clsNodeInfo, ByVal xp As XmlNode, ByVal xn As XmlNode) As Boolean
        Dim n As XmlElement = CType(xp.CloneNode(True), XmlElement), m As XmlElement = CType(xn.CloneNode(True), XmlElement)
        Dim lG As New StringBuilder
        Dim lR As New StringBuilder
        Dim cR As String = "", PrevR As Byte = 0

        Dim cGcomment As New StringBuilder, cRcomment As New StringBuilder
        ' verificare anche se una routine è stata commentata completamente
        For Each xc As XmlNode In n.ChildNodes
            If xc.NodeType = XmlNodeType.Element Then
                Dim xc1 As XmlElement = CType(xc, XmlElement)
                cR = xc1.GetAttribute("A") : cGcomment.AppendLine(cR & xc1.GetAttribute("C"))
                If xc1.GetAttribute("Commented") = "1" Then cR &= "1"
                ' A row whose whole code text is "§" is left out of the code comparison but still
                ' counts in the comment text.
                If cR <> "§" Then lG.AppendLine(cR)
            End If
        Next
        For Each xc As XmlNode In m.ChildNodes
            If xc.NodeType = XmlNodeType.Element Then
                Dim xc1 As XmlElement = CType(xc, XmlElement)
                cR = xc1.GetAttribute("A") : cRcomment.AppendLine(cR & xc1.GetAttribute("C"))
                If xc1.GetAttribute("Commented") = "1" Then cR &= "1"
                If cR <> "§" Then lR.AppendLine(cR)
            End If

        Next
        If lG.ToString = lR.ToString Then
            If cGcomment.ToString <> cRcomment.ToString Then ni.CompareStatus = "Different Comment"
        Else
            ni.CompareStatus = "Different"
        End If


        ' le due stringhe così formattate devono essere identiche, se no lo stato della routine è different
        Return lG.ToString <> lR.ToString
    End Function

    ''' <summary>
    ''' Rimuove dall'elemento tutti i nodi figli che non sono XmlElement
    ''' </summary>
    ''' <param name="xe"></param>
    Private Sub RemoveNonXmlElementNodes(ByVal xe As System.Xml.XmlElement)
        Dim m As Boolean
        Do
            m = False
            ' The scan restarts after each removal, because removing a child during For Each over
            ' ChildNodes breaks the enumeration. It ends after a full pass removes nothing.
            For Each xn As System.Xml.XmlNode In xe.ChildNodes
                If Not xn.NodeType = XmlNodeType.Element Then
                    xe.RemoveChild(xn)
                    m = True
                    Exit For
                End If
            Next
        Loop While m
    End Sub

    Private Function FindNodeAtOtherSide(ByVal n As TreeNode) As TreeNode

    End Function

    ''' <summary>
    ''' Tabs, CR and LF become spaces, and runs of spaces shrink to one. For example, "a" &amp;
    ''' vbCrLf &amp; vbTab &amp; "b" becomes "a b". This also applies inside attribute values.
    ''' </summary>
    Private Function CEWS(ByVal s As String) As String
        ' Comments Enters Whitespaces Tabs
        CEWS = s
        CEWS = Replace(CEWS, Chr(9), " ")
        CEWS = Replace(CEWS, Chr(13), " ")
        CEWS = Replace(CEWS, Chr(10), " ")
        Do Until InStr(CEWS, "  ") = 0
            CEWS = Replace(CEWS, "  ", " ")
        Loop
    End Function

    Private Sub ClearNodeCompareStatusRecursive(ByVal n As TreeNode)
        Try
            Dim In1 As clsNodeInfo = n.Tag
            In1.CompareStatus = ""
            In1.MovedNode = Nothing
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try

        For Each N1 As TreeNode In n.Nodes
            ClearNodeCompareStatusRecursive(N1)
        Next
    End Sub

    ''' <summary>
    ''' Genera una lista di parametri in grado di ristinguere le varie righe
    ''' </summary>
    ''' <param name="Max">
    ''' Il neumero max di colori (massimo numero di colori generati)
    ''' </param>
    ''' <param name="Base">
    ''' colore di base per tutti e tre i colori. E' consigliabile partire dal basso, altimenti vicino allo zero è il nero e il rosso
    ''' </param>
    ''' <param name="Extra">
    ''' numero di tonalità da differenziare
    ''' </param>
    ''' <returns>L'array dei colori con la corrispondente lista. Ogni cella contiene un elemento</returns>
    ''' <remarks></remarks>
    Public Function GetArrayBackcolorsRandom(ByVal Max As Integer, ByVal Base As Integer, ByVal Extra As Integer) As Color()
        ' Returns Max + 1 colours. When t is above 0.8 only red varies, above 0.5 only green,
        ' above 0.2 only blue, and otherwise all three; the unchanged components stay 255.
        Dim r As Integer, g As Integer, b As Integer, pos As Integer, t As Single

        ' Colornatura a caso
        Dim icolors As System.Drawing.Color() = New System.Drawing.Color(Max) {}
        For pos = 0 To Max
            r = 255 : g = 255 : b = 255
            t = Rnd()
            If t > 0.8 Then r = Base + Extra * Rnd() Else If t > 0.5 Then g = Base + Extra * Rnd() Else If t > 0.2 Then b = Base + Extra * Rnd() Else r = Base + Extra * Rnd() : g = Base + Extra * Rnd() : b = Base + Extra * Rnd()
            Try
                ' A component outside 0..255 makes FromArgb throw, and the entry then keeps the
                ' default Color value.
                icolors(pos) = System.Drawing.Color.FromArgb(r, g, b)
            Catch ex As Exception

            End Try

        Next

        Return icolors
    End Function

    ''' <summary>
    ''' Genera l'array di colori da assegnare agli SLicecompare degli Path3DF. Usato x distinguere le righe 
    ''' </summary>
    ''' <returns>L'array dei colori</returns>
    ''' <remarks></remarks>
    Public Function GetArrayBackcolors() As System.Drawing.Color()
        '   Array dei colori per le righe stese
        Dim n As Integer = 40
        ' Builds 41 colours. By i Mod 4: 0 lowers red, 1 blue, 2 green, and 3 all three. The level
        ' starts at 150 and rises by 10 after each step 3. For example, i = 0 is (150,255,255), i
        ' = 3 is (150,150,150) and i = 4 is (160,255,255). The last entry, i = 40, has red 250, so
        ' no value exceeds 255.
        Dim icolors As System.Drawing.Color() = New System.Drawing.Color(n) {}
        Dim red As Integer() = New Integer(n) {}
        Dim green As Integer() = New Integer(n) {}
        Dim blue As Integer() = New Integer(n) {}
        Dim i1 As Integer = 0


        Dim i As Integer = 0
        For i = 0 To n
            'Default Color 255,255,255
            red(i) = 255 : green(i) = 255 : blue(i) = 255
            'Change Color ,cycle every 4 times
            Select Case (i Mod 4)
                Case 0
                    red(i) = 150 + (i1 * 10)
                    Exit Select
                Case 1
                    blue(i) = 150 + (i1 * 10)
                    Exit Select
                Case 2
                    green(i) = 150 + (i1 * 10)
                    Exit Select
                Case 3
                    red(i) = 150 + (i1 * 10)
                    blue(i) = 150 + (i1 * 10)
                    green(i) = 150 + (i1 * 10)
                    i1 += 1
                    Exit Select
            End Select
            icolors(i) = System.Drawing.Color.FromArgb(red(i), green(i), blue(i))
        Next i

        Return icolors
    End Function

End Module
