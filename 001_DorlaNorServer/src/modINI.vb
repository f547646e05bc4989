Module modINI
    Private msModuleName As String = "modINI"

    Public gsIniFileName As String = My.Application.Info.DirectoryPath.ToString & "\" & My.Application.Info.AssemblyName & "_Settings.ini"

    ''' <summary>
    ''' Returns True once the file is rewritten; any exception, a missing file included, is
    ''' swallowed and yields False.
    ''' </summary>
    Function WriteIni(ByVal Section As String, ByVal Key As String, ByVal Value As String _
                , ByVal sInitFullPath As String) As Boolean
        'Writes a value to a specific section and key in an INI file.

        'sInitFullPath must include path and filename for the INI file

        Dim bResponse As Boolean = False

        Dim i As Integer

        Dim bKeyExists As Boolean = False
        Dim bInSection As Boolean = False

        Try

            ' Only a line that starts with Key= inside the given section counts as existing.
            For Each line As String In System.IO.File.ReadAllLines(sInitFullPath)
                If line.StartsWith("[") Then bInSection = (line = "[" + Section + "]")
                If bInSection AndAlso line.StartsWith(Key + "=") Then bKeyExists = True : Exit For
            Next

            If Not bKeyExists Then

                Section = "[" + Section + "]"
                Dim lines As New List(Of String)(System.IO.File.ReadAllLines(sInitFullPath))

                For i = 0 To lines.Count - 1
                    ' Inserts under every line equal to the header; without a matching header the
                    ' file is rewritten unchanged.
                    If lines(i) = Section Then lines.Insert(i + 1, Key + "=" + Value)
                Next i

                System.IO.File.WriteAllLines(sInitFullPath, lines.ToArray)

            Else

                Section = "[" + Section + "]"

                Dim lines As New List(Of String)(System.IO.File.ReadAllLines(sInitFullPath))

                i = 0
                bInSection = False

                For i = 0 To lines.Count - 1
                    ' Only the first line starting with Key= in the given section is replaced.
                    If lines(i).StartsWith("[") Then bInSection = (lines(i) = Section)
                    If bInSection AndAlso lines(i).StartsWith(Key + "=") Then
                        lines(i) = Key + "=" + Value
                        Exit For
                    End If
                Next i

                System.IO.File.WriteAllLines(sInitFullPath, lines.ToArray)

            End If

            bResponse = True

        Catch

        End Try

        Return bResponse

    End Function

    ''' <summary>
    ''' The first line in Section whose text before '=' equals Key wins. Value is returned
    ''' when the key is absent or the file cannot be read.
    ''' </summary>
    Function ReadIni(ByVal Section As String, ByVal Key As String, ByVal Value As String _
                 , ByVal sInitFullPath As String) As String

        Dim sLine As String
        Dim sLineArray() As String

        Dim bKeyFound As Boolean
        Dim bInSection As Boolean = False

        Dim sValue As String

        Try

            For Each sLine In System.IO.File.ReadAllLines(sInitFullPath)

                If sLine.StartsWith("[") Then bInSection = (sLine = "[" + Section + "]")
                sLineArray = sLine.Split(New Char() {"="c})

                If bInSection AndAlso sLineArray(0) = Key Then
                    ' Text after a second '=' is dropped: "a=b=c" yields "b". A bare line equal to
                    ' Key throws here and Value is returned.
                    sValue = sLineArray(1)
                    bKeyFound = True
                    Exit For
                End If
            Next

        Catch

        End Try

        If bKeyFound Then
            Return sValue
        Else
            Return Value
        End If

    End Function
End Module
