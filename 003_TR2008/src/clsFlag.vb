Imports System
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports DaltaNor.DralaliaCom

<Serializable()> _
Friend Class clsFlag
	Friend Index As String
	Friend Parent As Xml.XmlElement
	Friend Element As Xml.XmlElement
	Friend Function Shares() As List(Of String)
		Dim xmlList As New List(Of Xml.XmlElement)
		' Passes a throwaway list, so only the descriptor strings reach the caller.
		Return Shares(xmlList)
	End Function
	Friend Function SharingToOtherRobotsLiftouts() As List(Of Xml.XmlElement)
		'zisti ci je zdielany na iny Robot alebo Lifout
		Dim RX As New List(Of Xml.XmlElement)
		If Not Element Is Nothing Then
			For Each RL As String In Split("G .", " ")
				Dim hand As String
				If RL = "G" Then
					hand = "R"
				Else
					hand = "L"
				End If
				For Each n As Xml.XmlNode In Parent.SelectNodes("descendant::I[starts-with(@A,'" & RL & Index & "')]")
					Dim LR As String = DirectCast(n, Xml.XmlElement).GetAttribute("A")
					Dim RY As String
					If LR.StartsWith(".") Then
						RY = "Liftout"
					Else
						RY = "Robot"
					End If
					' Partner numbers are read as exactly the last two characters of A.
					LR = Right(LR, 2)
					Dim r As Xml.XmlNode = basXML.gDoc.SelectSingleNode("Machine/" & RY & "[@Number='" & LR & "']")
					If Not r Is Nothing Then
						Dim xr As Xml.XmlElement = r
						If Not RX.Contains(xr) Then
							RX.Add(xr)
						End If
					End If
				Next
			Next
		End If
		Return RX
	End Function
	Friend Function Shares(ByRef XX As List(Of Xml.XmlElement)) As List(Of String)
		'zisti s kym prvok zdiela
		Dim Result As New List(Of String)
		If Element Is Nothing Then Return Result
		Dim SharingShorthandName = Parent.Name	'Robot/Liftout
		For Each RL As String In Split("G .", " ")
			Dim hand As String
			If RL = "G" Then
				hand = "R"
			Else
				hand = "L"
			End If
			For Each n As Xml.XmlNode In Parent.SelectNodes("descendant::I[starts-with(@A,'" & RL & Index & "')]")
				Dim LR As String = DirectCast(n, Xml.XmlElement).GetAttribute("A")
				Dim RY As String
				If LR.StartsWith(".") Then
					RY = "Liftout"
				Else
					RY = "Robot"
				End If
				Dim Conector As String = "  => "
				LR = Right(LR, 2)
				Dim OtherNode As Xml.XmlNode = basXML.gDoc.SelectSingleNode("Machine/" & RY & "[@Number='" & LR & "']")
				If Not OtherNode Is Nothing Then
					Dim xr As Xml.XmlElement = OtherNode
					' XX receives every resolved partner, repeats included; only the string list
					' is deduplicated.
					XX.Add(xr)
					Dim Source As Xml.XmlNode = xr.SelectSingleNode("Descriptions/Flags/D[@X='" & Index & "']")
					If Not Source Is Nothing Then
						Dim xs As Xml.XmlElement = Source
					End If
					Dim RL2 As String
					If SharingShorthandName = "Liftout" Then
						RL2 = "."
					Else
						RL2 = "G"
					End If
					' The link is two-way when the partner holds a mirror entry pointing back. For
					' example, Robot 05 with A='G3-07' gives 'R05 <=> R07' when Robot 07 has
					' A='G3-05', and otherwise 'R05  => R07'.
					Dim Descriptor As String = "descendant::I[@A='" & RL2 & Index & "-" & Parent.GetAttribute("Number") & "']"
					If Not xr.SelectSingleNode(Descriptor) Is Nothing Then
						Conector = " <=> "
					End If
				End If
				' A partner that cannot be found still produces a one-way descriptor.
				Dim ShareDescriptor As String = Left(Parent.Name, 1) & Parent.GetAttribute("Number") & Conector & hand & LR
				If Not Result.Contains(ShareDescriptor) Then
					Result.Add(ShareDescriptor)
				End If
			Next
		Next
		Return Result
	End Function
	Friend Function AllShares() As List(Of Xml.XmlElement)
		Dim X As New List(Of Xml.XmlElement)
		If Element Is Nothing OrElse Parent Is Nothing Then Return X
		Dim x2 As New List(Of Xml.XmlElement)
		For Each y As String In Split("Robot Liftout")
			' Every Robot and Liftout below the parent's parent is a starting point, so the result
			' covers all of them that carry this flag, plus the partners reached from them.
			For Each R1 As Xml.XmlNode In Parent.ParentNode.SelectNodes("descendant::" & y)
				SearchRobotLiftout_ForFlagConfig(R1, X)
			Next
		Next
		Return X
	End Function
	Private Sub SearchRobotLiftout_ForFlagConfig(ByVal rx As Xml.XmlElement, ByVal LXR As List(Of Xml.XmlElement))
		'hands
		For Each RL As String In Split("G .", " ")
			Dim R2 As Xml.XmlNode = rx.SelectSingleNode("Descriptions/Flags/D[@X='" & Index & "']")
			If Not R2 Is Nothing Then
				Dim xr As Xml.XmlNode = rx.SelectSingleNode("descendant::I[starts-with(@A,'" & RL & Index & "')]")
				If Not xr Is Nothing Then
					If Not LXR.Contains(rx) Then
						LXR.Add(rx)
					End If
					Dim x As Xml.XmlElement = xr
					Dim Lx As String = Right(x.GetAttribute("A"), 2)
					Dim RY As String
					' Here the partner type comes from the hand prefix, not from the attribute
					' text.
					If RL = "G" Then
						RY = "Robot"
					Else
						RY = "Liftout"
					End If
					Dim node = basXML.gDoc.SelectSingleNode("Machine/" & RY & "[@Number='" & Lx & "']")
					If Not node Is Nothing Then
						Dim xr2 As Xml.XmlElement = node
						If Not LXR.Contains(xr2) Then
							LXR.Add(xr2)
							SearchRobotLiftout_ForFlagConfig(xr2, LXR)
						End If
					End If
				End If
			End If
		Next
	End Sub
	Friend Function Desc() As String	'returns D attribute
		' A flag without a description element gives an empty string.
		If Element Is Nothing Then Return ""
		Return Element.GetAttribute("D")
	End Function
	Friend Sub New(ByVal xr As Xml.XmlElement, ByVal ii As String)
		Element = Nothing
		Index = ii
		Parent = xr
		'Parent=Robot/Liftout
		'Element=Flags/D[@x='x']
		Dim Source As Xml.XmlNode = Parent.SelectSingleNode("Descriptions/Flags/D[@X='" & Index & "']")
		If Not Source Is Nothing Then
			Element = Source
		End If
	End Sub
End Class
