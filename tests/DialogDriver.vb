Imports System.Windows.Forms

Friend Module DialogDriver
    ' Acts on a modal dialog from inside its modal loop, as the user would, once oOpen shows it.
    Friend Sub WhileDialogIsOpen(Of T As Form)(oDialog As T, oAction As Action(Of T), oOpen As Action)
        Using oTimer As New Timer() With {.Interval = 100}
            AddHandler oTimer.Tick, Sub()
                                        If oDialog.Visible Then oTimer.Stop() : oAction(oDialog)
                                    End Sub
            oTimer.Start()
            oOpen()
        End Using
    End Sub
End Module
