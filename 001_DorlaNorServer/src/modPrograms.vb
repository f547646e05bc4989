Module modPrograms
    Public gbColor As Boolean = False
    Public gsDorlaNor_Server_INI_Path As String
    Public gsDorlaNor_Client_INI_Path As String
    Public gsSelectedPrinter As String
    Public gsPrintersOnRemotePC As String
    ''' <summary>
    ''' Paths follow the working directory at call time. Must run before any INI read or write,
    ''' which would otherwise get a Nothing path.
    ''' </summary>
    Public Sub LoadProgramSettings()
        Try
            gsLocalDomainName = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName

            gsDorlaNor_Server_INI_Path = System.Environment.CurrentDirectory & "\DorlaNor_Server.ini"
            gsDorlaNor_Client_INI_Path = System.Environment.CurrentDirectory & "\DorlaNor_Client.ini"
        Catch ex As Exception
            WriteToErrorLog("modPrograms", "LoadProgramSettings", ex.Message, Erl())
        End Try
    End Sub
End Module
