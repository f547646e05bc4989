Module modErrorReporting

    Public sErrorLogFile As String = My.Application.Info.DirectoryPath & "\ErrorLog.txt"

    ''' <summary>
    ''' Appends a timestamped block to ErrorLog.txt in the executable folder. On any failure it
    ''' returns False and only prints to debug output, so logging never throws to the caller.
    ''' Only two messages are ignored, matched by exact case-sensitive text; they return False
    ''' unlogged.
    ''' </summary>
    Public Function WriteToErrorLog(ByVal MyFormName As String, ByVal MyRoutine As String, ByVal sText As String, ByVal LineNumber As Integer) As Boolean
        'this writes to a log file on the hard drive...
        Dim b As Boolean = False
        Try

            If sText = "Cannot compare to a non-existent row." Then
                Return b
            End If

            If sText = "Error: Object reference not set to an instance of an object" Then
                Return b
            End If

            Dim sMsg As String = ""
            sMsg = sMsg & "Error Logged on " & Format(Now, "yyyy/MM/dd HH:mm:ss") & vbCrLf
            sMsg = sMsg & "From FORM:" & vbTab & MyFormName & vbCrLf
            sMsg = sMsg & "Routine: " & vbTab & MyRoutine & vbCrLf
            sMsg = sMsg & "Line Number: " & vbTab & LineNumber & vbCrLf
            sMsg = sMsg & "Error: " & vbTab & sText & vbCrLf
            sMsg = sMsg & "===============================================================" & vbCrLf
            sMsg = sMsg & " " & vbCrLf
            Dim oFile As New System.IO.FileInfo(sErrorLogFile)
            Dim oWrite As System.IO.StreamWriter
            ' The log is appended to when present, so earlier entries are kept.
            If oFile.Exists() Then
                oWrite = System.IO.File.AppendText(sErrorLogFile)
            Else
                oWrite = System.IO.File.CreateText(sErrorLogFile)
            End If
            oWrite.Write(sMsg & vbCrLf)
            'close our streams...
            oWrite.Flush()
            oWrite.Close()
            oWrite = Nothing
            b = True
        Catch ex As Exception
            Debug.Print(ex.Message)
            b = False
        End Try
        Return b
    End Function

End Module
