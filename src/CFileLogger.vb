''' <summary>
''' Writes text lines to one log file at a time through a StreamWriter layered on a FileStream.
''' OpenLogFile must succeed before AppendNewLine writes anything, and CloseLogFile flushes and
''' closes both. Each method catches exceptions and returns False instead of throwing.
''' </summary>
Public Class CFileLogger
    Dim sw As IO.StreamWriter = Nothing
    Dim fs As IO.FileStream = Nothing
    Public Function OpenLogFile(ByRef FileName As String) As Boolean
        Dim Ret As Boolean = False
        Try
            ' A log still open is closed first. FileMode.Create empties an existing file instead
            ' of appending to it.
            CloseLogFile()
            fs = New IO.FileStream(FileName, IO.FileMode.Create)
            sw = New IO.StreamWriter(fs)
            Ret = True
        Catch ex As Exception

            Ret = False
        End Try
        Return Ret
    End Function
    Public Function AppendNewLine(ByRef txt As String) As Boolean
        Dim Ret As Boolean = False
        Try
            If sw Is Nothing Then
                Return Ret
            End If
            ' Output sits in the writer's buffer and may not reach disk until CloseLogFile flushes
            ' it.
            sw.WriteLine(txt)
            Ret = True
        Catch ex As Exception
            Ret = False
        End Try
        Return Ret
    End Function

    Public Function CloseLogFile() As Boolean
        Dim Ret As Boolean = False
        Try
            If sw Is Nothing Then
                Return Ret
            End If
            sw.Flush()
            sw.Close()
            ' The fields still hold the closed objects afterwards, so a later append or close
            ' throws inside its Try and returns False.
            fs.Close()
            Ret = True
        Catch ex As Exception
            Ret = False
        End Try
        Return Ret
    End Function
End Class
