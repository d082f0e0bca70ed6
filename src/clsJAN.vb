''' <summary>JAN master: the program only creates and releases it.</summary>
Public Class clsJAN

End Class
