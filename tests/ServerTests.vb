Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports DorlaNor_Server

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests share module globals, the saved program settings and the working directory, so test
''' parallelization is turned off for the assembly.
''' </summary>
Public Class ServerTests
    Implements IDisposable

    Private ReadOnly msDir As String = Path.Combine(Path.GetTempPath(), "dnserver_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly msServerIni As String = Path.Combine(msDir, "DorlaNor_Server_Settings.ini")
    Private ReadOnly msOldDir As String = Environment.CurrentDirectory
    Private mForm As frmMain
    Private ReadOnly msSavedPaths() As String

    ' The program's saved INI paths are put back after each test.
    Public Sub New()
        Directory.CreateDirectory(msDir)
        ' The log is redirected before settings load, so any error goes to the test folder.
        modErrorReporting.sErrorLogFile = Path.Combine(msDir, "ErrorLog.txt")
        modPrograms.LoadProgramSettings()
        ' The program's INI paths are captured before any test changes and saves them.
        msSavedPaths = {modPrograms.gsDorlaNor_Client_INI_Path, modPrograms.gsDorlaNor_Server_INI_Path}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A form left open by a test is disposed before the settings are restored.
        If mForm IsNot Nothing AndAlso Not mForm.IsDisposed Then mForm.Dispose()
        modPrograms.gsDorlaNor_Client_INI_Path = msSavedPaths(0)
        modPrograms.gsDorlaNor_Server_INI_Path = msSavedPaths(1)
        ' The original paths are saved again, so later starts of the program see them.
        modPrograms.SaveProgramSettings()
        ' StartServer changes the working directory, so the old one is restored before the test
        ' folder is deleted.
        Environment.CurrentDirectory = msOldDir
        Directory.Delete(msDir, True)
    End Sub

    ''' <summary>
    ''' Pumps messages on the test thread, so the form's timers and events can run. It gives up
    ''' after about five seconds and returns the condition's final value.
    ''' </summary>
    Private Shared Function PumpUntil(bCondition As Func(Of Boolean)) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until bCondition() OrElse sw.ElapsedMilliseconds > 5000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return bCondition()
    End Function

    ' The client's files and the two helpers, each helper noting its start in calls.txt; the
    ' paths are saved as the program's settings, then the form is started as the program does.
    Private Sub StartServer()
        File.WriteAllText(Path.Combine(msDir, "DorlaNor_Client_Settings.ini"), "[Settings]" & vbCrLf)
        ' Printers are separated by ~, and each printer holds name, port and a default mark
        ' separated by backticks; the mark is either a space or Default.
        File.WriteAllText(msServerIni, "[Settings]" & vbCrLf &
            "gsInstalledPrinters=Brother HL-1110 series`USB001` ~Office Laser`IP_10.0.0.5`Default~Microsoft XPS Document Writer`XPSPort` " & vbCrLf &
            "gsSelectedPrinter=Office Laser" & vbCrLf & "gbColor=True" & vbCrLf)
        For Each sHelper As String In {"maptsclient.exe", "unmaptsclient.exe"}
            ' Each helper script appends its own file name to calls.txt; chmod makes it
            ' executable.
            File.WriteAllText(Path.Combine(msDir, sHelper), "#!/bin/sh" & vbLf & "echo $(basename $0) >> """ & msDir & "/calls.txt""" & vbLf)
            Process.Start("chmod", "+x """ & Path.Combine(msDir, sHelper) & """").WaitForExit()
        Next
        ' The helpers are looked up in the working directory, so it is set to the test folder.
        Environment.CurrentDirectory = msDir
        modPrograms.gsDorlaNor_Client_INI_Path = Path.Combine(msDir, "DorlaNor_Client_Settings.ini")
        modPrograms.gsDorlaNor_Server_INI_Path = msServerIni
        modPrograms.SaveProgramSettings()
        ' The paths are saved, then cleared in memory, so the form must take them from the saved
        ' settings.
        modPrograms.gsDorlaNor_Client_INI_Path = "" : modPrograms.gsDorlaNor_Server_INI_Path = ""
        mForm = New frmMain()
        mForm.Show()
        ' The form is ready once its poll reports the client as visible.
        Assert.True(PumpUntil(Function() mForm.lblRemoteClient.Text = "Visible"))
    End Sub

    Private Function HelperCalls() As String
        Dim sCalls As String = Path.Combine(msDir, "calls.txt")
        ' The helper runs on its own, so the file is waited for; an empty string is returned if it
        ' never appears.
        PumpUntil(Function() File.Exists(sCalls))
        Return If(File.Exists(sCalls), File.ReadAllText(sCalls), "")
    End Function

    <Fact>
    Public Sub StartPlacesTheFormAndFindsTheClient()
        StartServer()
        Dim oArea As System.Drawing.Rectangle = Screen.PrimaryScreen.WorkingArea
        ' The form is placed 20 pixels in from the right and bottom edges of the primary working
        ' area.
        Assert.Equal(oArea.Width - mForm.Width - 20, mForm.Left)
        Assert.Equal(oArea.Height - mForm.Height - 20, mForm.Top)
        ' The title ends with a four-part version number.
        Assert.Matches(" v\.\d+\.\d+\.\d+\.\d+$", mForm.Text)
        Assert.Equal("Found DorlaNor Client.", mForm.lblStatus.Text)
        Assert.Equal(msServerIni, modPrograms.gsDorlaNor_Server_INI_Path)
    End Sub

    <Fact>
    Public Sub StartWithoutTheClientSaysNotFound()
        modPrograms.gsDorlaNor_Client_INI_Path = Path.Combine(msDir, "absent.ini")
        modPrograms.gsDorlaNor_Server_INI_Path = Path.Combine(msDir, "absent.ini")
        ' Both saved paths point at a file that does not exist, so the client is reported as not
        ' found at once.
        modPrograms.SaveProgramSettings()
        mForm = New frmMain()
        mForm.Show()
        Assert.Equal("DorlaNor Client Not Found.", mForm.lblStatus.Text)
        Assert.Equal("Not Visible", mForm.lblRemoteClient.Text)

        ' No helper in the working directory: both report that it could not be started.
        Environment.CurrentDirectory = msDir
        ' With no helper in the working directory, starting either one fails and reports False.
        Assert.False(modNetworking.MapTSClient())
        Assert.False(modNetworking.UnMapTSClient())
    End Sub

    <Fact>
    Public Sub PollShowsTheServerIniAndMapsAgainWhenItIsGone()
        StartServer()
        Assert.True(mForm.GroupBox1.Enabled)
        Assert.Equal("Office Laser", mForm.lblPrinter.Text)
        Assert.True(mForm.rbColor.Checked)
        Assert.False(mForm.rbMono.Checked)
        ' Removing the server INI makes the next poll report the client gone. That disables the
        ' group and starts the map helper again.
        File.Delete(msServerIni)
        Assert.True(PumpUntil(Function() mForm.lblRemoteClient.Text = "Not Visible"))
        Assert.False(mForm.GroupBox1.Enabled)
        Assert.Contains("maptsclient.exe", HelperCalls())
    End Sub

    <Fact>
    Public Sub SelectPrinterWritesTheDoubleClickedPrinter()
        StartServer()
        Dim sRows As String = ""
        ' The form opens the default instance of frmPrinters, so the test acts on that instance
        ' inside its modal loop, opened by clicking the select button.
        WhileDialogIsOpen(DorlaNor_Server.My.MyProject.Forms.frmPrinters, Sub(oDialog)
                              Dim oRows = oDialog.ListView1.Items.Cast(Of ListViewItem)
                              sRows = String.Join("|", oRows.Select(Function(o) o.SubItems(0).Text & "," & o.SubItems(1).Text & "," & o.SubItems(2).Text))
                              oRows.First(Function(o) o.SubItems(1).Text = "Microsoft XPS Document Writer").Selected = True
                              ' OnDoubleClick is protected, so reflection raises the list's
                              ' DoubleClick event as a real double-click would.
                              GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oDialog.ListView1, {EventArgs.Empty})
                          End Sub, AddressOf mForm.cmdSelectPrinter.PerformClick)
        ' The columns are the default mark, the name and the port, listed in the order of the INI
        ' entry.
        Assert.Equal(" ,Brother HL-1110 series,USB001|Default,Office Laser,IP_10.0.0.5| ,Microsoft XPS Document Writer,XPSPort", sRows)
        Assert.Equal("Microsoft XPS Document Writer", mForm.lblPrinter.Text)
        Assert.Equal("Microsoft XPS Document Writer", modINI.ReadIni("Settings", "gsSelectedPrinter", "", msServerIni))

        ' Closed without a double-click: nothing changes.
        WhileDialogIsOpen(DorlaNor_Server.My.MyProject.Forms.frmPrinters, Sub(oDialog) oDialog.Close(), AddressOf mForm.cmdSelectPrinter.PerformClick)
        Assert.Equal("Microsoft XPS Document Writer", mForm.lblPrinter.Text)
        Assert.Equal("Microsoft XPS Document Writer", modINI.ReadIni("Settings", "gsSelectedPrinter", "", msServerIni))
    End Sub

    <Fact>
    Public Sub ColorChoiceIsWrittenToTheServerIni()
        StartServer()
        ' Checking either radio button writes gbColor to the server INI immediately.
        mForm.rbMono.Checked = True
        Assert.Equal("False", modINI.ReadIni("Settings", "gbColor", "", msServerIni))
        mForm.rbColor.Checked = True
        Assert.Equal("True", modINI.ReadIni("Settings", "gbColor", "", msServerIni))
    End Sub

    <Fact>
    Public Sub CloseHidesShowBringsBackExitUnmaps()
        StartServer()
        ' Close only hides the form; it is not disposed.
        mForm.Close()
        Assert.False(mForm.Visible)
        Assert.False(mForm.IsDisposed)
        mForm.ShowToolStripMenuItem.PerformClick()
        Assert.True(mForm.Visible)
        ' Exit disposes the form and starts the unmap helper.
        mForm.ExitToolStripMenuItem.PerformClick()
        Assert.True(mForm.IsDisposed)
        Assert.Contains("unmaptsclient.exe", HelperCalls())
    End Sub

    <Fact>
    Public Sub ShutdownEndsItWithoutExit()
        StartServer()
        ' A shutdown close is not cancelled, unlike a user close, and it still starts the unmap
        ' helper.
        Dim oArgs As New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
        GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mForm, {oArgs})
        Assert.False(oArgs.Cancel)
        Assert.Contains("unmaptsclient.exe", HelperCalls())
    End Sub

    <Fact>
    Public Sub ErrorsAreAppendedButForTheTwoIgnoredMessages()
        Dim sLog As String = modErrorReporting.sErrorLogFile
        Assert.True(modErrorReporting.WriteToErrorLog("frmX", "RoutineA", "first fault", 0))
        Assert.True(modErrorReporting.WriteToErrorLog("frmX", "RoutineB", "second fault", 0))
        ' These two messages are skipped: WriteToErrorLog returns False and writes nothing.
        Assert.False(modErrorReporting.WriteToErrorLog("frmX", "RoutineC", "Cannot compare to a non-existent row.", 0))
        Assert.False(modErrorReporting.WriteToErrorLog("frmX", "RoutineD", "Error: Object reference not set to an instance of an object", 0))
        Dim sText As String = File.ReadAllText(sLog)
        Assert.Contains("first fault", sText)
        Assert.Contains("second fault", sText)
        Assert.DoesNotContain("RoutineC", sText)
        Assert.DoesNotContain("RoutineD", sText)
    End Sub

    <Fact>
    Public Sub DefaultPrinterIsTheMarkedOneAndShortPiecesAreSkipped()
        Using oForm As New frmPrinters()
            ' Pieces are separated by ☻ and fields by ☺. The piece with only two fields is
            ' skipped, leaving two rows, and B is returned because its third field is Default.
            modPrograms.gsPrintersOnRemotePC = "A☺p1☺ ☻half☺piece☻B☺p2☺Default☻"
            Dim sName As String = "unchanged"
            Assert.True(oForm.GetDefaultPrinter(sName))
            Assert.Equal("B", sName)
            Assert.Equal(2, oForm.ListView1.Items.Count)

            ' With no piece marked Default the result is False, and the ByRef name keeps its
            ' value.
            modPrograms.gsPrintersOnRemotePC = "A☺p1☺ ☻B☺p2☺ "
            sName = "unchanged"
            Assert.False(oForm.GetDefaultPrinter(sName))
            Assert.Equal("unchanged", sName)
        End Using
    End Sub

    <Fact>
    Public Sub IniReadsFoundAbsentAndDefaultAndWritesInPlace()
        ' Another section's key, a key ending in the same name and a value naming a key come first.
        Dim sIni As String = Path.Combine(msDir, "rules.ini")
        ' The distractors are a key of the same name in another section, a longer key ending in
        ' that name, and a value that equals a key name.
        File.WriteAllText(sIni, "[Other]" & vbCrLf & "gbColor=Other" & vbCrLf & "[Settings]" & vbCrLf & "note=gsSelectedPrinter" & vbCrLf &
            "mygbColor=Keep" & vbCrLf & "gbColor=True" & vbCrLf)
        Assert.Equal("True", modINI.ReadIni("Settings", "gbColor", "x", sIni))
        ' A value equal to the key name is not taken as the key, so the default is returned.
        Assert.Equal("x", modINI.ReadIni("Settings", "gsSelectedPrinter", "x", sIni))
        ' A missing file returns the default.
        Assert.Equal("x", modINI.ReadIni("Settings", "gbColor", "x", Path.Combine(msDir, "none.ini")))

        Assert.True(modINI.WriteIni("Settings", "gbColor", "False", sIni))
        Assert.True(modINI.WriteIni("Settings", "gsSelectedPrinter", "Fax", sIni))
        Assert.Equal("False", modINI.ReadIni("Settings", "gbColor", "x", sIni))
        Assert.Equal("Fax", modINI.ReadIni("Settings", "gsSelectedPrinter", "x", sIni))
        ' An existing key is replaced where it stands. A new key is inserted directly after its
        ' section header.
        Assert.Equal({"[Other]", "gbColor=Other", "[Settings]", "gsSelectedPrinter=Fax", "note=gsSelectedPrinter", "mygbColor=Keep", "gbColor=False"}, File.ReadAllLines(sIni))
        ' Writing to a missing file returns False.
        Assert.False(modINI.WriteIni("Settings", "gbColor", "True", Path.Combine(msDir, "none.ini")))
    End Sub
End Class
