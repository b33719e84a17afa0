''' <summary>
''' Represents fractions as pairs of Decimal numerator and denominator, does arithmetic on them and
''' renders them as tagged markup strings. FractAdd, FractMult and FractPower build a raw result and
''' then pass it through FractCheck, which moves any negative sign to the numerator, and
''' FractCancel, which divides both parts by the highest common factor from FractHcf. The display
''' functions also run FractCheck first. They write a "&lt;#minus&gt;" prefix for negatives, then
''' show a whole number, a tagged or inline fraction, or a mixed number. The Coeff variants drop a
''' bare 1 so it can sit in front of a term.
''' </summary>
Module ModFractions
    Public Structure fraction
        Public numer As Decimal
        Public denom As Decimal
    End Structure

    ''' <summary>
    ''' The Double arguments are converted implicitly into the Decimal fields.
    ''' </summary>
    Public Function ToFract(ByRef a As Double, ByRef b As Double) As fraction
        Dim f1 As fraction
        f1.numer = a
        f1.denom = b
        Return f1
    End Function

    ''' <summary>
    ''' Untyped parameters, so any value is joined as text; uses uppercase tags, unlike fract below,
    ''' which uses lowercase ones.
    ''' </summary>
    Public Function FractBig(ByRef a, ByRef b) As String
        Return "<F(>" & a & "<F\>" & b & "<F)>"
    End Function

    Public Function fract(ByRef a, ByRef b) As String
        Return "<f(>" & a & "<f\>" & b & "<f)>"
    End Function

    Public Function FractDisplayVIS(ByRef f1 As fraction) As String
        Dim result As String
        Dim f2 As fraction
        f2 = FractCheck(f1)
        If f2.numer < 0 Then
            result = "<#minus>"
        Else
            result = ""
        End If
        f2.numer = Math.Abs(f2.numer)
        ' Whole results print as a number, so 6/3 gives "2". The fraction is not reduced here, so
        ' 6/4 gives fract(6,4). A zero denominator makes Decimal Mod throw a
        ' DivideByZeroException.
        If f2.numer Mod f2.denom = 0 Then
            result &= f2.numer / f2.denom
        Else
            result &= fract(f2.numer, f2.denom)
        End If
        Return result
    End Function

    Public Function FractDisplayVISinline(ByRef f1 As fraction) As String
        Dim f2 As fraction
        Dim result As String
        f2 = FractCheck(f1)
        If f2.numer < 0 Then
            result = "<#minus>"
        Else
            result = ""
        End If
        f2.numer = Math.Abs(f2.numer)
        If f2.numer Mod f2.denom = 0 Then
            result &= f2.numer / f2.denom
        Else
            ' Same as FractDisplayVIS, but non-whole values print as plain "a/b" text.
            result &= f2.numer & "/" & f2.denom
        End If

        Return result
    End Function

    Public Function FractDisplayMS(ByRef f1 As fraction) As String
        Dim result As String
        Dim f2 As fraction
        Dim remainder As Decimal
        f2 = FractCheck(f1)
        If f2.numer < 0 Then
            result = "<#minus>"
        Else
            result = ""
        End If
        f2.numer = Math.Abs(f2.numer)
        If f2.numer >= f2.denom Then
            ' This is the mixed-number path, where integer division gives the whole part. For 7/2
            ' the whole part is 3 and the remainder is 1, giving "3" followed by fract(1,2).
            result &= Convert.ToInt64(f2.numer) \ Convert.ToInt64(f2.denom)
            remainder = f2.numer Mod f2.denom
            If remainder > 0 Then
                result &= fract(remainder, f2.denom)
            End If
        Else
            If f2.numer = 0 Then
                ' A zero numerator can't be negative after FractCheck, so the result was empty and
                ' is simply set to "0".
                result = "0"
            Else
                result &= fract(f2.numer, f2.denom)
            End If

        End If
        Return result
    End Function

    Public Function FractDisplayMSCoeff(ByRef f1 As fraction) As String
        Dim result As String
        result = FractDisplayMS(f1)
        ' A unit coefficient is hidden, so 1 gives "" and -1 gives just "<#minus>".
        If result = "1" Then
            result = ""
        End If
        If result = "<#minus>" & 1 Then
            result = "<#minus>"
        End If
        Return result
    End Function

    Public Function FractDisplayVISCoeff(ByRef f1 As fraction) As String
        Dim result As String
        result = FractDisplayVIS(f1)
        If result = "1" Then
            result = ""
        End If
        If result = "<#minus>" & 1 Then
            result = "<#minus>"
        End If
        Return result
    End Function

    Public Function FractCheck(ByRef f1 As fraction) As fraction
        Dim f2 As fraction
        f2 = f1
        ' Keeps the denominator non-negative, so 3/-4 becomes -3/4.
        If f1.denom < 0 Then
            f2.denom = -f1.denom
            f2.numer = -f1.numer
        End If
        Return f2
    End Function

    Public Function FractAdd(ByRef f1 As fraction, ByRef f2 As fraction) As fraction
        Dim f3 As fraction
        ' Uses cross multiplication, so 1/2 + 1/3 gives 5/6. Then 1/2 + 1/2 gives 4/4, which
        ' cancels to 1/1.
        f3.denom = f1.denom * f2.denom
        f3.numer = f1.numer * f2.denom + f2.numer * f1.denom
        f3 = FractCancel(FractCheck(f3))
        Return f3
    End Function

    Public Function FractMult(ByRef f1 As fraction, ByRef f2 As fraction) As fraction
        Dim f3 As fraction
        f3.numer = f1.numer * f2.numer
        f3.denom = f1.denom * f2.denom
        f3 = FractCancel(FractCheck(f3))
        Return f3
    End Function

    Public Function FractPower(ByRef f1 As fraction, n As Integer) As fraction
        Dim f2 As fraction
        ' Math.Pow works on Double, so the parts convert to Double and back. An n of 0 gives 1/1.
        f2.numer = Math.Pow(f1.numer, Math.Abs(n))
        f2.denom = Math.Pow(f1.denom, Math.Abs(n))
        If n < 0 Then
            'if power negative, swap f2 numerator and denominator
            swap(f2.numer, f2.denom)
        End If
        Return FractCancel(FractCheck(f2))
    End Function

    Public Function FractCancel(ByRef f1 As fraction) As fraction
        Dim f2 As fraction
        Dim ct As Decimal
        ' If both parts are zero the HCF is zero and the division below throws. Negating ct for a
        ' negative denominator makes 6/-4 come out as -3/2.
        ct = FractHcf(f1.denom, f1.numer)
        If f1.denom < 0 Then ct = -ct
        f2.denom = f1.denom / ct
        f2.numer = f1.numer / ct
        Return f2
    End Function

    ''' <summary>
    ''' Runs Euclid's algorithm on absolute values. For example (4,6) goes to (6,4), then (4,2),
    ''' then (2,0), giving 2. A zero argument returns the other value.
    ''' </summary>
    Public Function FractHcf(a As Decimal, b As Decimal) As Decimal
        a = Math.Abs(a)
        b = Math.Abs(b)
        If a < b Then
            swap(a, b)
        End If
        If b = 0 Then
            Return (a)
        Else
            Return FractHcf(b, a Mod b)
        End If
    End Function
End Module
