''' <summary>
''' A 2-D vector with whole-number components, as drawn by GDvector2 for the vectors topic.
''' The operators return new vectors, so an operand is never changed.
''' </summary>
Public Class Vector2
    Public x As Integer
    Public y As Integer

    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        Me.x = x : Me.y = y
    End Sub

    ''' <summary>
    ''' The column vector in the array markup of q and an, e.g. 3 over −4 in round brackets.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ModNumeric.printVector2(f(x), f(y))
    End Function

    ''' <summary>
    ''' The point with these coordinates, e.g. "(3, <#minus>4)".
    ''' </summary>
    Public Function Coords() As String
        Return ModNumeric.XYc(x, y)
    End Function

    Public Function MagnitudeSquared() As Integer
        Return x * x + y * y
    End Function

    Public Function Magnitude() As Double
        Return Math.Sqrt(MagnitudeSquared)
    End Function

    ''' <summary>
    ''' True when one vector is a multiple of the other (the 2×2 determinant of the pair is 0).
    ''' </summary>
    Public Function Parallel(ByVal v As Vector2) As Boolean
        Return x * v.y - y * v.x = 0
    End Function

    Public Shared Operator +(ByVal u As Vector2, ByVal v As Vector2) As Vector2
        Return New Vector2(u.x + v.x, u.y + v.y)
    End Operator
    Public Shared Operator -(ByVal u As Vector2, ByVal v As Vector2) As Vector2
        Return New Vector2(u.x - v.x, u.y - v.y)
    End Operator
    Public Shared Operator *(ByVal k As Integer, ByVal v As Vector2) As Vector2
        Return New Vector2(k * v.x, k * v.y)
    End Operator
    Public Shared Operator *(ByVal v As Vector2, ByVal k As Integer) As Vector2
        Return k * v
    End Operator
End Class
