''' <summary>
''' Declares an empty standard module; it holds no members at all.
''' </summary>
Module Module1

End Module
