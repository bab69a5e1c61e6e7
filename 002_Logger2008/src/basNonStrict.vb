' Builds and drives a translation list for a form's user interface: PopulateTranslationTags
' gathers the form, its controls, and the toolstrip, menu, drop-down and context-menu items into
' one list, and copies each item's current Text into its Tag. TagTranslator later rewrites each
' Text from gTR of that stored Tag, and TagEnabler switches Enabled across the same list. The tags
' must be filled before translating, because the Tag is the source text for every translation.
' Items are held as Object and accessed late-bound, so Text, Tag and Enabled are resolved at run
' time.
Imports Microsoft.VisualBasic

Module basNonStrict


    ''' <summary>
    ''' Walks a menu item's drop-down tree depth first, adding every non-separator item to cc and
    ''' tagging it with its Text before recursing into its own children.
    ''' </summary>
    Public Sub AddChildMenus(ByVal p As ToolStripMenuItem, ByRef cc As List(Of Object)) '(Form1.MainMenu.Items("mnuView") as ToolstripMenuItems)

        Dim c As Object
        For Each c In p.DropDownItems
            ' Separators are matched by type name and skipped along with anything beneath them.
            If Not (c.GetType.Name = "ToolStripSeparator") Then
                cc.Add(c)
                c.Tag = c.Text
                AddChildMenus(c, cc)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Re-snapshots Text into Tag for an existing list, for example after texts were changed in
    ''' code.
    ''' </summary>
    Public Sub PopulateTagsWithObjectText(ByVal cc As List(Of Object))
        Dim a As Object
        For Each a In cc
            a.tag = a.text
        Next
    End Sub

    Public Sub TagEnabler(ByVal cc As List(Of Object), ByVal Enable As Boolean)
        ' Errors are ignored per item, so one item that rejects Enabled does not stop the rest.
        On Error Resume Next

        Dim a As Object
        For Each a In cc
            a.Enabled = Enable
        Next
    End Sub

    ''' <summary>
    ''' Translating always starts from the Tag rather than the current Text, so running it
    ''' repeatedly does not translate already translated text.
    ''' </summary>
    Public Sub TagTranslator(ByVal cc As List(Of Object))
        On Error Resume Next
        Dim tag As String
        Dim a As Object
        For Each a In cc
            tag = a.tag.tostring
            a.text = gTR(tag)
        Next
    End Sub

    ''' <summary>
    ''' The optional lists let a caller add strips that are not reached through the form's Controls
    ''' collection; any list passed as Nothing is skipped.
    ''' </summary>
    Public Function PopulateTranslationTags(ByVal f As Form, Optional ByVal TS As List(Of ToolStrip) = Nothing, Optional ByVal MS As List(Of MenuStrip) = Nothing, _
                                            Optional ByVal TD As List(Of ToolStripDropDownButton) = Nothing, Optional ByVal CS As List(Of ContextMenuStrip) = Nothing) As List(Of Object)

        ' Errors are swallowed only when gExec is set; otherwise they are raised.
        If gExec Then
            On Error Resume Next
        End If

        Dim cc As New List(Of Object)


        ' The form itself goes first, so its caption is translated too.
        cc.Add(f)

        Dim c As Object

        Dim ct As Control
        For Each ct In f.Controls
            ' Only top-level controls with non-empty text are listed, but each one is still passed
            ' to AddChildControls.
            If ct.Text.Length > 0 Then
                cc.Add(ct)
            End If
            AddChildControls(ct, cc)
        Next


        Dim a As ToolStrip

        If Not TS Is Nothing Then
            For Each a In TS
                ' Toolstrip items are taken one level deep only, with no recursion into their
                ' children.
                For Each c In a.Items
                    If c.Text.Length > 0 Then cc.Add(c)
                Next
            Next

        End If


        Dim b As MenuStrip

        If Not MS Is Nothing Then
            For Each b In MS
                Dim d As Object
                For Each d In b.Items
                    If Not d.GetType.Name = "ToolStripSeparator" Then
                        cc.Add(d)
                        AddChildMenus(d, cc)
                    End If
                Next
            Next

        End If


        Dim e As ToolStripDropDownButton

        If Not TD Is Nothing Then
            For Each e In TD
                Dim d As Object
                For Each d In e.DropDownItems
                    If Not d.GetType.Name = "ToolStripSeparator" Then
                        cc.Add(d)
                        AddChildMenus(d, cc)
                    End If
                Next
            Next

        End If


        Dim g As ContextMenuStrip

        If Not CS Is Nothing Then
            For Each g In CS
                Dim d As Object
                For Each d In g.Items
                    If Not d.GetType.Name = "ToolStripSeparator" Then
                        cc.Add(d)
                        AddChildMenus(d, cc)
                    End If
                Next
            Next

        End If


        ' Final pass tags every gathered item with its Text, including the form and the toolstrip
        ' items, which the walks above did not tag.
        Dim fc As Object
        For Each fc In cc
            fc.tag = fc.text
        Next

        Return cc ' tag them on

    End Function


End Module
