''' <summary>
''' Converts between text and bytes for a shared DaltaNor.Logger, using the single-byte Windows-1252
''' code page. Outgoing text gets a null character appended if it lacks one before it is encoded and
''' sent. Incoming bytes are decoded and usually lose one trailing null. The logger field is Shared,
''' so every LoggerDevice instance goes through the same logger object, while each instance builds
''' its own encoding.
''' </summary>
Public Class LoggerDevice
    Private Shared mc As New DaltaNor.Logger
    Private enc As System.Text.Encoding

    Public Sub New()
        ' Code page 1252 maps each character to one byte, so the null terminator appended in
        ' sendFile becomes a single zero byte.
        enc = System.Text.Encoding.GetEncoding(1252)
    End Sub

    Public Function lookForLogger() As Boolean
        Return mc.lookForLogger
    End Function

    Public Function sendFile(ByVal I2Caddress As Byte, ByVal file As String) As Boolean
        Dim data() As Byte = Nothing
        ' Ensures the text ends with a null without doubling an existing one: "abc" is sent as
        ' four bytes ending in zero, and "abc" plus a null is sent as it is.
        If Microsoft.VisualBasic.Right(file, 1) = vbNullChar Then

        Else
            file = file & vbNullChar
        End If
        data = enc.GetBytes(file)
        Return mc.sendFile(I2Caddress, data, True, True)
    End Function

    Public Function getString(Optional ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI = DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI.NULLO) As String
        Return enc.GetString(mc.getFile(lastPacketType))
    End Function

    Public Function getArray(ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI) As Byte()
        Return mc.getFile(lastPacketType)
    End Function

    Public Function getFile(Optional ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI = DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI.NULLO) As String
        Dim response As String = ""
        ' If reading or decoding fails, the assignment is skipped and the empty string is returned
        ' instead of an exception.
        On Error Resume Next
        response = enc.GetString(mc.getFile(lastPacketType))
        ' Only a single trailing null is removed: "OK" plus one null returns "OK", but "OK" plus
        ' two nulls is returned unchanged, with both nulls kept.
        If Microsoft.VisualBasic.Right(response, 2) <> vbNullChar & vbNullChar Then
            If Microsoft.VisualBasic.Right(response, 1) = vbNullChar Then
                response = Microsoft.VisualBasic.Left(response, Microsoft.VisualBasic.Len(response) - 1)
            End If
        End If
        Return response
    End Function

    Public Function getFileDefault() As String
        ' Unlike getFile, there is no error handling here, so failures reach the caller, and one
        ' trailing null is stripped whatever precedes it.
        Dim response As String = enc.GetString(mc.getFile())
        If Microsoft.VisualBasic.Right(response, 1) = vbNullChar Then
            response = Microsoft.VisualBasic.Left(response, Microsoft.VisualBasic.Len(response) - 1)
        End If
        Return response
    End Function

    Public Function waitForReadyToSend(ByVal Fast As Boolean) As Boolean
        Return mc.waitForReadyToSend(Fast)
    End Function

    Public Function GetReleaseID() As String
        Dim LoggerVersion As String = ""
        Try
            ' Any failure while reading the version is swallowed, so callers get "" rather than an
            ' exception.
            LoggerVersion = mc.getVersion()
        Catch ex As Exception

        End Try
        Return (LoggerVersion)
    End Function

    Public Function getFileNoWait(Optional ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI = DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI.NULLO) As String
        Dim result As String = ""
        Try
            Dim responso As String = enc.GetString(mc.getFileNoWait(lastPacketType))
            If Microsoft.VisualBasic.Right(responso, 1) = vbNullChar Then
                responso = Microsoft.VisualBasic.Left(responso, Microsoft.VisualBasic.Len(responso) - 1)
            End If
            result = responso
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

    Public Function getFileNoWaitAddr(ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI, ByRef Addr As Byte) As String
        Dim result As String = ""
        Try
            ' Same decoding and single-null stripping as getFileNoWait, but Addr is also forwarded
            ' by reference.
            Dim responso As String = enc.GetString(mc.getFileNoWait(lastPacketType, Addr))
            If Microsoft.VisualBasic.Right(responso, 1) = vbNullChar Then
                responso = Microsoft.VisualBasic.Left(responso, Microsoft.VisualBasic.Len(responso) - 1)
            End If
            result = responso
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

End Class
