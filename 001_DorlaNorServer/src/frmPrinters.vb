''' <summary>
''' Lists printers from a delimited global string in a ListView and returns a printer name, either
''' one the user double-clicks in a modal dialog or the one flagged as default. PutPrinterToList
''' rebuilds the list for both public functions. ShowTheForm shows the form and then reads mOK and
''' msPrinter, which only the double-click handler sets. GetDefaultPrinter fills the list without
''' showing it and scans the flag column. Each public function returns False and leaves sText
''' unchanged when nothing is chosen or found, and exceptions are logged rather than raised.
''' </summary>
Public Class frmPrinters

    Private msModuleName As String = "frmPrinters"

    Private mOK As Boolean = False
    Private msPrinter As String = ""

    Public Function GetDefaultPrinter(ByRef sText As String) As Boolean
        'Added 12/22/2015
        Dim b As Boolean = False
        Try
            'Find the default printer
            PutPrinterToList()
            For Each o As ListViewItem In Me.ListView1.Items
                ' SubItems(0) is the item's own text, the third field of a record; a blank or
                ' space-only flag means the printer is not the default.
                If o.SubItems(0).Text.Trim = "" Then
                Else
                    ' SubItems(1) is the printer name; the loop keeps going after a match, so if
                    ' several rows are flagged the last one wins.
                    sText = o.SubItems(1).Text
                    b = True
                    Me.Close()
                End If
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", ex.Message, Erl())
        End Try
        Return b
    End Function

    Public Function ShowTheForm(ByRef sText As String, CallingForm As Form) As Boolean
        Dim b As Boolean = False
        Try
            ' Reset so that closing the dialog without a double-click reports no choice, even
            ' after an earlier selection.
            mOK = False
            msPrinter = sText
            PutPrinterToList()
            ' Blocks until the form closes; mOK is read only after that.
            Me.ShowDialog(CallingForm)
            If mOK = True Then
                b = True
                sText = msPrinter
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", ex.Message, Erl())
        End Try
        Return b
    End Function

    Private Sub PutPrinterToList()
        Try
            ' gsPrintersOnRemotePC has a delimiter to separate each line = "☻"
            ' each line has a ☺ between port, name, and default

            ' given "Brother HL-1110 series☺USB001☺ ☻Microsoft XPS Document Writer☺XPSPort☺ "
            ' output should be "☺" at the end of the line from VB Function ReplacePrinterDelimiter

            ' Example: gsPrintersOnRemotePC = 
            ' "Brother HL-1110 series☺USB001☺ ☻ 
            ' Fax☺sHost:☺ ☻ 
            ' Microsoft XPS Document Writer☺XPSPort☺ ☻ 
            ' OneNote☺nul:☺ ☻ 
            ' OneNote (Desktop)☺nul:☺ ☻ 
            ' OneNote for Windows 10☺Microsoft.Office.OneNote_2001.16327.20050.0_x64__8wekyb3d8bbwe!App☺ "
            Me.ListView1.Items.Clear()
            Dim s As String
            s = gsPrintersOnRemotePC
            If s <> "" Then
                Dim myList() As String = s.Split(New Char() {"☻"c})
                If myList.Length > 0 Then
                    For Each s1 As String In myList
                        Dim strArr() As String
                        strArr = s1.Split(New Char() {"☺"c})
                        ' Records with fewer than three fields are skipped, such as an empty
                        ' segment after a trailing record delimiter.
                        If strArr.Length > 2 Then
                            Dim lvi As New ListViewItem
                            ' Columns become flag, name, port; GetDefaultPrinter and the
                            ' double-click handler both rely on this order.
                            lvi = Me.ListView1.Items.Add(strArr(2))
                            lvi.SubItems.Add(strArr(0))
                            lvi.SubItems.Add(strArr(1))
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "PutPrinterToList", ex.Message, Erl())
        End Try
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        Try
            If Me.ListView1.SelectedItems.Count > 0 Then
                msPrinter = Me.ListView1.SelectedItems(0).SubItems(1).Text
                mOK = True
                Me.Close()
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ListView1_SelectedIndexChanged", ex.Message, Erl())
        End Try
    End Sub

End Class
