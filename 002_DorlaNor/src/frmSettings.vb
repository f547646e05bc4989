' Shows a modal settings dialog that edits two shared program values: whether to create a PDF, and
' a file path on a remote PC. LoadTheForm copies the globals into the controls before ShowDialog
' blocks the caller. Save copies the controls back into the globals, persists them through
' SaveProgramSettings and closes. Cancel closes and leaves the globals unchanged.
Imports System.Windows.Forms
Public Class frmSettings
    Private msModuleName As String = "frmServiceSelection"

    Public Function LoadTheForm(ByVal CallingForm As Form) As Boolean
        Dim bRetVal As Boolean = False

        Try
            ' The controls must be filled before ShowDialog, because ShowDialog does not return
            ' until the form closes.
            Call LoadSettings()
            Me.ShowDialog(CallingForm)

        Catch excep As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", excep.Message, Erl)
        End Try

        Return bRetVal
    End Function

    Private Sub LoadSettings()
        Try
            rbCreatePDF.Checked = gbCreatePDF
            txtFileOnRemotePC.Text = gsZipFileOnRemotePC
        Catch excep As Exception
            WriteToErrorLog(msModuleName, "LoadSettings", excep.Message, Erl)
        End Try
    End Sub

    Private Sub rbSendPrintJobToRemotePC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSendPrintJobToRemotePC.CheckedChanged
        ' The remote path box can be edited only while the send-to-remote option is selected.
        txtFileOnRemotePC.Enabled = rbSendPrintJobToRemotePC.Checked
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            gbCreatePDF = rbCreatePDF.Checked
            gsZipFileOnRemotePC = txtFileOnRemotePC.Text
            ' The globals are updated first, so SaveProgramSettings stores the values just
            ' entered.
            SaveProgramSettings()
            Me.Close()
        Catch excep As Exception
            WriteToErrorLog(msModuleName, "cmdSave_Click", excep.Message, Erl)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


End Class
