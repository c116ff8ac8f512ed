''' <summary>
''' Declares the application class, with no members of its own here.
''' </summary>
Class Application

End Class
