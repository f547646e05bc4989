''' <summary>
''' Started by the printer with the PostScript job on standard input, or with /settings for the
''' settings dialog; it closes once its work is done.
''' </summary>
Public Class frmMain
    Private msModuleName As String = "frmMain"

    ''' <summary>
    ''' If the command line holds /settings, only the settings dialog runs and any job on standard
    ''' input is ignored; otherwise a job is handled only when ExtrapolatePrintJob returns True.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Settings are read before either branch, so the globals used below already hold their
            ' INI values.
            Call LoadProgramSettings()

            If My.Application.CommandLineArgs.Contains("/settings") Then

                frmSettings.LoadTheForm(Me)

            ElseIf ExtrapolatePrintJob() Then

                ' The PDF is kept only where the save dialog is answered; cancelling copies
                ' nothing, yet the cleanup below still runs.
                If gbCreatePDF Then
                    RunMyProccess(gsGhostScriptEXE, "-dBATCH -dNOPAUSE -sDEVICE=pdfwrite -sOutputFile=" & DoubleQuoteMyPath(gsPDFFile) & " " & DoubleQuoteMyPath(gsPostScriptFile), False, True)
                    Using dlgSave As New SaveFileDialog With {.Filter = "PDF File (*.pdf)|*.pdf", .DefaultExt = "pdf"}
                        If dlgSave.ShowDialog(Me) = DialogResult.OK Then
                            CopyMyFileUsingWindows(gsPDFFile, dlgSave.FileName)
                        End If
                    End Using
                Else
                    ZipMyFile(gsPostScriptFile, gsZipFile)
                    CopyMyFileUsingWindows(gsZipFile, gsZipFileOnRemotePC)
                End If

                ' Cleanup runs on both job branches; deleting a file that was never made still
                ' reports success.
                DeleteMyFile(gsPostScriptFile)
                DeleteMyFile(gsPDFFile)
                DeleteMyFile(gsZipFile)

            End If

        Catch excep As Exception
            WriteToErrorLog(msModuleName, "frmMain_Load", excep.Message, Erl)
        End Try

        ' Closing here ends the program on every path, including after the modal settings dialog
        ' returns or an error is logged.
        Me.Close()
    End Sub

End Class
