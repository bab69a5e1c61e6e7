''' <summary>
''' Records each control's and menu item's current text in its Tag, so that text can later be
''' replaced by its translation. PopulateTranslationTags walks a form's control tree and any given
''' tool strips, menu strips and drop-down buttons. It writes Text into Tag and returns the objects
''' it visited. TagTranslator then sets each object's Text from gTR of its Tag, so the tags must be
''' filled before translating. All members work late-bound on Object, and several skip failing items
''' through On Error Resume Next.
''' </summary>
Module basNonStrict

    Public Sub TagTranslator(ByVal cc As List(Of Object))
        ' An item with no Tag or no Text property raises an error and stays untranslated, and the
        ' loop carries on with the next item.
        On Error Resume Next
        Dim c As Object
        For Each c In cc
            c.Text = gTR(c.Tag.ToString)
        Next
    End Sub
    Public Sub TagTranslator(ByVal cc As Collection)
        On Error Resume Next
        Dim c As Object
        For Each c In cc
            c.Text = gTR(c.Tag.ToString)
        Next
    End Sub
    Public Sub PopulateTag(ByVal cc As Collection)
        On Error Resume Next
        Dim c As Object
        For Each c In cc
            c.tag = c.text
        Next
    End Sub
    Public Function PopulateTranslationTags(ByVal f As Form, _
                                            Optional ByVal TS As List(Of ToolStrip) = Nothing, _
                                            Optional ByVal MS As List(Of MenuStrip) = Nothing, _
                                            Optional ByVal TD As List(Of ToolStripDropDownButton) = Nothing) As List(Of Object)
        ' Errors are skipped only when gExec is true; otherwise they propagate to the caller.
        If gExec Then On Error Resume Next
        Dim Tags As New List(Of Object)
        Dim c As Object
        Dim cx As Control
        Dim s As ToolStrip
        Dim m As MenuStrip
        Dim t As ToolStripDropDownButton
        Tags.add(f)
        For Each cx In f.Controls
            ' A top-level control is listed only if it has text, but its children are walked and
            ' listed whatever their text.
            If cx.Text.Length > 0 Then Tags.Add(cx)
            AddChildControls(cx, Tags)
        Next
        If TS IsNot Nothing Then
            For Each s In TS
                For Each c In s.Items
                    If c.Text.Length > 0 Then Tags.Add(c)
                Next
            Next
        End If
        If MS IsNot Nothing Then
            For Each m In MS
                For Each c In m.Items
                    ' Separators are left out by type name; every other item is listed even when
                    ' its text is empty, and its drop-down items are walked recursively.
                    If c.GetType.Name <> "ToolStripSeparator" Then
                        Tags.Add(c)
                        AddChildMenus(c, Tags)
                    End If
                Next
            Next
        End If
        If TD IsNot Nothing Then
            For Each t In TD
                For Each c In t.DropDownItems
                    If c.GetType.Name <> "ToolStripSeparator" Then
                        Tags.Add(c)
                        AddChildMenus(c, Tags)
                    End If
                Next
            Next
        End If
        For Each c In Tags
            c.tag = c.text
        Next
        PopulateTranslationTags = Tags
    End Function
    Public Sub AddChildMenus(ByVal p As ToolStripMenuItem, ByRef cc As List(Of Object))
        Dim s As Object
        For Each s In p.DropDownItems
            If s.GetType.Name <> "ToolStripSeparator" Then
                cc.Add(s)
                s.Tag = s.Text
                AddChildMenus(s, cc)
            End If
        Next
    End Sub
    Public Sub AddChildControls(ByVal p As Control, ByRef cc As List(Of Object))
        Dim s As Control
        For Each s In p.Controls
            cc.Add(s)
            s.Tag = s.Text
            AddChildControls(s, cc)
        Next
    End Sub

End Module
