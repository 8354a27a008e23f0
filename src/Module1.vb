''' <summary>
''' Holds one public string that any code in the project can read or set; it is Nothing until
''' something assigns it.
''' </summary>
Module Module1
    Public lErrorFile As String

End Module
