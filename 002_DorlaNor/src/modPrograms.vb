' Holds the program's shared settings as module-level globals and keeps them in step with the INI
' file's "Settings" section, plus two small helpers for paths and process bitness.
' LoadProgramSettings fills the globals from the INI and then calls SaveProgramSettings to write
' them straight back. It should run before other code reads gsWorkFolder, gsZipFileOnRemotePC or
' gsGhostScriptEXE. Both routines return False on any exception and log it rather than throwing.
Imports System.Data.OleDb
Imports System.IO
Module modPrograms
    Private msModuleName As String = "modProgram"

    ''' <summary>
    ''' Folder of the running executable; the bundled GhostScript paths are built from it.
    ''' </summary>
    Public gsAppPath As String = My.Application.Info.DirectoryPath

    Public gbCreatePDF As Boolean = False
    Public gsWorkFolder As String
    ''' <summary>
    ''' Starting value only; LoadProgramSettings always overwrites it.
    ''' </summary>
    Public gsGhostScriptEXE As String = "C:\gs\bin\gswin64c.exe"
    Public gsPostScriptFile As String = ""
    Public gsPDFFile As String = ""
    Public gbDuplex As Boolean = False
    Public gsZipFile As String = ""
    Public gsZipFileOnRemotePC As String = ""


    Public Function LoadProgramSettings() As Boolean
        LoadProgramSettings = False
        Try
            gbCreatePDF = modINI.ReadIni("Settings", "gbCreatePDF", False)
            gsWorkFolder = modINI.ReadIni("Settings", "gsWorkFolder", System.IO.Path.GetTempPath())

            gsZipFileOnRemotePC = modINI.ReadIni("Settings", "gsZipFileOnRemotePC", "\\tsclient\c\Zaldatia\DorlaNor\NewPrintJob\NewJob.zip")

            ' Picks the bundled GhostScript build to match the process bitness, for example
            ' gsAppPath & "\GhostScript\64bit\gswin64c.exe" in a 64-bit process.
            If (MySystem64Bit() = True) Then
                gsGhostScriptEXE = gsAppPath & "\GhostScript\64bit\gswin64c.exe"
            Else
                gsGhostScriptEXE = gsAppPath & "\GhostScript\32bit\gswin32c.exe"
            End If

            ' The bitness-based path is only the fallback passed to ReadIni, so a stored
            ' gsGhostScriptEXE value takes precedence.
            gsGhostScriptEXE = modINI.ReadIni("Settings", "gsGhostScriptEXE", gsGhostScriptEXE)

            ' Writing straight back saves the loaded or fallback values, so the INI ends up
            ' holding all four keys.
            SaveProgramSettings()
            LoadProgramSettings = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadProgramSettings", ex.Message, Erl)
        End Try
    End Function

    Public Function SaveProgramSettings() As Boolean
        SaveProgramSettings = False
        Try
            Call WriteIni("Settings", "gbCreatePDF", gbCreatePDF)
            Call WriteIni("Settings", "gsWorkFolder", gsWorkFolder)
            Call WriteIni("Settings", "gsZipFileOnRemotePC", gsZipFileOnRemotePC)
            Call WriteIni("Settings", "gsGhostScriptEXE", gsGhostScriptEXE)
            SaveProgramSettings = True
        Catch ex As System.Exception
            WriteToErrorLog(msModuleName, "LoadProgramSettings", ex.Message, Erl)
        End Try
    End Function

    Public Function DoubleQuoteMyPath(ByVal sPath As String) As String
        Dim sNewPath As String = sPath

        Try
            ' Adds quotes only when the path contains a space, for example C:\My Files\a.ps
            ' becomes "C:\My Files\a.ps". A Nothing path throws here, so the result is "".
            If sPath.Trim.Contains(" ") Then
                sNewPath = Chr(34) & sPath & Chr(34)
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DoubleQuoteMyPath", ex.Message, Erl)
            Return ""
        End Try

        Return sNewPath

    End Function


    Private Function MySystem64Bit() As Boolean
        MySystem64Bit = False

        Try
            ' IntPtr.Size is 8 only in a 64-bit process, so this reports process bitness, not
            ' operating-system bitness.
            If IntPtr.Size = 8 Then
                MySystem64Bit = True
            End If

        Catch
        End Try
    End Function

End Module
