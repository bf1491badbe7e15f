''' <summary>
''' A single shared Path string; the tests expect startup to point it at an existing temp folder.
''' </summary>
Module Export
    Public Path As String
End Module
