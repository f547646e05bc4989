Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports Xunit
Imports DorlaNor

' DorlaNor runs as the printer starts it: mono DorlaNor.exe with the job on standard input, its
' settings in DorlaNor_Settings.ini beside the exe; the stand-ins in stubs/ serve kernel32 and
' shell32 through LD_LIBRARY_PATH. Dialogs of the started program are answered with xdotool.
Public Class PrintJobTests
    Implements IDisposable

    ''' <summary>
    ''' The program reads its INI and writes its log beside the exe, so the tests put both in their
    ''' own base directory.
    ''' </summary>
    Private Shared ReadOnly msExeDir As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly msExeIni As String = Path.Combine(msExeDir, "DorlaNor_Settings.ini")
    Private Shared ReadOnly msExeLog As String = Path.Combine(msExeDir, "ErrorLog.txt")
    ''' <summary>
    ''' A new folder per test instance; the work folder's name holds a space so every path the
    ''' program builds from it must be quoted.
    ''' </summary>
    Private ReadOnly msDir As String = Path.Combine(Path.GetTempPath(), "dorlanor_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly msWork As String = Path.Combine(msDir, "work folder")

    Public Sub New()
        ' Leftover settings and log from an earlier test are removed, so each run starts as a
        ' first start would.
        Directory.CreateDirectory(msWork)
        File.Delete(msExeIni)
        File.Delete(msExeLog)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(msExeIni)
        File.Delete(msExeLog)
        Directory.Delete(msDir, True)
    End Sub

    ''' <summary>
    ''' The same text always yields the same bytes under this fixed encoding, so the bytes sent and
    ''' the bytes expected can be compared directly.
    ''' </summary>
    Private Shared Function PostScriptJob(sText As String) As Byte()
        Return Text.Encoding.GetEncoding(28591).GetBytes("%!PS" & vbLf & "/Helvetica findfont 24 scalefont setfont" & vbLf &
            "72 720 moveto (" & sText & ") show" & vbLf & "showpage" & vbLf)
    End Function

    ''' <summary>
    ''' The command is wrapped in single quotes for sh -c, so it must not contain a single quote;
    ''' standard output is read to the end before waiting for exit.
    ''' </summary>
    Private Shared Function Shell(sCommand As String) As String
        Dim oInfo As New ProcessStartInfo("sh", "-c '" & sCommand & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using oProcess As Process = Process.Start(oInfo)
            Dim sOut As String = oProcess.StandardOutput.ReadToEnd()
            oProcess.WaitForExit()
            Return sOut
        End Using
    End Function

    ' Starts the program with the job on standard input; sKeys, when given, is typed into the
    ' window titled sWindow once it shows.
    Private Shared Sub RunDorlaNor(sArguments As String, bJob() As Byte, Optional sWindow As String = "", Optional sKeys As String = "")
        ' The exe path is quoted because the temp base directory may contain spaces.
        Dim oInfo As New ProcessStartInfo("mono", """" & Path.Combine(msExeDir, "DorlaNor.exe") & """ " & sArguments) With {
            .UseShellExecute = False, .RedirectStandardInput = True}
        Using oProcess As Process = Process.Start(oInfo)
            oProcess.StandardInput.BaseStream.Write(bJob, 0, bJob.Length)
            ' Closing standard input marks the end of the job for the program.
            oProcess.StandardInput.Close()
            If sWindow <> "" Then
                ' Waits up to 30 seconds for a visible window whose title matches sWindow and
                ' takes the first match. It then puts the pointer inside that window and pauses
                ' half a second before sKeys runs. If no window shows, the && chain stops and no
                ' keys are sent.
                Shell("w=$(timeout 30 xdotool search --sync --onlyvisible --name """ & sWindow & """ | head -1) && xdotool mousemove --window $w 5 5 && sleep 0.5 && " & sKeys)
            End If
            ' Fails the test if the program has not exited within 60 seconds, for example because
            ' a dialog was left open.
            Assert.True(oProcess.WaitForExit(60000))
        End Using
    End Sub

    Private Sub WriteExeSettings(bCreatePDF As Boolean, sWorkFolder As String, sZipFileOnRemotePC As String)
        ' The Boolean is concatenated into the text, so the INI holds True or False.
        File.WriteAllText(msExeIni, "[Settings]" & vbCrLf & "gbCreatePDF=" & bCreatePDF & vbCrLf & "gsWorkFolder=" & sWorkFolder & vbCrLf &
            "gsZipFileOnRemotePC=" & sZipFileOnRemotePC & vbCrLf & "gsGhostScriptEXE=gs" & vbCrLf)
    End Sub

    <Fact>
    Public Sub JobOnStandardInputEndsZippedOnTheRemotePC()
        Dim sTarget As String = Path.Combine(msDir, "remote", "NewPrintJob", "NewJob.zip")
        ' The work folder is given with a trailing slash, and the remote target is given with
        ' backslashes.
        WriteExeSettings(False, msWork & "/", sTarget.Replace("/", "\"))
        ' Two runs reuse the same zip target, so each pass checks that the zip holds the latest
        ' job. The non-ASCII character checks that the bytes pass through unchanged.
        For Each sText As String In {"First café job", "Second job"}
            RunDorlaNor("", PostScriptJob(sText))
            Using oZip As ZipArchive = ZipFile.OpenRead(sTarget)
                ' Single also checks that the archive holds exactly one .ps entry.
                Dim oEntry As ZipArchiveEntry = oZip.Entries.Single(Function(o) o.Name.EndsWith(".ps"))
                Using oStream As Stream = oEntry.Open(), oCopy As New MemoryStream()
                    oStream.CopyTo(oCopy)
                    Assert.Equal(PostScriptJob(sText), oCopy.ToArray())
                End Using
            End Using
            ' Every temporary file in the work folder is gone after each run.
            Assert.Empty(Directory.GetFiles(msWork))
        Next
    End Sub

    <Fact>
    Public Sub PdfIsSavedWhereTheDialogWasAnsweredAndCancelCopiesNothing()
        Dim sPdf As String = Path.Combine(msDir, "answer", "job.pdf")
        ' The remote path is never read on the PDF branch.
        WriteExeSettings(True, msWork & "/", "unused")
        ' The full target path is typed into the save dialog and Return accepts it.
        RunDorlaNor("", PostScriptJob("Second job"), "Save As", "xdotool type --delay 10 " & sPdf & " && xdotool key Return")
        ' Ghostscript's txtwrite device prints the PDF's text to standard output, which shows that
        ' the text survived the conversion.
        Assert.Contains("Second job", Shell("gs -q -dBATCH -dNOPAUSE -sDEVICE=txtwrite -o - " & sPdf))
        Assert.Empty(Directory.GetFiles(msWork))

        File.Delete(sPdf)
        ' Escape cancels the save dialog, so the answer folder must stay empty and the work folder
        ' must still be cleared.
        RunDorlaNor("", PostScriptJob("Third job"), "Save As", "xdotool key Escape")
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(sPdf)))
        Assert.Empty(Directory.GetFiles(msWork))
    End Sub

    <Fact>
    Public Sub SettingsSwitchLeavesTheJobAlone()
        WriteExeSettings(False, msWork & "/", Path.Combine(msDir, "NewJob.zip"))
        ' The anchored pattern matches only a window titled exactly Settings. The job on standard
        ' input must be left untouched.
        RunDorlaNor("/settings", PostScriptJob("Not a job"), "^Settings$", "xdotool key alt+c")
        Assert.False(File.Exists(Path.Combine(msDir, "NewJob.zip")))
        Assert.Empty(Directory.GetFiles(msWork))
    End Sub

    ' The dialog as frmMain opens it for /settings, acted on from inside its modal loop.
    Private Shared Sub WhileSettingsAreOpen(oAction As Action(Of frmSettings))
        ' The dialog is opened with no owner, as LoadTheForm is called from frmMain, and is
        ' disposed once its modal loop returns.
        Using oDialog As New frmSettings()
            WhileDialogIsOpen(oDialog, oAction, Sub() oDialog.LoadTheForm(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsDialogShowsSavesAndCancels()
        ' The INI module is pointed at a temp file before loading, so nothing beside the exe is
        ' touched.
        modINI.gsIniFileName = Path.Combine(msDir, "DorlaNor_Settings.ini")
        modPrograms.LoadProgramSettings()
        ' These globals are set after loading, so the dialog must show them rather than what the
        ' file holds.
        modPrograms.gbCreatePDF = True
        modPrograms.gsZipFileOnRemotePC = "\\tsclient\c\Jobs\A.zip"
        WhileSettingsAreOpen(Sub(oDialog)
                                 Assert.True(oDialog.rbCreatePDF.Checked)
                                 Assert.Equal("\\tsclient\c\Jobs\A.zip", oDialog.txtFileOnRemotePC.Text)
                                 ' The remote path box is disabled while PDF output is chosen and
                                 ' enabled once the remote option is checked.
                                 Assert.False(oDialog.txtFileOnRemotePC.Enabled)
                                 oDialog.rbSendPrintJobToRemotePC.Checked = True
                                 Assert.True(oDialog.txtFileOnRemotePC.Enabled)
                                 oDialog.txtFileOnRemotePC.Text = "\\tsclient\c\Jobs\B.zip"
                                 oDialog.cmdSave.PerformClick()
                             End Sub)
        ' Save writes the dialog's choices straight into the INI, where they are read back.
        Assert.Equal("False", modINI.ReadIni("Settings", "gbCreatePDF", ""))
        Assert.Equal("\\tsclient\c\Jobs\B.zip", modINI.ReadIni("Settings", "gsZipFileOnRemotePC", ""))

        WhileSettingsAreOpen(Sub(oDialog)
                                 oDialog.rbCreatePDF.Checked = True
                                 oDialog.txtFileOnRemotePC.Text = "\\tsclient\c\Jobs\C.zip"
                                 oDialog.cmdCancel.PerformClick()
                             End Sub)
        ' Cancel leaves the values saved by the first dialog unchanged.
        Assert.Equal("False", modINI.ReadIni("Settings", "gbCreatePDF", ""))
        Assert.Equal("\\tsclient\c\Jobs\B.zip", modINI.ReadIni("Settings", "gsZipFileOnRemotePC", ""))
    End Sub

    <Fact>
    Public Sub FirstStartWritesAllSettingsAndLaterStartsReadThem()
        modINI.gsIniFileName = Path.Combine(msDir, "DorlaNor_Settings.ini")
        ' With no INI present, the first load writes the defaults: the system temp path as the
        ' work folder, and a Ghostscript entry whose value is checked only by its prefix.
        Assert.True(modPrograms.LoadProgramSettings())
        Dim sLines() As String = File.ReadAllLines(modINI.gsIniFileName)
        Assert.Equal("[Settings]", sLines(0))
        Assert.Equal({"gbCreatePDF=False", "gsWorkFolder=" & Path.GetTempPath(), "gsZipFileOnRemotePC=\\tsclient\c\Zaldatia\DorlaNor\NewPrintJob\NewJob.zip"}, sLines.Skip(1).Take(3))
        Assert.StartsWith("gsGhostScriptEXE=", sLines(4))

        ' A hand-written file then shows that a later load takes every value from the INI.
        File.WriteAllText(modINI.gsIniFileName, "[Settings]" & vbCrLf & "gbCreatePDF=True" & vbCrLf & "gsWorkFolder=" & msWork & "/" & vbCrLf &
            "gsZipFileOnRemotePC=\\tsclient\c\Jobs\A.zip" & vbCrLf & "gsGhostScriptEXE=gs" & vbCrLf)
        Assert.True(modPrograms.LoadProgramSettings())
        Assert.True(modPrograms.gbCreatePDF)
        Assert.Equal(msWork & "/", modPrograms.gsWorkFolder)
        Assert.Equal("\\tsclient\c\Jobs\A.zip", modPrograms.gsZipFileOnRemotePC)
        Assert.Equal("gs", modPrograms.gsGhostScriptEXE)
    End Sub

    <Fact>
    Public Sub ErrorsAreAppendedToTheLogBesideTheExe()
        ' A work folder that does not exist makes each run fail and log one entry from the routine
        ' Main.
        WriteExeSettings(False, Path.Combine(msDir, "absent") & "/", Path.Combine(msDir, "NewJob.zip"))
        RunDorlaNor("", PostScriptJob("First job"))
        RunDorlaNor("", PostScriptJob("Second job"))
        Dim sLog As String = File.ReadAllText(msExeLog)
        ' Splitting on the routine marker gives one more piece than there are entries. With two
        ' runs appended there are 3 pieces, so the count is 2, which shows the log is added to and
        ' not overwritten.
        Assert.Equal(2, sLog.Split({"Routine: " & vbTab & "Main"}, StringSplitOptions.None).Length - 1)
        Assert.Contains(Path.Combine(msDir, "absent"), sLog)
        Assert.False(File.Exists(Path.Combine(msDir, "NewJob.zip")))
    End Sub

    <Fact>
    Public Sub FailedStepsReportFalseAndAreLogged()
        modErrorReporting.sErrorLogFile = Path.Combine(msDir, "ErrorLog.txt")
        Dim sMissing As String = Path.Combine(msDir, "missing.ps")
        Assert.False(ZipMyFile(sMissing, Path.Combine(msDir, "job.zip")))
        Assert.False(RunMyProccess(Path.Combine(msDir, "no-such-program"), "", False, True))
        ' Deleting a missing file counts as success.
        Assert.True(DeleteMyFile(sMissing))
        Try
            ' A failed copy reports False and sets a nonzero process exit code. Finally puts the
            ' exit code back, so the test host does not end with it.
            Assert.False(CopyMyFileUsingWindows(sMissing, Path.Combine(msDir, "copy.ps")))
            Assert.NotEqual(0, Environment.ExitCode)
        Finally
            Environment.ExitCode = 0
        End Try
        Dim sLog As String = File.ReadAllText(modErrorReporting.sErrorLogFile)
        Assert.Contains("ZipMyFile", sLog)
        Assert.Contains("RunMyProccess", sLog)
        ' DoubleQuoteMyPath wraps a path with spaces in double quotes.
        Assert.Equal("""" & msWork & "/a b.ps""", DoubleQuoteMyPath(msWork & "/a b.ps"))
    End Sub
End Class
