''' <summary>
''' Holds the machine's domain name, filled by LoadProgramSettings, and a load flag.
''' </summary>
Module modMain
    Public gsLocalDomainName As String
    Public gbLoadSuccess As Boolean = False
End Module
