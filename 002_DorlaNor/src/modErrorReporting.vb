''' <summary>
''' Appends a timestamped error record to ErrorLog.txt in the application's folder, and serves as
''' the shared error sink for the Catch blocks of the other modules. WriteToErrorLog builds one
''' block holding the date and time, the form or module name, the routine, the line number and the
''' message, followed by a row of equals signs and blank lines. It then appends that block, creating
''' the file if it does not exist. If writing fails, the message goes only to the debug output and
''' the function returns False, so the failure is not raised back into the caller's Catch.
''' </summary>
Module modErrorReporting


    Public sErrorLogFile As String = My.Application.Info.DirectoryPath + "\ErrorLog.txt"


    Public Function WriteToErrorLog(ByVal MyFormName As String, ByVal MyRoutine As String, ByVal sText As String, ByVal LineNumber As Integer) As Boolean
        Dim bRetVal As Boolean = False

        Try

            Dim sErrMsg As String = ""
            sErrMsg = sErrMsg + "Error Logged on " + Format(Now(), "yyyy/MM/dd HH:mm:ss") + ControlChars.NewLine
            sErrMsg = sErrMsg + "From FORM:" + vbTab + MyFormName + ControlChars.NewLine
            sErrMsg = sErrMsg + "Routine: " + vbTab + MyRoutine + ControlChars.NewLine
            sErrMsg = sErrMsg + "Line Number: " + vbTab + CStr(LineNumber) + ControlChars.NewLine
            sErrMsg = sErrMsg + "Error: " + vbTab + sText + ControlChars.NewLine
            sErrMsg = sErrMsg + "===============================================================" + ControlChars.NewLine
            sErrMsg = sErrMsg + " " + ControlChars.NewLine

            Dim fiErrorLogFile As System.IO.FileInfo = New System.IO.FileInfo(sErrorLogFile)
            Dim swErrorLogFile As System.IO.StreamWriter

            If fiErrorLogFile.Exists Then
                swErrorLogFile = IO.File.AppendText(sErrorLogFile)
            Else
                swErrorLogFile = IO.File.CreateText(sErrorLogFile)
            End If
            swErrorLogFile.Write(sErrMsg + ControlChars.NewLine)
            swErrorLogFile.Flush()
            swErrorLogFile.Close()
            swErrorLogFile = Nothing
            bRetVal = True


        Catch excep As Exception
            System.Diagnostics.Debug.Print(excep.Message)
            bRetVal = False
        End Try

        Return bRetVal
    End Function

End Module
