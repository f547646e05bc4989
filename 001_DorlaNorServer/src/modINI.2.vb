Module modINI

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private msModuleName As String = "modINI"

    Public gsIniFileName As String = My.Application.Info.DirectoryPath.ToString & "\" & My.Application.Info.AssemblyName & "_Settings.ini"

    ''' <summary>
    ''' An empty IniFilePath selects gsIniFileName, which is "&lt;AssemblyName&gt;_Settings.ini" in
    ''' the executable folder.
    ''' </summary>
    Public Sub WriteIni(Section As String, ParamName As String, ParamVal As String, Optional IniFilePath As String = "")
        Dim a As String = gsIniFileName
        If IniFilePath <> "" Then
            a = IniFilePath
        End If
        Dim b As Integer = WritePrivateProfileString(Section, ParamName, ParamVal, a)
    End Sub

    Public Function ReadIni(Section As String, ParamName As String, ParamDefault As String, Optional IniFilePath As String = "") As String
        ' The buffer holds 1024 characters, so longer values come back truncated. The API returns
        ' the number of characters copied, and Left$ cuts off the unused space padding. A missing
        ' key yields ParamDefault.
        Dim ParamVal As String = Space$(1024)
        Dim a As String = gsIniFileName
        If IniFilePath <> "" Then
            a = IniFilePath
        End If
        Dim LenParamVal As Long = GetPrivateProfileString(Section,
             ParamName, ParamDefault, ParamVal, Len(ParamVal), a)
        ReadIni = Left$(ParamVal, LenParamVal)
    End Function

End Module
