''' <summary>
''' A 2×2 matrix of whole numbers, given in row order (a b / c d), for the matrices topic.
''' </summary>
Public Class Matrix2
    Private a, b, c, d As Integer

    Public Sub New(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer)
        Me.a = a : Me.b = b : Me.c = c : Me.d = d
    End Sub

    Public Function Det() As Integer
        Return a * d - b * c
    End Function

    ''' <summary>ad − bc with the numbers put in, e.g. "2<#times>5 <#minus> 3<#times>(<#minus>1)".</summary>
    Public Function DetWorking() As String
        Return negbra(a) & "<#times>" & negbra(d) & Minus & negbra(b) & "<#times>" & negbra(c)
    End Function

    ''' <summary>The product with each entry written as its row-by-column sum.</summary>
    Public Function MultWorking(ByVal m As Matrix2) As String
        Return ModNumeric.Matrix_2(RowCol(a, b, m.a, m.c), RowCol(a, b, m.b, m.d), RowCol(c, d, m.a, m.c), RowCol(c, d, m.b, m.d))
    End Function

    ''' <summary>p×r + q×s with negatives bracketed: one entry of a matrix product.</summary>
    Friend Shared Function RowCol(ByVal p As Integer, ByVal q As Integer, ByVal r As Integer, ByVal s As Integer) As String
        Return negbra(p) & "<#times>" & negbra(r) & Plus & negbra(q) & "<#times>" & negbra(s)
    End Function

    ''' <summary>The adjugate (d, −b; −c, a): the inverse times the determinant.</summary>
    Public Function InverseTimesDet() As Matrix2
        Return New Matrix2(d, -b, -c, a)
    End Function

    Public Overrides Function ToString() As String
        Return ModNumeric.Matrix_2(f(a), f(b), f(c), f(d))
    End Function

    Public Shared Operator +(ByVal m As Matrix2, ByVal n As Matrix2) As Matrix2
        Return New Matrix2(m.a + n.a, m.b + n.b, m.c + n.c, m.d + n.d)
    End Operator
    Public Shared Operator -(ByVal m As Matrix2, ByVal n As Matrix2) As Matrix2
        Return New Matrix2(m.a - n.a, m.b - n.b, m.c - n.c, m.d - n.d)
    End Operator
    Public Shared Operator *(ByVal k As Integer, ByVal m As Matrix2) As Matrix2
        Return New Matrix2(k * m.a, k * m.b, k * m.c, k * m.d)
    End Operator
    Public Shared Operator *(ByVal m As Matrix2, ByVal n As Matrix2) As Matrix2
        Return New Matrix2(m.a * n.a + m.b * n.c, m.a * n.b + m.b * n.d, m.c * n.a + m.d * n.c, m.c * n.b + m.d * n.d)
    End Operator
End Class

''' <summary>
''' A 3×3 matrix of whole numbers, given in row order, for the matrices topic.
''' </summary>
Public Class Matrix3
    ''' <summary>e(row, column), from 0.</summary>
    Private e(2, 2) As Integer

    Public Sub New(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer, ByVal e As Integer,
                   ByVal f As Integer, ByVal g As Integer, ByVal h As Integer, ByVal i As Integer)
        Dim v() As Integer = {a, b, c, d, e, f, g, h, i}
        For k As Integer = 0 To 8
            Me.e(k \ 3, k Mod 3) = v(k)
        Next
    End Sub

    Private Shared Function FromArray(ByVal v(,) As Integer) As Matrix3
        Return New Matrix3(v(0, 0), v(0, 1), v(0, 2), v(1, 0), v(1, 1), v(1, 2), v(2, 0), v(2, 1), v(2, 2))
    End Function

    ''' <summary>The 2×2 minor left when row r and column c are struck out, as a Matrix2.</summary>
    Private Function Minor(ByVal r As Integer, ByVal c As Integer) As Matrix2
        Dim r1 = If(r = 0, 1, 0), r2 = If(r = 2, 1, 2), c1 = If(c = 0, 1, 0), c2 = If(c = 2, 1, 2)
        Return New Matrix2(e(r1, c1), e(r1, c2), e(r2, c1), e(r2, c2))
    End Function

    ''' <summary>Expansion along the first row.</summary>
    Public Function Det() As Integer
        Return e(0, 0) * Minor(0, 0).Det - e(0, 1) * Minor(0, 1).Det + e(0, 2) * Minor(0, 2).Det
    End Function

    ''' <summary>The first-row expansion with the numbers of each 2×2 minor put in.</summary>
    Public Function DetWorkingLong() As String
        Return negbra(e(0, 0)) & "(" & Minor(0, 0).DetWorking & ")" & Minus & negbra(e(0, 1)) & "(" & Minor(0, 1).DetWorking & ")" &
            Plus & negbra(e(0, 2)) & "(" & Minor(0, 2).DetWorking & ")"
    End Function

    ''' <summary>The first-row expansion with each 2×2 minor worked out.</summary>
    Public Function DetWorkingShort() As String
        Return negbra(e(0, 0)) & "(" & f(Minor(0, 0).Det) & ")" & Minus & negbra(e(0, 1)) & "(" & f(Minor(0, 1).Det) & ")" &
            Plus & negbra(e(0, 2)) & "(" & f(Minor(0, 2).Det) & ")"
    End Function

    ''' <summary>The product with each entry written as its row-by-column sum.</summary>
    Public Function MultWorking(ByVal m As Matrix3) As String
        Dim s(2, 2) As String
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                s(r, c) = Matrix2.RowCol(e(r, 0), e(r, 1), m.e(0, c), m.e(1, c)) & Plus & negbra(e(r, 2)) & "<#times>" & negbra(m.e(2, c))
            Next
        Next
        Return ModNumeric.Matrix_3(s(0, 0), s(0, 1), s(0, 2), s(1, 0), s(1, 1), s(1, 2), s(2, 0), s(2, 1), s(2, 2))
    End Function

    ''' <summary>The matrix of cofactors: each minor's determinant with the chequerboard sign.</summary>
    Public Function Cofactor() As Matrix3
        Dim v(2, 2) As Integer
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                v(r, c) = If((r + c) Mod 2 = 0, 1, -1) * Minor(r, c).Det
            Next
        Next
        Return FromArray(v)
    End Function

    Public Function Transpose() As Matrix3
        Dim v(2, 2) As Integer
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                v(r, c) = e(c, r)
            Next
        Next
        Return FromArray(v)
    End Function

    ''' <summary>The adjugate (the transposed cofactors): the inverse times the determinant.</summary>
    Public Function InverseTimesDet() As Matrix3
        Return Cofactor.Transpose
    End Function

    ''' <summary>A singular matrix made from this one: the third row becomes the sum of the first two.</summary>
    Public Function MakeSingular() As Matrix3
        Dim v(2, 2) As Integer
        For c As Integer = 0 To 2
            v(0, c) = e(0, c) : v(1, c) = e(1, c) : v(2, c) = e(0, c) + e(1, c)
        Next
        Return FromArray(v)
    End Function

    Public Overrides Function ToString() As String
        Return ModNumeric.Matrix_3(f(e(0, 0)), f(e(0, 1)), f(e(0, 2)), f(e(1, 0)), f(e(1, 1)), f(e(1, 2)), f(e(2, 0)), f(e(2, 1)), f(e(2, 2)))
    End Function

    Private Shared Function Combine(ByVal m As Matrix3, ByVal j As Integer, ByVal n As Matrix3, ByVal k As Integer) As Matrix3
        Dim v(2, 2) As Integer
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                v(r, c) = j * m.e(r, c) + If(n Is Nothing, 0, k * n.e(r, c))
            Next
        Next
        Return FromArray(v)
    End Function
    Public Shared Operator +(ByVal m As Matrix3, ByVal n As Matrix3) As Matrix3
        Return Combine(m, 1, n, 1)
    End Operator
    Public Shared Operator -(ByVal m As Matrix3, ByVal n As Matrix3) As Matrix3
        Return Combine(m, 1, n, -1)
    End Operator
    Public Shared Operator *(ByVal k As Integer, ByVal m As Matrix3) As Matrix3
        Return Combine(m, k, Nothing, 0)
    End Operator
    Public Shared Operator *(ByVal m As Matrix3, ByVal n As Matrix3) As Matrix3
        Dim v(2, 2) As Integer
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                v(r, c) = m.e(r, 0) * n.e(0, c) + m.e(r, 1) * n.e(1, c) + m.e(r, 2) * n.e(2, c)
            Next
        Next
        Return FromArray(v)
    End Operator
End Class
