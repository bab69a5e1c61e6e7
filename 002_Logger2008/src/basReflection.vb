Imports System.Reflection

Module basReflection

    Dim MyAss As Assembly
    Dim doc As New System.Text.StringBuilder

    ''' <summary>
    ''' Prints the assembly's non-generic type names, a count of generic types and each module's
    ''' methods to the debug output. Does nothing if the file does not exist.
    ''' </summary>
    Public Sub OpenExternalFile(ByVal path As String)
        If fso.FileExists(path) Then
            ' DANGER: the method LoadFile() locks the file.
            MyAss = Reflection.Assembly.LoadFile(path)
            Dim interno As Integer
            For Each myType As Type In MyAss.GetTypes
                If myType.IsGenericType Then
                    interno += 1
                Else
                    Debug.Print(myType.Name)
                End If
            Next 'myType
            Debug.Print("IsGenericTypes = " & interno & "of total " & _
            MyAss.GetTypes.Length & " types")

            interno = 0
            ' interno is reused here as the module counter.
            For Each module1 As [Module] In MyAss.GetModules
                interno = interno + 1
                Debug.Print("Module = " & interno)
                For Each field As MethodInfo In module1.GetMethods
                    Debug.Print(field.Name)
                Next
            Next

        End If
    End Sub


End Module
