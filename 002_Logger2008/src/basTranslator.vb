Imports dao

Module basTranslator

    Private mRCS As Recordset    ' Dao
    Private mDB As Database      ' Dao
    Private mPath As String

    Public CurrentLanguage As String = "English"
    Private google As String = "https://www.googleapis.com/language/translate/v2"
    Private key As String = "?key=YOUR_API_KEY"
        Private useGoogle As Boolean = False
        Private TriedOnce As Boolean = False


    Public ReadOnly Property GetPath() As String
        Get
            Return mPath
        End Get
    End Property

    ''' <summary>
    ''' Needs Initialize to have opened mDB. Returns every language except the "Original" row.
    ''' </summary>
    Public Function GetLanguages() As List(Of String)
        Dim myList As New List(Of String)
        Dim rs As Recordset = mDB.OpenRecordset("Languages", _
                                                RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            If CStr(rs.Fields("Language").Value) <> "Original" Then _
                     myList.Add(CStr(rs.Fields("Language").Value))
            rs.MoveNext()
        Loop
        rs.Close()
        Return myList
    End Function

    ''' <summary>
    ''' Needs Initialize to have opened mDB. Gives Translations a column for each language of the
    ''' Languages table that has none yet, so gTR can read and fill it.
    ''' </summary>
    Public Sub AddTranslations()
        Dim td As TableDef = mDB.TableDefs("Translations")
        For Each Language As String In GetLanguages()
            Dim f As Field = Nothing
            ' Fields() throws when the field is missing.
            Try : f = td.Fields(Language) : Catch ex As Exception : End Try
            If f Is Nothing Then td.Fields.Append(td.CreateField(Language, DataTypeEnum.dbText))
        Next
    End Sub


        ' ''' <summary>
        ' ''' Translate string Phrase from Original language to current language
        ' ''' </summary>
        ' ''' <param name="Phrase">Phrase to be translated</param>
        ' ''' <returns>translated Phrase, or the original Phrase 
        ' ''' in case original language is equal to target language;
        ' ''' if target language is not available on database the translated Phrase
        ' ''' shall be returned in English language</returns>
        ' ''' <remarks>
        ' ''' If Phrase do no exist on DB then create the new record and set
        ' ''' the Phrase as its translation in the database
        ' ''' </remarks>
        Public Function gTR(ByVal Phrase As String) As String
            Try
                ' A null phrase gives an empty string. The rest are trimmed, so lookups and stored
                ' keys never have outer whitespace.
                If Phrase Is Nothing Then Return ""
                ' Trim the non printable characters in start and end
                ' treat string with capacity for handling negative numbers values.
                Phrase = Phrase.Trim
                If Phrase.Length > 0 Then
                    ' add the quotes to start and end of criteria
                    Dim c As String = Chr(34)

                    ' check if the phrase is on database
                    mRCS.FindFirst("Original=" & c & Replace(Phrase, c, c & c) & c)
                    ' change the Phrase but still not translated
                    Phrase = Replace(Phrase, c, "'")

                    mRCS.FindFirst("Original=" & c & Phrase & c)
                    ' An unknown phrase is stored with Original and English both set to it and is
                    ' returned unchanged.
                    If mRCS.NoMatch Then
                        ' Add this new Phrase 
                        mRCS.AddNew()
                        ' set the translated string in Current Language
                        mRCS.Fields("Original").Value = Phrase
                        mRCS.Fields("English").Value = Phrase
                        mRCS.Update(UpdateTypeEnum.dbUpdateRegular)

                    Else                   ' is inside, get the translation
                        ' A Null translation for the current language returns the phrase
                        ' untranslated.
                        If mRCS.Fields(CurrentLanguage).Value IsNot DBNull.Value Then
                            Phrase = mRCS.Fields(CurrentLanguage).Value.ToString
                        End If
                    End If
                End If
                Return Phrase
            Catch ex As Exception
                ' Any error returns the phrase as it stood at that moment, possibly trimmed and
                ' with its quotes replaced.
                Return Phrase
            End Try
        End Function


        ''' <summary>
        ''' Opens the translation database and a dynaset on Translations, which gTR needs.
        ''' </summary>
        Public Sub Initialize()
        Dim PathToFile As String = gAppPath & "\Dralalia Software Translations.mdb"
        ' when running from Visual Studio Development Mode uses this path
        If gAppPath.ToLower.StartsWith("C:\VS2010 Logger2008".ToLower) _
            Then PathToFile = "C:\Translation Files\Dralalia Software Translations.mdb"

        If fso.FileExists(PathToFile) Then
            mPath = PathToFile
            Dim engine As New DBEngine
            ' False as the second argument opens the database in shared mode, not exclusive.
            mDB = engine.OpenDatabase(PathToFile, False, gExec)
            mRCS = mDB.OpenRecordset("Translations", RecordsetTypeEnum.dbOpenDynaset)
            ' all documents in the form must have a valid translation
            ' set in the dictionary before returning to user 
            ' subroutine InsureFileData in DocumentsDictionary.vb file
        Else
            ' After the message, End stops the application at once, without the usual form closing
            ' events.
            MsgBox("File not found" & vbNewLine & PathToFile, MsgBoxStyle.Critical)
            End
        End If
    End Sub


End Module
