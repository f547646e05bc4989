' Starts the mapping and unmapping helper programs and wraps the Windows networking calls that map
' and remove a drive letter for a UNC path. MapTSClient and UnMapTSClient each look for a running
' helper by process name and start a new windowless one only when none is found. Both report
' success without waiting for the helper to finish. MapDrive and UnmapDrive fill a NETRESOURCE or
' pass a drive name to the declared mpr.dll functions. FirstAvailableDriveLetter scans from Z down
' to C for a letter that no present drive uses, and failures come back as False, an empty string
' or Nothing.
Imports System
Module modNetworking
    ''' <summary>
    ''' True once the helper has started or is already running; False when it cannot be started.
    ''' </summary>
    Public Function MapTSClient() As Boolean
        ' Assigning to the function name sets the result, so any exception or failed start leaves
        ' it False.
        MapTSClient = False

        Dim sMTSC_FullPath As String
        Dim sMTSC_Args As String

        Dim bSuccess As Boolean

        Dim myProcess As System.Diagnostics.Process

        Dim colProcessList As System.Diagnostics.Process()

        Dim bMTSC_Already_Running As Boolean = False


        Try

            ' GetProcessesByName matches names without the extension, so the .exe query normally
            ' finds nothing and the second query does the real check; a helper that is already
            ' running counts as success.
            colProcessList = System.Diagnostics.Process.GetProcessesByName("MapTSClient.exe")

            If colProcessList.Length > 0 Then
                bMTSC_Already_Running = True
            Else

                colProcessList = System.Diagnostics.Process.GetProcessesByName("MapTSClient")

                If colProcessList.Length > 0 Then
                    bMTSC_Already_Running = True
                Else

                End If

            End If

            If bMTSC_Already_Running = False Then

                ' The path is resolved against the current working directory at the moment of the
                ' call.
                sMTSC_FullPath = My.Computer.FileSystem.CurrentDirectory & "\maptsclient.exe"

                sMTSC_Args = "YOUR_MAPTSCLIENT_PASSWORD"

                myProcess = New System.Diagnostics.Process()
                myProcess.StartInfo.FileName = sMTSC_FullPath
                myProcess.StartInfo.CreateNoWindow = True
                myProcess.StartInfo.Arguments = sMTSC_Args

                ' Start returns True when a new process was started, and the call does not wait
                ' for the helper to exit.
                bSuccess = myProcess.Start()

                If bSuccess = True Then
                    MapTSClient = True
                Else

                End If
                ' Disposing releases only this Process object's handle, and the started helper
                ' keeps running.
                myProcess.Dispose()

            Else

                MapTSClient = True

            End If

        Catch ex As Exception

            WriteToErrorLog("modNetworking", "MapTSClient", ex.Message, Erl())

        End Try

    End Function

    ''' <summary>
    ''' Same pattern for unmaptsclient.exe, started with no arguments.
    ''' </summary>
    Public Function UnMapTSClient() As Boolean
        UnMapTSClient = False

        Dim sMTSC_FullPath As String

        Dim bSuccess As Boolean

        Dim myProcess As System.Diagnostics.Process

        Dim colProcessList As System.Diagnostics.Process()

        Dim bMTSC_Already_Running As Boolean = False


        Try

            ' Uses the same two-name lookup as MapTSClient; an unmapping helper that is already
            ' running counts as success, and no second copy is started.
            colProcessList = System.Diagnostics.Process.GetProcessesByName("unmaptsclient.exe")

            If colProcessList.Length > 0 Then
                bMTSC_Already_Running = True
            Else

                colProcessList = System.Diagnostics.Process.GetProcessesByName("unmaptsclient")

                If colProcessList.Length > 0 Then
                    bMTSC_Already_Running = True
                Else

                End If

            End If

            If bMTSC_Already_Running = False Then

                sMTSC_FullPath = My.Computer.FileSystem.CurrentDirectory & "\unmaptsclient.exe"

                myProcess = New System.Diagnostics.Process()
                myProcess.StartInfo.FileName = sMTSC_FullPath
                myProcess.StartInfo.CreateNoWindow = True

                bSuccess = myProcess.Start()

                If bSuccess = True Then
                    UnMapTSClient = True
                Else

                End If
                myProcess.Dispose()

            Else

                UnMapTSClient = True

            End If

        Catch ex As Exception

            WriteToErrorLog("modNetworking", "UnMapTSClient", ex.Message, Erl())

        End Try

    End Function

    Public Function get_hostname_from_ip_address(ByVal sIPAddress As String) As String

        ' Reverse-resolves the address through DNS; on any failure the exception is swallowed and
        ' Nothing is returned.
        Dim sResponse As String

        Try

            sResponse = System.Net.Dns.GetHostEntry(sIPAddress).HostName

        Catch ex As Exception

        End Try

        Return sResponse

    End Function

    'created 05/13/2016
    Private msModuleName As String = "modNetworking"

    ''' <summary>
    ''' Named Win32 error codes that WNetAddConnection2 can return; MapDrive logs the raw number and
    ''' does not test it against these.
    ''' </summary>
    Private Const ERROR_BAD_NETPATH As Long = 53& ' messages - can be added and tested for cases
    Private Const ERROR_NETWORK_ACCESS_DENIED As Long = 65&
    Private Const ERROR_INVALID_PASSWORD As Long = 86&
    Private Const ERROR_NETWORK_BUSY As Long = 54&
    Private Const ERROR_DRIVE_ALREADY_IN_USE As Long = 85&
    Private Const ERROR_UNCPATH_UNAVAILABLE As Long = 67&

    ''' <summary>
    ''' Placed in NETRESOURCE.dwType to ask for a disk connection rather than a printer connection.
    ''' </summary>
    Public Const RESOURCETYPE_DISK As Long = 1 ' for Mapped Drive
    Public Const ForceDisconnect = 1 ' for UnMapping drive

    'Added 05/26/2016
    Public Function MapDrive(ByVal DriveLetter As String,
        ByVal UNCPath As String, Optional ByVal strUsername As String = Nothing, Optional ByVal strPassword As String = Nothing) As String
        ' Returns the text "True" on success and an empty string on any failure, so callers
        ' compare strings rather than a Boolean.
        Dim sMessage As String = ""
        Try
            Dim oResource As New NETRESOURCE
            oResource.dwType = CInt(RESOURCETYPE_DISK)
            ' A local name in the form "Z:", such as FirstAvailableDriveLetter returns; the UNC
            ' path is the share that letter will point at.
            oResource.lpLocalName = DriveLetter
            oResource.lpRemoteName = UNCPath
            ' The Win32 parameter order puts the password before the user name; Nothing for either
            ' lets Windows use the current logon credentials, and flags 0 make the mapping
            ' non-persistent.
            Dim iResult As Integer = WNetAddConnection2(oResource, strPassword, strUsername, 0)
            If iResult = 0 Then
                sMessage = "True"
            Else
                WriteToErrorLog(msModuleName, "MapDrive", "Debug: Map error code: " & iResult, Erl())
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MapDrive", "Debug: Map error from EX: " & ex.Message, Erl())
        End Try
        Return sMessage
    End Function

    'Added 05/26/2016
    Public Function UnmapDrive(DriveLetter As String) As Boolean
        Dim b As Boolean = False 'failure
        Try
            ' fForce is nonzero (-1), so the connection is cancelled even when files on it are
            ' open; flags 0 leave any saved profile entry as it is.
            Dim check As Long = WNetCancelConnection2(DriveLetter, 0, -1)
            If check = 0 Then b = True Else b = False
        Catch ex As Exception
        End Try
        Return b
    End Function

    'Added 05/13/2016
    Public Function FirstAvailableDriveLetter() As String
        ' Scans from Z down to C and returns the first free letter as "Z:"-style text, with Exit
        ' Try ending the scan at the first hit; if every letter is taken, the result is empty.
        Dim s As String = ""
        Try
            If DriveLetterAvailable("z:\") Then s = "Z:" : Exit Try
            If DriveLetterAvailable("y:\") Then s = "Y:" : Exit Try
            If DriveLetterAvailable("x:\") Then s = "X:" : Exit Try
            If DriveLetterAvailable("w:\") Then s = "W:" : Exit Try
            If DriveLetterAvailable("v:\") Then s = "V:" : Exit Try
            If DriveLetterAvailable("u:\") Then s = "U:" : Exit Try
            If DriveLetterAvailable("t:\") Then s = "T:" : Exit Try
            If DriveLetterAvailable("s:\") Then s = "S:" : Exit Try
            If DriveLetterAvailable("r:\") Then s = "R:" : Exit Try
            If DriveLetterAvailable("q:\") Then s = "Q:" : Exit Try
            If DriveLetterAvailable("p:\") Then s = "P:" : Exit Try
            If DriveLetterAvailable("o:\") Then s = "O:" : Exit Try
            If DriveLetterAvailable("n:\") Then s = "N:" : Exit Try
            If DriveLetterAvailable("m:\") Then s = "M:" : Exit Try
            If DriveLetterAvailable("l:\") Then s = "L:" : Exit Try
            If DriveLetterAvailable("k:\") Then s = "K:" : Exit Try
            If DriveLetterAvailable("j:\") Then s = "J:" : Exit Try
            If DriveLetterAvailable("i:\") Then s = "I:" : Exit Try
            If DriveLetterAvailable("h:\") Then s = "H:" : Exit Try
            If DriveLetterAvailable("g:\") Then s = "G:" : Exit Try
            If DriveLetterAvailable("f:\") Then s = "F:" : Exit Try
            If DriveLetterAvailable("e:\") Then s = "E:" : Exit Try
            If DriveLetterAvailable("d:\") Then s = "D:" : Exit Try
            If DriveLetterAvailable("c:\") Then s = "C:" : Exit Try
        Catch ex As Exception
            Debug.Print(ex.Message)
            s = ""
        End Try
        Return s
    End Function

    'Added 05/13/2016
    Private Function DriveLetterAvailable(sLetter As String) As Boolean
        ' Starts True and turns False when any present drive's root matches, compared in upper
        ' case; for example "z:\" against a mapped "Z:\" gives False, and an error also gives
        ' False, so that letter is skipped.
        Dim b As Boolean = True
        Try
            Dim oDrv As New System.IO.DriveInfo(sLetter)
            Dim myDrives() As System.IO.DriveInfo
            myDrives = System.IO.DriveInfo.GetDrives()
            For Each mD As System.IO.DriveInfo In myDrives
                If mD.Name.ToUpper = oDrv.Name.ToUpper() Then
                    b = False
                End If
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            b = False
        End Try
        Return b
    End Function

    'Added 02/03/2016
    Public Declare Function WNetAddConnection2 Lib "mpr.dll" _
    Alias "WNetAddConnection2A" (ByRef lpNetResource As NETRESOURCE, _
    ByVal lpPassword As String, _
    ByVal lpUserName As String, _
    ByVal dwFlags As Integer) As Integer

    'Added 02/03/2016
    Public Declare Function WNetCancelConnection2 Lib "mpr" _
    Alias "WNetCancelConnection2A" (ByVal lpName As String, _
    ByVal dwFlags As Integer, _
    ByVal fForce As Integer) As Integer

    'Added 02/03/2016
    Public Structure NETRESOURCE
        ''' <summary>
        ''' Field order and types must match the Win32 NETRESOURCE layout for marshalling; MapDrive
        ''' sets only the type and the two names and leaves the other fields zero or Nothing.
        ''' </summary>
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure

End Module
