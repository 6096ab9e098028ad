''' <summary>
''' Removes every whitespace character (spaces, tabs, line breaks, Unicode spaces) from a string.
''' </summary>
Public Class CommonUtils
    Public Shared Function RemoveWhiteSpacesOfText(ByVal text As String) As String
        ' Nothing as text throws, since LINQ's Where rejects a null source.
        Return New String(text.Where(Function(c) Not Char.IsWhiteSpace(c)).ToArray())
    End Function
End Class
