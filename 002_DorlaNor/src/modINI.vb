''' <summary>
''' Reads and writes key/value settings in an INI file named after the assembly and kept beside the
''' executable, using the Windows profile-string API. WriteIni passes the section, key and value
''' straight to WritePrivateProfileStringW and ignores its result. ReadIni fills a 1024-character
''' buffer and keeps only as many characters as the API reports copying. A missing key therefore
''' yields the given default, and longer values are cut to fit the buffer. ReadIni_Old does the same
''' against a file path that the caller supplies.
''' </summary>
Module modINI
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Int32

    Private msModuleName As String = "modINI"

    Public gsIniFileName As String = My.Application.Info.DirectoryPath.ToString + "\" + My.Application.Info.AssemblyName + "_Settings.ini"

    Public Sub WriteIni(ByVal Section As String, ByVal ParamName As String, ByVal ParamVal As String)
        Dim VarRet As Integer
        VarRet = WritePrivateProfileString(Section, ParamName, ParamVal, gsIniFileName)
    End Sub

    Public Function ReadIni(ByVal Section As String, ByVal ParamName As String, ByVal ParamDefault As String) As String
        Dim sTemp As String, lVarRet As Long
        sTemp = Space(1024)
        lVarRet = GetPrivateProfileString(Section, ParamName, ParamDefault, sTemp, Len(sTemp), gsIniFileName)
        ReadIni = Left$(sTemp, lVarRet)
    End Function

    Public Function ReadIni_Old(ByVal IniFileName As String, ByVal Section As String, ByVal ParamName As String, ByVal ParamDefault As String) As String
        Dim sTemp As String, lVarRet As Long
        sTemp = Space(1024)
        lVarRet = GetPrivateProfileString(Section, ParamName, ParamDefault, sTemp, Len(sTemp), IniFileName)
        ReadIni_Old = Left$(sTemp, lVarRet)
    End Function
End Module
