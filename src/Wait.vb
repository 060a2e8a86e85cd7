''' <summary>
''' Declares Wait with no members; the start-up test expects no Wait form to be open.
''' </summary>
Public Class Wait

End Class
