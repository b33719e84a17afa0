Imports System.Collections.ObjectModel

Partial Module compalgebra
    ''' <summary>
    ''' A rational function: numerator n over denominator d, each a product ("prd") of
    ''' polynomials, or a bare polynomial where the caller passes one (display takes either).
    ''' </summary>
    Public Class PolyRat
        Public n As Collection(Of Object)
        Public d As Collection(Of Object)

        Public Sub New()
            n = New Collection(Of Object) : initproduct(n)
            d = New Collection(Of Object) : initproduct(d)
        End Sub
        Public Sub New(ByVal num As Collection(Of Object), ByVal den As Collection(Of Object))
            n = num : d = den
        End Sub
    End Class

    ''' <summary>
    ''' The fraction's display text; with caDisplayRational set by the caller it is a built-up fraction.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Disp(ByVal p As PolyRat) As String
        Return displayRat(p.n, p.d)
    End Function

    ''' <summary>The display text of a polynomial, product or sum.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Disp(ByVal p As Collection(Of Object)) As String
        Return display(p)
    End Function

    ''' <summary>A deep copy, so that changing nested terms leaves the original alone.</summary>
    Public Function Copy(ByVal p As Collection(Of Object)) As Collection(Of Object)
        Return PolyDeepCopy(p)
    End Function

    ''' <summary>Factorises numerator and denominator; the constant factor goes to element 1 of each.</summary>
    Public Sub Factorise(ByRef p As PolyRat)
        p.n = PolyFactorise(p.n) : p.d = PolyFactorise(p.d)
    End Sub

    ''' <summary>Replaces a product of polynomials with the product of its one expanded polynomial.</summary>
    Public Sub Expand(ByRef p As Collection(Of Object))
        p = PolyExpand(p)
    End Sub

    ''' <summary>Cancels the factors common to numerator and denominator.</summary>
    Public Sub CancelDown(ByRef p As PolyRat)
        PolyRatCancelDown(p.n, p.d)
    End Sub

    ''' <summary>Empties a reused collection into a new sum, as initsum builds one.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub NewSum(ByVal p As Collection(Of Object))
        p.Clear() : p.Add("sum")
    End Sub

    ''' <summary>Appends coeff × term to the sum and returns the same sum, so that calls chain.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SumX(ByVal p As Collection(Of Object), ByVal coeff As Integer, ByVal term As String) As Collection(Of Object)
        appendsum(p, CStr(coeff), term)
        Return p
    End Function
End Module
