' Runs a tray window on the server side that watches a settings INI on the Remote Desktop client's
' share and lets the user pick a printer and colour mode stored in it. On load it reads saved INI
' paths, looks for the client INI, starts a mapping helper if that INI is missing, and then starts
' the timer. Each tick rereads the server INI on a worker thread into the shared globals
' gsSelectedPrinter and gbColor, then copies them into the controls. The printer button and the
' colour option write the user's choices back to the same file.
Imports DorlaNor_Server.modINI
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Tray form. Closing by the user only hides it unless Exit was chosen; a one-second timer reloads
''' the server INI and refreshes the printer and colour controls.
''' </summary>
Public Class frmMain
    Private msModuleName As String = "frmMain"
    ''' <summary>
    ''' Set only by the Exit menu item; while it is False, a close by the user just hides the form.
    ''' </summary>
    Private mbOkToClose As Boolean = False
    Private mdLastRemoteConfigModifiedDate As Date

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            If mbOkToClose = True OrElse e.CloseReason <> CloseReason.UserClosing Then

                ' Disposing the icon removes it from the notification area at once, instead of
                ' leaving it there until the mouse passes over it.
                NotifyIcon1.Dispose()
                ' Starts the helper that undoes the client mapping; it is launched and not
                ' awaited.
                UnMapTSClient()

            Else

                ' Cancelling keeps the process alive; the tray icon's Show item or a double-click
                ' brings the form back. Logoff, shutdown and other closes not made by the user end
                ' it above.
                e.Cancel = True : Me.Visible = False : Exit Sub

            End If

            Exit Sub

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "frmMain_FormClosing", ex.Message, Erl())
        End Try

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Places the form in the bottom-right corner of the working area with a 20-pixel
            ' margin; for a working area 1920 wide and a form 300 wide, Left is 1600.
            Me.Left = My.Computer.Screen.WorkingArea.Width - Me.Width - 20
            Me.Top = My.Computer.Screen.WorkingArea.Height - Me.Height - 20

            Me.Text = My.Application.Info.AssemblyName & " v." & My.Application.Info.Version.ToString

            ' Must run before SetupConnection and the first tick, because it may replace both INI
            ' paths with values saved in the user's settings.
            Call LoadProgramSettings()

            SetStatus("Looking for DorlaNor Client...")

            SetupConnection()

            Timer1.Enabled = True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "frmMain_Load", ex.Message, Erl())
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set by Timer1_Tick while it pushes gbColor into the option buttons, so
    ''' rbColor_CheckedChanged does not write the value straight back to the INI.
    ''' </summary>
    Private mbIgnoreChangeToRbColor As Boolean = False

    Private Function SetupConnection() As Boolean
        Dim bSuccess As Boolean = False

        Try

            If File.Exists(gsDorlaNor_Client_INI_Path) Then

                SetStatus("Found DorlaNor Client.")

            Else

                ' The helper is started without waiting for it, so the recheck below may still
                ' miss the file; Timer1_Tick calls MapTSClient again on every tick where the
                ' server INI is absent.
                MapTSClient()

            End If

            Select Case File.Exists(gsDorlaNor_Client_INI_Path)
                Case True
                    SetStatus("Found DorlaNor Client.")

                Case Else
                    SetStatus("DorlaNor Client Not Found.")

            End Select

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetupConnection", ex.Message, Erl())
        End Try

        Return bSuccess
    End Function

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try

            ' Stopped for the whole tick because the DoEvents loop pumps messages, and a tick that
            ' fired inside that loop would start a second reader thread.
            Timer1.Enabled = False

            Select Case File.Exists(gsDorlaNor_Server_INI_Path)
                Case True

                    lblRemoteClient.Text = "Visible"
                    GroupBox1.Enabled = True

                    ' Reading on a worker thread keeps a slow share from freezing the window while
                    ' DoEvents pumps messages; the globals are copied into the controls only after
                    ' the thread has ended.
                    Dim NewThread As Thread = New Thread(AddressOf ReadRemoteConfig)
                    NewThread.Start()
                    Do While (NewThread.IsAlive)
                        My.Application.DoEvents()
                    Loop

                    lblPrinter.Text = gsSelectedPrinter

                    mbIgnoreChangeToRbColor = True
                    rbMono.Checked = Not gbColor
                    rbColor.Checked = gbColor

                    Me.Refresh()

                Case Else

                    MapTSClient()

                    GroupBox1.Enabled = False
                    lblRemoteClient.Text = "Not Visible"

            End Select

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "Timer1_Tick", ex.Message, Erl())
        Finally
            Timer1.Enabled = True
            ' Cleared in Finally so the flag is reset even if updating the controls throws.
            mbIgnoreChangeToRbColor = False
        End Try
    End Sub

    Private Sub ReadRemoteConfig()
        Try

            gsPrintersOnRemotePC = GetPrintersFromClient()

            ' The current selection is the default, so a missing key keeps the last value instead
            ' of clearing it.
            gsSelectedPrinter = ReadIni("Settings", "gsSelectedPrinter", gsSelectedPrinter, gsDorlaNor_Server_INI_Path)

            ' A missing key yields False; CBool parses the "True"/"False" text that
            ' rbColor_CheckedChanged writes, and an unparsable value throws into the catch,
            ' leaving gbColor unchanged.
            gbColor = CBool(ReadIni("Settings", "gbColor", CStr(False), gsDorlaNor_Server_INI_Path))

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadRemoteConfig", ex.Message, Erl())
        End Try
    End Sub

    Private Function GetPrintersFromClient() As String
        Dim sResponse As String = ""

        Try

            Dim sInstalledPrinters = modINI.ReadIni("Settings", "gsInstalledPrinters", "", gsDorlaNor_Server_INI_Path)

            If sInstalledPrinters <> "" Then
                sResponse = sInstalledPrinters.Replace("`", "☺").Replace("~", "☻")
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetPrintersFromClient", ex.Message, Erl())
        End Try

        Return sResponse
    End Function

    Private Sub cmdSelectPrinter_Click(sender As Object, e As EventArgs) Handles cmdSelectPrinter.Click
        Try

            ' Paused while the dialog is open so that a tick cannot overwrite lblPrinter or
            ' gsSelectedPrinter from the INI partway through the choice.
            Timer1.Enabled = False

            If frmPrinters.ShowTheForm(lblPrinter.Text, Me) = True Then

                ' The new name is read back from lblPrinter.Text, not from a return value.
                gsSelectedPrinter = lblPrinter.Text
                modINI.WriteIni("Settings", "gsSelectedPrinter", gsSelectedPrinter, gsDorlaNor_Server_INI_Path)

                Me.Refresh()

            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdSelectPrinter_Click", ex.Message, Erl())
        Finally
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub rbColor_CheckedChanged(sender As Object, e As EventArgs) Handles rbColor.CheckedChanged
        Try

            If mbIgnoreChangeToRbColor = True Then
                Exit Sub
            Else

            End If

            ' Re-enabling the timer in Finally restarts its interval, so the next reread comes one
            ' full interval after this write.
            Timer1.Enabled = False

            gbColor = rbColor.Checked
            modINI.WriteIni("Settings", "gbColor", CStr(gbColor), gsDorlaNor_Server_INI_Path)

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "rbColor_CheckedChanged", ex.Message, Erl())
        Finally
            Timer1.Enabled = True
        End Try

    End Sub

    Public Function SetStatus(sText As String, Optional cBackColor As Color = Nothing) As Boolean
        Dim bSuccess As Boolean = False

        Try

            ' When the Color argument is left out it equals Color.Empty, which matches Nothing
            ' here and selects the default button face.
            If cBackColor = Nothing Then
                cBackColor = SystemColors.ButtonFace
            Else
                'nothing else to do. use supplied color
            End If

            lblStatus.BackColor = cBackColor
            lblStatus.Text = sText
            Me.Refresh()

            bSuccess = True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl())
        End Try

        Return bSuccess

    End Function

    Private Sub ShowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowToolStripMenuItem.Click
        Me.Visible = True
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        ' The flag is set before Close so that FormClosing cleans up instead of hiding the form.
        mbOkToClose = True : Me.Close()
    End Sub

    Private Sub ContextMenuStrip1_DoubleClick(sender As Object, e As EventArgs) Handles ContextMenuStrip1.DoubleClick

    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Visible = True
    End Sub

End Class
