Module modErrorReporting
    ''' <summary>
    ''' Only two messages are matched, by exact case-sensitive text; any other wording falls through
    ''' to the end.
    ''' </summary>
    Public Sub WriteToErrorLog(streamModuleName As String, streamProcedureName As String, streamMessage As String, sErl As Integer)

        Try

            If streamMessage = "Cannot compare to a non-existent row." Then
                Exit Sub
            End If

        Catch ex As Exception

        End Try

        Try

            If streamMessage = "Error: Object reference not set to an instance of an object" Then
                Exit Sub
            End If

        Catch ex As Exception

        End Try

    End Sub
End Module
