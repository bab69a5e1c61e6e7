Option Explicit On
Friend Module basBarcodeAssociations
	Private mAss As Xml.XmlDocument
	Public BarcodeLabelAssociations As New Dictionary(Of String, Byte)

	''' <summary>
	''' Module-level dialog title, built once when the module is first used and shown by
	''' ProgramAlreadDefinedMessage; EditFileMessage builds its own local copy instead.
	''' </summary>
	Private tit As String = gTR("Reading file") & " LabelAssociations.xml"
	Friend Sub ProgramAlreadDefinedMessage(ByVal pn As Byte, ByVal k As String)

		' While ProducingHelp is set, a fixed program number 2 is shown so the dialog can be
		' produced without real data; otherwise k must already be in BarcodeLabelAssociations, or
		' Item throws.
		Dim ot As Integer = 0
		If ProducingHelp Then
			ot = 2
		Else
			ot = BarcodeLabelAssociations.Item(k)
		End If
		Dim msg As String = gTR("Program number") & " " & pn & "." & vbNewLine
		msg = msg & gTR("Key") & " '" & k & "' " _
		& gTR("has already been used in Program") _
		& " " & ot
		MyMsgBox(msg, MsgBoxStyle.Exclamation, tit)
	End Sub
	Friend Sub EditFileMessage()
		Dim tit As String = gTR("Reading file") & " LabelAssociations.xml", msg As String
		' The XML file is looked for in the parent folder of DocPath, not in DocPath itself.
		Dim cp As String = DocPath
		cp = fso.GetParentFolderName(cp) & "\LabelAssociations.xml"
		msg = gTR("Barcode label associations to program numbers is active but the necessary file could not be found or was interpreted incorrectly.") & vbNewLine & vbNewLine & cp & vbNewLine & vbNewLine & _
		gTR("Open the file with Notepad or an XML-editor to edit the keys associated to specific program numbers.")
		MyMsgBox(msg, MsgBoxStyle.Exclamation, tit, "Barcode Associations.htm")
	End Sub
	Friend Sub UndefinedMessage(ByVal Tit As String, ByVal Undefined As List(Of Integer))
		If Undefined.Count > 0 Then
			Dim msg As String = "The following programs, defined in the sequences, do not have a key:"
			' gTR is applied to the English sentence before the list is appended, so the program
			' numbers are not passed through translation.
			msg = gTR(msg) & vbNewLine & MakeOrderedList(Undefined, 1, 64, ", ", True)
			MyMsgBox(msg, MsgBoxStyle.Exclamation, Tit, "Barcode Associations.htm")
		End If
	End Sub
	Friend Sub SkippedMessage(ByVal Tit As String, ByVal Skipped As List(Of Integer))
		If Skipped.Count > 0 Then
			Dim msg As String = "The following programs, found in the file, are not defined in the sequences and will therefore never be executed:"
			msg = gTR(msg) & vbNewLine & MakeOrderedList(Skipped, 1, 64, ", ", True)
			MyMsgBox(msg, MsgBoxStyle.Exclamation, Tit, "Barcode Associations.htm")
		End If

	End Sub
	Public Sub CheckIncomingLabelForProgram(ByVal BarcodeLabel As String)
		' Matching runs only when the setting equals 1, so any other value turns the feature off
		' even if associations are loaded.
		If GetInixSetting("Barcode", "Label Associations") = 1 Then
			For Each s As String In BarcodeLabelAssociations.Keys
				' Keys are tried in the dictionary's enumeration order and the first pattern
				' accepted by Like wins; for example, the label AB1234 matches a key AB* and sends
				' that key's program, and later keys are never tested.
				If BarcodeLabel Like s Then
					Dim pn As Byte = BarcodeLabelAssociations.Item(s)
					Dim x As Byte = ConvertByteToBinaryHex(pn)
					' The robot message is two bytes: code 110, then the converted program number.
					Dim b() As Byte = {110, x}
					SendMessageToRobots(b, True)
					Exit For
				End If
			Next
		End If
	End Sub
	Public Sub CheckBarcodeAssociations()
		' Starts as True so that a missing file or an exception during Load or reading leaves the
		' data marked bad.
		Dim badData As Boolean = True
		Dim cp As String = DocPath
		cp = fso.GetParentFolderName(cp) & "\LabelAssociations.xml"
		mAss = New Xml.XmlDocument
		' With no resolver, the document does not fetch external DTDs or entities while loading.
		mAss.XmlResolver = Nothing
		If fso.FileExists(cp) Then
			Try
				mAss.Load(cp)
				badData = Not ReadAssociations()
			Catch ex As Exception
				GiveErrorMessage(ex.Message, "CheckBarcodeAssociations", "")
			End Try
		End If
		If badData Then
			' A template is written only when the file is absent; an existing but faulty file is
			' left for the user to edit, and the message is shown in both cases.
			If Not fso.FileExists(cp) Then ProduceAssociationsFile(cp)
			EditFileMessage()
		End If
	End Sub
	Private Function ReadKey(ByVal xe As Xml.XmlElement, ByVal pn As Byte, ByRef Defined As List(Of Byte)) As Boolean
		Dim k As String = ""
		For Each x As Xml.XmlNode In xe.GetElementsByTagName("AlphaNumeric")
			If x.NodeType = Xml.XmlNodeType.Element Then
				Dim xle As Xml.XmlElement = x
				k = xle.GetAttribute("Key")
				If k.Length > 0 Then
					' Asterisks are collapsed so that a run like *** acts as one *, as the
					' instructions text promises.
					gReplace(k, "**", "*")
					If BarcodeLabelAssociations.ContainsKey(k) Then
						ProgramAlreadDefinedMessage(pn, k)
						' Returns at the first duplicate key; keys added before it stay in the
						' dictionary.
						Return False
					Else
						BarcodeLabelAssociations.Add(k, pn)
						If Not Defined.Contains(pn) Then
							Defined.Add(pn)
						End If
					End If
				End If
			End If
		Next
		Return True
	End Function
	Private Function ReadAssociations() As Boolean
		' Here badData means the opposite of its name: True is success, and it becomes False on a
		' duplicate key.
		Dim badData As Boolean = True, msg As String = ""
		Dim Defined As New List(Of Byte)
		Dim Undefined As New List(Of Integer)
		Dim Skipped As New List(Of Integer)
		' The dictionary is replaced on every read, so a reload never keeps keys from an earlier
		' file.
		BarcodeLabelAssociations = New Dictionary(Of String, Byte)
		If mAss Is Nothing Then
			badData = False
		Else
			Dim tit As String = gTR("Reading file") & " " & fso.GetFileName(mAss.BaseURI.ToString)
			For Each x As Xml.XmlNode In mAss.GetElementsByTagName("Program")
				If x.NodeType = Xml.XmlNodeType.Element Then
					Dim xe As Xml.XmlElement = x
					' A missing or non-numeric Number gives 0, and a value above 255 overflows the
					' Byte conversion and throws, which the caller's Try catches.
					Dim pn As Byte = Val(xe.GetAttribute("Number"))
					If SequencesByCode.ContainsKey(pn) Then
						If Not ReadKey(xe, pn, Defined) Then
							' Reading goes on with later programs after a failure, so further
							' duplicates can raise more messages, but the summary messages below
							' are suppressed.
							badData = False
						End If
					Else
						If Not Skipped.Contains(pn) Then
							Skipped.Add(pn)
						End If
					End If
				End If
			Next

			If badData Then
				For Each pn As Byte In SequencesByCode.Keys
					If Not Defined.Contains(pn) Then
						Undefined.Add(pn)
					End If
				Next
				UndefinedMessage(tit, Undefined)
				SkippedMessage(tit, Skipped)
			End If
		End If
		Return badData
	End Function
	Public Function GetAssociationsInstructions() As String
		Dim s As String = "" & _
			gTR("Each program node should contain at least one Key node.") & vbNewLine & _
			gTR("If the received barcode label coincides with a key, the program number of the parent node will used.") & vbNewLine & _
			gTR("A key can be associated to only one program number.") & vbNewLine & _
			gTR("A key can be a complete label or composed with wild characters to represent different families:") & vbNewLine & _
			gTR("?, question mark, to represent one alphanumeric character.") & vbNewLine & _
			gTR("#, number sign, to represent one digit (0-9).") & vbNewLine & _
			gTR("* asterisk, to represent zero or more alphanumeric character.") & vbNewLine & _
			gTR("Example: *12?34#* finds 12q340, 01253467, 111122341111... but not 12q34, abc12034KLM, 0001234000...") & vbNewLine & _
			gTR("Please observe that a sequence of asterisks, ***, will be interpreted as only one asterisk.") & vbNewLine & _
			gTR("A key is always case sensitive.") & vbNewLine
		Return s
	End Function
	Friend Sub ProduceAssociationsFile(ByVal Path As String)
		mAss = New Xml.XmlDocument
		Dim er As Xml.XmlElement = mAss.CreateElement("CleaningProgramsByKey")
		mAss.AppendChild(er)
		er.SetAttribute("Created", Now.ToString("yyyy MMM dd HH:mm:ss"))
		Dim instr As Xml.XmlElement = mAss.CreateElement("Instructions")
		er.AppendChild(instr)
		instr.InnerText = vbNewLine & GetAssociationsInstructions()
		Dim Defined As New List(Of Byte)
		' Only program numbers 1 to 64 that exist in SequencesByCode get a Program node.
		For pn2 As Byte = 1 To 64
			If SequencesByCode.ContainsKey(pn2) Then
				Defined.Add(pn2)
			End If
		Next
		For Each pn As Byte In Defined
			Dim xe As Xml.XmlElement = mAss.CreateElement("Program")
			er.AppendChild(xe)
			xe.SetAttribute("Number", pn.ToString)
			For x As Integer = 1 To 3
				Dim xs As Xml.XmlElement = mAss.CreateElement("AlphaNumeric")
				xe.AppendChild(xs)
				' The three empty keys are placeholders; ReadKey ignores empty keys, so the fresh
				' template reads without duplicate errors but leaves every program undefined.
				xs.SetAttribute("Key", "")
			Next
		Next
		mAss.Save(Path)
	End Sub
End Module
