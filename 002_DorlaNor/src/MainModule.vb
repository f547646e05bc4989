Module MainModule
    Private msModuleName As String = "MainModule"

    ''' <summary>
    ''' Reads all of standard input into a .ps file in gsWorkFolder. Returns True only if every step
    ''' finished.
    ''' </summary>
    Public Function ExtrapolatePrintJob() As Boolean

        Dim bRetVal As Boolean = False

        Try
            'Create the file in the working folder
            Dim fsStreamToFile As System.IO.FileStream
            Dim strPathToFile As String

            Dim CurrentFileTime As String
            CurrentFileTime = Format(Now(), "yyyyMMdd_HHmmss")
            ' gsWorkFolder must end with a separator, since it is concatenated directly. Two jobs
            ' from the same user in the same second get the same name.
            strPathToFile = gsWorkFolder + Environment.UserName + "_" + CurrentFileTime

            ' Kept unquoted for the file calls; the GhostScript command line quotes them.
            gsPostScriptFile = strPathToFile + ".ps"
            gsPDFFile = strPathToFile + ".pdf"
            gsZipFile = strPathToFile + ".zip"

            ' FileMode.Create truncates an existing file of that name.
            fsStreamToFile = New System.IO.FileStream(gsPostScriptFile, IO.FileMode.Create)

            'Process data from the printer
            Dim srStreamReader As System.IO.StreamReader
            Dim swStreamWriter As System.IO.StreamWriter

            ' ReadToEnd below holds the whole job in memory as one string, so memory use grows
            ' with job size. Latin-1 (28591) maps each byte to one character and back, so the job's
            ' bytes are written unchanged.
            swStreamWriter = New System.IO.StreamWriter(fsStreamToFile, System.Text.Encoding.GetEncoding(28591))

            'Create reader to read in the print data from the printer
            srStreamReader = New System.IO.StreamReader(System.Console.OpenStandardInput(), System.Text.Encoding.GetEncoding(28591), False)

            'Dump our stream to file
            swStreamWriter.Write(srStreamReader.ReadToEnd())

            'Flush the data bound for the file from the buffer to disk.
            swStreamWriter.Flush()

        
            'Close our readers, writers, and file passed to us by the printer
            swStreamWriter.Close()
            ' Closing the writer also closes fsStreamToFile. The later Dispose calls repeat that.
            swStreamWriter.Dispose()
            srStreamReader.Close()
            srStreamReader.Dispose()
            fsStreamToFile.Dispose()
            fsStreamToFile = Nothing

            bRetVal = True

        Catch excep As Exception
            WriteToErrorLog(msModuleName, "Main", excep.Message, Erl)

        End Try

        Return bRetVal
    End Function

    ''' <summary>
    ''' Returns True once the process has started, whatever its exit code.
    ''' </summary>
    Public Function RunMyProccess(ByVal sPath As String, Optional ByVal sArguments As String = "", Optional bShowWindows As Boolean = True, Optional ByVal bWait As Boolean = False, Optional ByVal sWorkingDir As String = "", Optional ByVal ShellExecute As Boolean = False) As Boolean
        Dim bRetVal As Boolean = False
        Dim MP As Process
        Dim PI As ProcessStartInfo
        Try
            PI = New ProcessStartInfo
            PI.FileName = sPath
            PI.UseShellExecute = ShellExecute
            PI.WorkingDirectory = sWorkingDir
            If sArguments <> "" Then
                PI.Arguments = sArguments
            End If
            If bShowWindows Then
                PI.WindowStyle = ProcessWindowStyle.Normal
            Else
                PI.WindowStyle = ProcessWindowStyle.Hidden
            End If

            MP = Diagnostics.Process.Start(PI)
            If bWait Then
                ' The wait is capped at 60000 ms (60 s). A slower process keeps running.
                MP.WaitForExit(60000)
            End If
            ' The exit code is read only once the process has exited.
            bRetVal = True
            If MP.HasExited Then
                Dim iExitCode As Integer = MP.ExitCode
                Dim sText As String = iExitCode.ToString
                System.Diagnostics.Debug.Print(sText)
            End If
            MP.Dispose()
        Catch excep As Exception
            WriteToErrorLog(msModuleName, "RunMyProccess", excep.Message, Erl)
        End Try
        Return bRetVal
    End Function

    Public Sub Wait(ByVal WaitInSeconds As Integer)
        Dim sw As New System.Diagnostics.Stopwatch
        sw.Start()
        ' 5 seconds gives 5000 ms. Zero or a negative value returns at once, and very large values
        ' overflow the multiplication.
        While sw.ElapsedMilliseconds < (WaitInSeconds * 1000)
            My.Application.DoEvents()
        End While
        sw.Stop()
    End Sub

    ''' <summary>
    ''' A missing file counts as success. False means the delete threw and the error was logged.
    ''' </summary>
    Public Function DeleteMyFile(ByVal sTarget As String) As Boolean
        Dim bRetVal As Boolean = False
        Try
            If System.IO.File.Exists(sTarget) Then
                System.IO.File.Delete(sTarget)
                bRetVal = True
            Else
                bRetVal = True
            End If
        Catch excep As Exception
            WriteToErrorLog(msModuleName, "DeleteMyFile", excep.Message, Erl)
        End Try
        Return bRetVal
    End Function

End Module
