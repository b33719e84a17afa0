''' <summary>
''' Holds a string array together with two integer properties named pointer and ubound.
''' </summary>
Public Class Ditems
    Public Property pointer As Int32
    Public Property ubound As Int32
    Public Property entry() As String()
End Class
