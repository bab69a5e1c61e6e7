' Turns the schema declaration behind a validated XML element into a tree of XSDNode objects, with
' their attributes, occurrence limits and simple-type facets. ReadElementSchema starts from an
' element's schema info. ReadXMLSchemaElement makes one node and either reads an inline complex
' type or looks up its named type among the global items of gSchema, which must be set first.
' Complex types pass child elements through their sequences back into ReadXMLSchemaElement, so the
' tree grows recursively. Attributes whose type names start with st also pick up enumeration,
' pattern and range facets.
Imports System.Xml.Schema

Module basSchema
    Public gSchema As XmlSchema

    Public Function ReadElementSchema(ByVal i As IXmlSchemaInfo) As XSDNode
        Dim xn As XSDNode = Nothing
        ' Elements with no schema declaration yield Nothing.
        If i.SchemaElement IsNot Nothing Then xn = ReadXMLSchemaElement(i.SchemaElement, Nothing)
        ReadElementSchema = xn
    End Function
    Private Function ReadXMLSchemaElement(ByVal element As XmlSchemaElement, ByVal pn As XSDNode) As XSDNode
        Dim xn As New XSDNode
        If pn IsNot Nothing Then
            ' Linking the parent first lets the ancestor check in ReadXMLSchemaDefinition walk up
            ' from this node.
            pn.Children.Add(xn)
            xn.Parent = pn
        End If
        If element.Name IsNot Nothing Then xn.Name = element.Name
        ' An unbounded maxOccurs is reported as the largest Decimal, which overflows Int32 here,
        ' so the catch records Int32.MaxValue instead.
        Try
            xn.Max = Convert.ToInt32(element.MaxOccurs)
        Catch ex As Exception
            xn.Max = Int32.MaxValue
        End Try
        xn.Min = Convert.ToInt32(element.MinOccurs)
        If Not element.SchemaTypeName.IsEmpty Then xn.Type = element.SchemaTypeName.Name
        ' A named type is resolved against gSchema and an inline complex type is read directly,
        ' while an inline simple type adds nothing to the node.
        If element.SchemaType Is Nothing Then
            ReadXMLSchemaDefinition(xn.Type, xn)
        Else
            If TypeOf element.SchemaType Is XmlSchemaComplexType Then
                ReadXMLSchemaComplexType(CType(element.SchemaType, XmlSchemaComplexType), xn)
            Else
            End If
        End If
        Return xn
    End Function
    ''' <summary>
    ''' Every global item whose name equals Type is read into pn, whatever its kind, so a name
    ''' shared by several kinds adds all of them, unless an ancestor of pn already has that type.
    ''' Simple types and annotations are matched but not read.
    ''' </summary>
    Private Sub ReadXMLSchemaDefinition(ByVal Type As String, pn As XSDNode)
        Dim o As Object
        Dim anc As XSDNode = pn.Parent
        ' An element whose type already appears above it is still added but left empty, which
        ' stops a recursive type from expanding without end.
        Do While anc IsNot Nothing
            If Type <> "" AndAlso anc.Type = Type Then Exit Sub
            anc = anc.Parent
        Loop
        For Each o In gSchema.Items
            If TypeOf o Is XmlSchemaAttribute Then
                Dim a As XmlSchemaAttribute
                a = CType(o, XmlSchemaAttribute)
                If a.Name = Type Then ReadXMLSchemaAttribute(a, pn)
            ElseIf TypeOf o Is XmlSchemaComplexType Then
                Dim ct As XmlSchemaComplexType
                ct = CType(o, XmlSchemaComplexType)
                If ct.Name = Type Then ReadXMLSchemaComplexType(ct, pn)
            ElseIf TypeOf o Is XmlSchemaSimpleType Then
                Dim st As XmlSchemaSimpleType
                st = CType(o, XmlSchemaSimpleType)
            ElseIf TypeOf o Is XmlSchemaElement Then
                Dim e As XmlSchemaElement
                e = CType(o, XmlSchemaElement)
                If e.Name = Type Then ReadXMLSchemaElement(e, pn)
            ElseIf TypeOf o Is XmlSchemaAnnotation Then
                Dim a As XmlSchemaAnnotation
                a = CType(o, XmlSchemaAnnotation)
            ElseIf TypeOf o Is XmlSchemaAttributeGroup Then
                Dim ag As XmlSchemaAttributeGroup
                ag = CType(o, XmlSchemaAttributeGroup)
                If ag.Name = Type Then ReadXMLSchemaAttributeGroup(ag, pn)
            ElseIf TypeOf o Is XmlSchemaNotation Then
                Dim n As XmlSchemaNotation
                n = CType(o, XmlSchemaNotation)
                If n.Name = Type Then ReadXMLSchemaNotation(n, pn)
            ElseIf TypeOf o Is XmlSchemaGroup Then
                Dim g As XmlSchemaGroup
                g = CType(o, XmlSchemaGroup)
                If g.Name = Type Then ReadXMLSchemaGroup(g, pn)
            End If
        Next
    End Sub
    Private Sub ReadXMLSchemaAttribute(ByVal attribute As XmlSchemaAttribute, pn As XSDNode)
        Dim at As New XSDnodeAttribute
        If attribute.Name IsNot Nothing Then
            ' Only attributes with both a name and a named type are recorded, and the first one
            ' seen for a name wins.
            If Not attribute.SchemaTypeName.IsEmpty Then
                If Not pn.Attributes.ContainsKey(attribute.Name) Then
                    pn.Attributes.Add(attribute.Name, at)
                    at.Name = attribute.Name
                    If attribute.DefaultValue IsNot Nothing Then at.DefaultValue = attribute.DefaultValue
                    ' A fixed value overrides a default because it is assigned second; OptionalUse
                    ' stays False when use is left unspecified.
                    If attribute.FixedValue IsNot Nothing Then at.DefaultValue = attribute.FixedValue
                    If attribute.Use = XmlSchemaUse.Optional Then at.OptionalUse = True
                    at.Type = attribute.SchemaTypeName.Name
                    If Left(at.Type, 2) = "st" Then  ' this is my convention of denoting simple type as attribute
                        Dim o As Object
                        For Each o In gSchema.Items
                            If TypeOf o Is XmlSchemaSimpleType Then
                                Dim s As XmlSchemaSimpleType
                                s = CType(o, XmlSchemaSimpleType)
                                If s.Name = at.Type Then ReadXMLSchemaSimpleType(s, at)
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub ReadXMLSchemaComplexType(ByVal complexType As XmlSchemaComplexType, pn As XSDNode)
        Dim o As Object
        ' Child elements are read only when there is no simple or complex content derivation;
        ' attributes are read in either case, but attribute group references are ignored.
        If complexType.ContentModel Is Nothing Then
            If complexType.Particle IsNot Nothing Then
                ReadXMLSchemaParticle(complexType.Particle, pn)
            End If
        End If
        For Each o In complexType.Attributes
            If TypeOf o Is XmlSchemaAttribute Then ReadXMLSchemaAttribute(CType(o, XmlSchemaAttribute), pn)
        Next
    End Sub
    Private Sub ReadXMLSchemaSimpleType(ByVal simpleType As XmlSchemaSimpleType, ByVal a As XSDnodeAttribute)
        If TypeOf simpleType.Content Is XmlSchemaSimpleTypeRestriction Then
            Dim r As XmlSchemaSimpleTypeRestriction = CType(simpleType.Content, XmlSchemaSimpleTypeRestriction)
            Dim f As XmlSchemaFacet
            ' Enumeration values accumulate, a later pattern replaces an earlier one, and
            ' inclusive bounds are converted with CInt, so they must be numeric.
            For Each f In r.Facets
                If TypeOf f Is XmlSchemaEnumerationFacet Then
                    a.Enumeration.Add(f.Value)
                ElseIf TypeOf f Is XmlSchemaPatternFacet Then
                    a.Pattern = f.Value
                ElseIf TypeOf f Is XmlSchemaMinInclusiveFacet Then
                    a.Min = CInt(f.Value)
                ElseIf TypeOf f Is XmlSchemaMaxInclusiveFacet Then
                    a.Max = CInt(f.Value)
                End If
            Next
        ElseIf TypeOf simpleType.Content Is XmlSchemaSimpleTypeList Then
        End If
    End Sub
    Private Sub ReadXMLSchemaParticle(ByVal particle As XmlSchemaParticle, pn As XSDNode)
        ' Only elements and sequences are followed; a nested sequence adds its elements directly
        ' to pn, and choice, all and any particles add nothing.
        If TypeOf particle Is XmlSchemaElement Then
            ReadXMLSchemaElement(DirectCast(particle, XmlSchemaElement), pn)
        ElseIf TypeOf particle Is XmlSchemaSequence Then
            Dim xp As XmlSchemaParticle
            For Each xp In DirectCast(particle, XmlSchemaSequence).Items
                ReadXMLSchemaParticle(xp, pn)
            Next
        End If
    End Sub
    Private Sub ReadXMLSchemaAnnotation(ByVal annotation As XmlSchemaAnnotation, pn As XSDNode)
        Debugger.Break()
    End Sub
    Private Sub ReadXMLSchemaAttributeGroup(ByVal attributeGroup As XmlSchemaAttributeGroup, pn As XSDNode)
        Debugger.Break()
    End Sub
    Private Sub ReadXMLSchemaGroup(ByVal group As XmlSchemaGroup, pn As XSDNode)
        Debugger.Break()
    End Sub
    Private Sub ReadXMLSchemaNotation(ByVal notation As XmlSchemaNotation, pn As XSDNode)
        Debugger.Break()
    End Sub
End Module

Public Class XSDNode
    Public Name As String = ""
    Public Type As String = ""
    ''' <summary>
    ''' Both limits start at 1, the XSD default for minOccurs and maxOccurs.
    ''' </summary>
    Public Min As Integer = 1
    Public Max As Integer = 1
    Public Parent As XSDNode = Nothing
    Public Children As New List(Of XSDNode)
    ''' <summary>
    ''' Children keep the order in which they were read, and Attributes are keyed by attribute name.
    ''' </summary>
    Public Attributes As New Dictionary(Of String, XSDnodeAttribute)
End Class
Public Class XSDnodeAttribute
    Public Name As String = ""
    Public Type As String = ""
    Public Min As Integer
    Public Max As Integer
    Public DefaultValue As String = ""
    Public Enumeration As New List(Of String)
    Public Pattern As String = ""
    Public OptionalUse As Boolean
    ''' <summary>
    ''' Gives one zero per digit of Max, so Max 250 gives 000 and Max 0 gives 0.
    ''' </summary>
    Public ReadOnly Property FormatString As String
        Get
            Return StrDup(Max.ToString.Length, "0")
        End Get
    End Property
End Class
