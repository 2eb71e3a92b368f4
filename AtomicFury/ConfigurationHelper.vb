''' <summary>
''' Declares a class that has no members and does nothing.
''' </summary>
Public Class ConfigurationHelper

End Class
