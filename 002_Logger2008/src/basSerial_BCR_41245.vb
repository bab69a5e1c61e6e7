' Reads a barcode reader's settings from "Type 41245.xml" beside the current XML file, opens its
' serial port, and checks scanned labels against per-basket limits. Initialize loads the document,
' fills the module's shared settings, piece catalogue and basket table through populateSettings,
' then opens the port. Any failure makes Initialize return False. Text arriving on the port is
' trimmed and passed to BarCodesForm while a transmission is ongoing. CheckIfPieceAllowed and the
' Piece and CodesInBasket classes read the shared reference window and catalogue, so they depend
' on Initialize having succeeded.
Imports System.IO.Ports

Friend Module basSerial_BCR_41245
#Region "Global Variables"

    ''' <summary>
    ''' Stays Nothing until Initialize succeeds, and is reset to Nothing when the port cannot be
    ''' opened.
    ''' </summary>
    Friend data_41245 As Type_41245 = Nothing
    Friend MaximumBasketsOnLoading As Integer
    Private xd As XDocument = Nothing
    Private WithEvents port As SerialPort = Nothing
    ''' <summary>
    ''' 1-based start position of the piece reference inside a barcode, as used by Mid.
    ''' </summary>
    Private refStart As Integer = 0
    Private refLength As Integer = 0
    ''' <summary>
    ''' Piece catalogue keyed by reference. populateSettings rejects the file if a reference or a
    ''' name appears twice.
    ''' </summary>
    Private piecesById As New Dictionary(Of String, Piece)
    ''' <summary>
    ''' Holds the first CodesInBasket created for each physical basket number. Later instances with
    ''' the same number share its Allowed dictionary.
    ''' </summary>
    Private basketsByIndex As New Dictionary(Of Integer, CodesInBasket)
#End Region
#Region "Opening and closing port"
    Public Function Initialize() As Boolean

        ' Without a current path there is no folder in which to look for the settings file.
        If basXML.CurrentPath.Length = 0 Then Return False

        Dim s As String = IO.Path.GetDirectoryName(basXML.CurrentPath) & "\Type 41245.xml"
        If IO.File.Exists(s) Then
            If openXdoc(s) Then
                data_41245 = New Type_41245
                If populateSettings() Then
                    ' If the port fails to open, the state set up so far is discarded so callers
                    ' see the module as not initialized.
                    If openPort(s) Then Return True
                    data_41245 = Nothing
                    port = Nothing
                    xd = Nothing
                Else
                    MsgBox("The file could not be correctly interpreted!" & vbNewLine & s, vbExclamation)
                End If
            End If
        End If

        Return False
    End Function
    Private Sub testPorts()
        For Each s As String In IO.Ports.SerialPort.GetPortNames
            Debug.Print(s)
        Next
    End Sub
    Private Function populateSettings() As Boolean
        Try
            With xd.Root
                ' Single throws when an element is missing or repeated. The Catch below reports
                ' this and the function returns False.
                Dim el As XElement = .Elements("Basket").Single

                data_41245.LeadIdentifier = el.@LeadIdentifier
                data_41245.Format = el.@Format
                data_41245.BasketsInUse = basParsingStrings.parseRangeString(el.@PhysicalNumbers.Trim, "")
                data_41245.RejectZeroPieces = Val(el.@RejectZeroPieces) <> 0

                el = .Elements("PieceLabel").Single
                data_41245.PiecePattern = el.@Pattern
                ' An empty pattern falls back to "*".
                If data_41245.PiecePattern.Length = 0 Then data_41245.PiecePattern = "*"

                el = xd.Descendants("DigitalCommand").Single
                ' Address must fit in a Byte and LB in a UInt16, otherwise the whole configuration
                ' is rejected.
                If Byte.TryParse(el.@Address, data_41245.address) Then
                    If UInt16.TryParse(el.@LB, data_41245.LB) Then
                        data_41245.CommandValue = Val(el.@Type) <> 0
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If

                el = .Elements("Unloading").Single
                data_41245.UnloadingIdentifier = el.@Identifier
                data_41245.OKmsg = el.@OKmsg
                data_41245.BADmsg = el.@BADmsg


                el = .Elements("PieceRef").Single

                If Not Integer.TryParse(el.@startPos, refStart) Then Return False
                If Not Integer.TryParse(el.@refLength, refLength) Then Return False


                For Each i In xd.Descendants("Piece")

                    Dim ref As String = i.@ref
                    Dim name As String = i.@name
                    If piecesById.ContainsKey(ref) Then
                        Return False
                    End If

                    ' Linear scan because names are not keyed; a name already used by another
                    ' reference fails the load.
                    For Each p In piecesById.Values
                        If p.Name = name Then
                            Return False ' two different pieces with same name
                        End If
                    Next

                    piecesById.Add(ref, New Piece(name, ref))

                Next

#Region "BasketsAllowed"
                Dim bas_types As List(Of XElement) = xd.Descendants("BasketType").ToList

                Dim elIndex As Integer = 0

                ' With no BasketType elements there are no per-basket limits and the in-use check
                ' is skipped.
                If bas_types.Count > 0 Then ' CHECK AGAINST BASKETS IN USE
                    Dim cib As New List(Of Integer)
                    For Each c In bas_types
                        Dim allBaskets As List(Of Integer) = basParsingStrings.parseRangeString(c.@baskets, "")
                        If allBaskets Is Nothing Then Return False
                        cib.AddRange(allBaskets)
                        For Each i In allBaskets
                            ' Type and max are parallel comma lists paired by position: Type="A,B"
                            ' max="2,3" gives Allowed A→2 and B→3, and unequal counts fail the
                            ' load.
                            Dim types As List(Of String) = Split(c.@Type, ",").ToList
                            Dim quant As List(Of String) = Split(c.@max, ",").ToList
                            If types.Count <> quant.Count Then Return False
                            ' The constructor registers the basket in basketsByIndex, so filling
                            ' Allowed here fills the shared table entry.
                            Dim newCIB As New CodesInBasket(i)
                            For j As Integer = 0 To types.Count - 1
                                Dim p As Integer = Nothing
                                If Not Integer.TryParse(quant.Item(j), p) Then
                                    Return False
                                End If
                                newCIB.Allowed.Add(types(j), p)
                            Next
                        Next
                    Next
                    ' Every basket number listed in PhysicalNumbers must be covered by some
                    ' BasketType range.
                    For Each i In data_41245.BasketsInUse
                        If Not cib.Contains(i) Then Return False ' baskets in use not correctly configured.
                    Next

                End If
#End Region
                el = .Elements("ProgramToSend").Single
                If Not Integer.TryParse(el.@MaximumBasketsOnLoading, MaximumBasketsOnLoading) Then Return False

                ' The result of parsing BasketNotFound decides success. A non-numeric value fails
                ' the whole load.
                Return Integer.TryParse(el.@BasketNotFound, data_41245.ProgramToSend)

            End With


        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
        End Try


        Return False


    End Function
    Private Function openPort(ByVal p As String) As Boolean
        Try
            Dim el As XElement = xd.Root.Elements("SerialPort").Single
            ' Opens the configured COM number at 9600 baud, 8 data bits, no parity, one stop bit.
            port = New SerialPort("COM" & el.@Number, 9600, Parity.None, 8, StopBits.One)
            port.Open()
            port.Write("test")
            Return True
        Catch ex As Exception

            Dim s As String = "Detected file" & vbNewLine & p _
            & "Tried to open serial port for barcode reader" _
            & " with the following error:" & vbNewLine _
            & ex.Message

            MsgBox(s, MsgBoxStyle.Exclamation)

        End Try
        Return False
    End Function
    Private Function openXdoc(ByVal p As String) As Boolean

        Try

            xd = XDocument.Load(p)
            Return Not xd Is Nothing

        Catch ex As Exception

            Dim s As String = "Detected file" & vbNewLine & p _
            & vbNewLine & "Tried to open with the following error:" & vbNewLine _
            & ex.Message

            MsgBox(s, MsgBoxStyle.Exclamation)

            xd = Nothing
        End Try

        Return False
    End Function
    ''' <summary>
    ''' SerialPort raises this event on a secondary thread, so LabelArrived is called off the UI
    ''' thread.
    ''' </summary>
    Private Sub port_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles port.DataReceived

        If port Is Nothing Then Return
        ' ReadExisting takes whatever has arrived so far, so one label may be split across several
        ' events.
        Dim s As String = port.ReadExisting.Trim
        ' When gSource is set, more pending bytes break into the debugger.
        If port.BytesToRead > 0 AndAlso gSource Then Debugger.Break()
        If s.Length > 0 AndAlso TransMissionOngoing Then
            BarCodesForm.LabelArrived(s)
        End If

    End Sub
    Friend Sub CloseSerialPort()
        If Not port Is Nothing Then
            If port.IsOpen Then
            End If
        End If
    End Sub
#End Region
#Region "Collaboration in Global Program"
    ''' <summary>
    ''' Extracts the reference window from the barcode and counts pieces already in the basket with
    ''' that reference. Example: refStart 3, refLength 4, "AB1234X" gives "1234". With
    ''' Allowed("1234")=2 and two such pieces present, msg is set and Nothing is returned. An
    ''' unlisted reference is rejected too. On success msg is left unchanged.
    ''' </summary>
    Friend Function CheckIfPieceAllowed(ByVal s As String, ByVal cc As CodesInBasket, ByRef msg As String) As Piece
        Dim pieceRef As String = Mid(s, refStart, refLength)
        Dim c As Integer = 0
        For Each pp In cc.Pieces
            If pp.Ref = pieceRef Then c += 1
        Next
        If cc.Allowed.ContainsKey(pieceRef) Then
            If c >= cc.Allowed(pieceRef) Then
                msg = "Maximum number of pieces reached for " & pieceRef & " (" & s & ")"
                Return Nothing
            End If
        Else
            msg = "Part not allowed in basket of this type " & pieceRef
            Return Nothing
        End If
        Return New Piece(s)
    End Function
#End Region
#Region "Type Classes"
    Friend Class CodesInBasket
        Friend BasketType As String
        Friend Allowed As New Dictionary(Of String, Integer)
        Friend Pieces As New List(Of Piece)
        Friend number As Integer = 0
        Friend Sub New(ByVal n As Integer)
            number = n
            ' The first instance for a number becomes the shared entry. Copying back from the
            ' entry makes later instances reuse that entry's type and limits.
            If Not basketsByIndex.ContainsKey(n) Then
                basketsByIndex.Add(n, Me)
            End If
            With basketsByIndex(n)
                BasketType = .BasketType
                Allowed = .Allowed
            End With
        End Sub
        ''' <summary>
        ''' Matches on the full barcode, not on the reference, so it finds exact duplicate scans.
        ''' </summary>
        Friend Function ContainsPieceCode(ByVal s As String) As Boolean
            For Each p In Pieces
                If p.Barcode = s Then Return True
            Next
            Return False
        End Function
    End Class
    Friend Class Piece

        Friend Barcode As String = ""
        Friend Name As String = ""
        Friend Ref As String

        ''' <summary>
        ''' Takes the first catalogue entry, in dictionary order, whose reference appears at
        ''' refStart. It compares using that entry's own reference length rather than refLength. If
        ''' nothing matches, Name and Barcode stay empty and Ref stays Nothing.
        ''' </summary>
        Friend Sub New(ByVal c As String)
            For Each key As String In piecesById.Keys
                Dim p_d As Piece = piecesById(key)
                If Mid(c, refStart, p_d.Ref.Length) = p_d.Ref Then
                    Name = p_d.Name
                    Ref = p_d.Ref
                    Barcode = c
                    Return
                End If
            Next
            If gSource Then Debugger.Break()
        End Sub
        ''' <summary>
        ''' Builds catalogue entries from the XML. These carry no barcode.
        ''' </summary>
        Friend Sub New(ByVal n As String, ByVal t As String)
            Name = n
            Ref = t
        End Sub
    End Class
    Friend Class Type_41245
        Friend address As Byte
        Friend LB As UInt16
        Friend CommandValue As Boolean = True
        Friend BasketsInUse As New List(Of Integer)
        Friend LeadIdentifier As String = "Number "
        Friend Format As String = "##"
        Friend PiecePattern As String = ""
        Friend UnloadingIdentifier As String = "Unloading"
        Friend OKmsg As String = "OK"
        Friend BADmsg As String = "BAD"
        Friend ProgramToSend As Integer = 0
        Friend RejectZeroPieces As Boolean
        Sub New()

        End Sub
    End Class
#End Region
End Module
