Imports System
Module modNetworking
    ''' <summary>
    ''' The Boolean return turns -1 and 1 into True, so every path returns True, failure included.
    ''' </summary>
    Public Function MapTSClient() As Boolean
        MapTSClient = -1

        Dim sMTSC_FullPath As String
        Dim sMTSC_Args As String

        Dim bSuccess As Boolean

        Dim myProcess As System.Diagnostics.Process

        Dim colProcessList As System.Diagnostics.Process()

        Dim bMTSC_Already_Running As Boolean = False


        Try

            ' Process names are matched without the .exe extension, so the bare-name lookup below
            ' is the one that finds a running helper.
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

                ' Resolved against the working directory at call time, so the helper must sit
                ' there, not merely beside this executable.
                sMTSC_FullPath = My.Computer.FileSystem.CurrentDirectory & "\maptsclient.exe"

                sMTSC_Args = "YOUR_MAPTSCLIENT_PASSWORD"

                myProcess = New System.Diagnostics.Process()
                myProcess.StartInfo.FileName = sMTSC_FullPath
                myProcess.StartInfo.CreateNoWindow = True
                myProcess.StartInfo.Arguments = sMTSC_Args

                bSuccess = myProcess.Start()

                If bSuccess = True Then
                    MapTSClient = True
                Else

                End If

            Else

                MapTSClient = 1

            End If

        Catch ex As Exception

            WriteToErrorLog("modNetworking", "MapTSClient", ex.Message, Erl())

        End Try

    End Function

    ''' <summary>
    ''' Same pattern for unmaptsclient.exe, started with no arguments; also True on every path.
    ''' </summary>
    Public Function UnMapTSClient() As Boolean
        UnMapTSClient = -1

        Dim sMTSC_FullPath As String

        Dim bSuccess As Boolean

        Dim myProcess As System.Diagnostics.Process

        Dim colProcessList As System.Diagnostics.Process()

        Dim bMTSC_Already_Running As Boolean = False


        Try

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

            Else

                UnMapTSClient = 1

            End If

        Catch ex As Exception

            WriteToErrorLog("modNetworking", "UnMapTSClient", ex.Message, Erl())

        End Try

    End Function

    ''' <summary>
    ''' Reverse DNS lookup; any failure returns Nothing instead of throwing.
    ''' </summary>
    Public Function get_hostname_from_ip_address(ByVal sIPAddress As String) As String

        Dim sResponse As String

        Try

            sResponse = System.Net.Dns.GetHostEntry(sIPAddress).HostName

        Catch ex As Exception

        End Try

        Return sResponse

    End Function
End Module
