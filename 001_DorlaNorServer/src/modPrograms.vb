''' <summary>
''' Holds the two UNC paths of the settings INI files on the client's redirected C drive, plus the
''' printer, colour and printer-list globals that the tray form fills from the server INI.
''' LoadProgramSettings replaces the paths with values saved under the assembly name in the user's
''' VB registry settings. It then writes them straight back, so the defaults are stored on the first
''' run. It also records the machine's DNS domain name.
''' </summary>
Module modPrograms

    'created 12/23/2015
    Private msModuleName As String = "modProgram"

    'Added 05/05/2016
    Public gsDorlaNor_Client_INI_Path As String = "\\tsclient\c\Zaldatia\DorlaNor\DorlaNor_Client_Settings.ini"
    Public gsDorlaNor_Server_INI_Path As String = "\\tsclient\c\Zaldatia\DorlaNor\DorlaNor_Server_Settings.ini"

    'Added 12/22/2015
    Public gsPrintersOnRemotePC As String = ""
    Public gsSelectedPrinter As String = ""
    Public gbColor As Boolean = False

    'Added 12/22/2015
    Public Function LoadProgramSettings() As Boolean
        Dim b As Boolean = False
        Try
            ' If this lookup throws, the path loading below is skipped and LoadProgramSettings
            ' returns False.
            gsLocalDomainName = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName

            gsDorlaNor_Client_INI_Path = GetSetting(My.Application.Info.AssemblyName, "Settings", "gsDorlaNor_Client_INI_Path", gsDorlaNor_Client_INI_Path)
            gsDorlaNor_Server_INI_Path = GetSetting(My.Application.Info.AssemblyName, "Settings", "gsDorlaNor_Server_INI_Path", gsDorlaNor_Server_INI_Path)
            SaveProgramSettings()
            b = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadProgramSettings", ex.Message, Erl())
        End Try
        Return b
    End Function

    'Added 12/22/2015
    Public Function SaveProgramSettings() As Boolean
        Dim b As Boolean = False
        Try
            SaveSetting(My.Application.Info.AssemblyName, "Settings", "gsDorlaNor_Client_INI_Path", gsDorlaNor_Client_INI_Path)
            SaveSetting(My.Application.Info.AssemblyName, "Settings", "gsDorlaNor_Server_INI_Path", gsDorlaNor_Server_INI_Path)
            b = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SaveProgramSettings", ex.Message, Erl())
        End Try
        Return b
    End Function

    'Added 12/22/2015
    Public Function DoubleQuoteMyPath(ByVal sPath As String) As String
        'if spaces, then enclose in double quotes
        Dim sPath2 As String = sPath
        Try
            ' The path is trimmed only for the test, and the quoted result keeps its original
            ' padding; C:\My Dir comes back wrapped in double quotes, while C:\Dir is returned
            ' unchanged.
            If sPath.Trim.Contains(" ") Then sPath2 = Chr(34) & sPath & Chr(34)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DoubleQuoteMyPath", ex.Message, Erl())
            Return ""
        End Try
        Return sPath2
    End Function

    'Added 12/22/2015
    Private Function MySystem64Bit() As Boolean
        Dim b As Boolean = False
        Try
            ' IntPtr.Size is 8 only in a 64-bit process.
            If IntPtr.Size = 8 Then
                b = True ' 64-bit Windows
            Else
            End If
        Catch ex As Exception
        End Try
        Return b
    End Function

    'Added 01/28/2016
    Public Function MapDriveToClient(sLetter As String, Optional sPath As String = "\\tsclient\c") As Boolean
        Dim b As Boolean = False
        Try
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MapDriveToClient", ex.Message, Erl())
        End Try
        Return b
    End Function

End Module
