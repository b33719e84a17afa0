Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Collections.ObjectModel

Module compalgebra
    ''' <summary>
    ''' The mode is chosen from the sign text in a coefficient: "-" gives Sub, "+-" gives AddNeg,
    ''' "--" gives SubNeg, and anything else gives Add.
    ''' </summary>
    Enum caAddMode As Integer
        caAdd = 1
        caSub = 2
        caAddNeg = 3
        caSubNeg = 4
    End Enum
    ''' <summary>
    ''' These switches are module-wide and change the output of display, evaluate and the working
    ''' functions for every later call.
    ''' </summary>
    Public caDisplayReciprocals As Boolean
    Public caDisplayMixedFract As Boolean
    Public caDisplayRoots As Boolean
    Public caDisplayRational As Boolean

    ''' <summary>
    ''' The stream and formatter are shared by every PolyDeepCopy call.
    ''' </summary>
    Private stream As New MemoryStream() 'For deepcopy
    Private formatter As New BinaryFormatter() 'For deepcopy

    Public Function caRat(ByRef obj1 As Object, ByRef obj2 As Object) As Collection(Of Object)
        Dim newobj As New Collection(Of Object)
        initproduct(newobj)
        ' Index 1 marks the numerator and index -1 the denominator. Unlike caPrd, element 0 stays
        ' exactly "prd".
        appendproduct(newobj, obj1, "1")
        appendproduct(newobj, obj2, "-1")
        Return newobj
    End Function

    '--------------------------------------------------------------------------------------------'
    '-- ca functions return an object which is a collection.                                          --'
    '-- Element 0 of the collection identifies whether it is a polynomial, sum or product  --'
    '-- it is given the name "prd", "pol" or "sum".                                         --'
    '--                                                                                                           --'
    '-- If the object is a polynomial then                                             --'
    '--   Element 1 is a string giving the variable - it is given the name "var"     --'
    '--   remainder of elements etc. are terms of polynomail in descending order.        --'
    '--   Each term is a collection of the coefficient and index                               --'
    '--   eg ca((9,10),"x","2") returns a collection which can be used to                  --'
    '--   display 9x^2+10                                                                               --'
    '--                                                                                                           --'
    '--  If the object is a Sum then                                                          --'
    '--                                        -----                                                          --'
    '--  eg                                         )       ax   + by =  k                           --'
    '--                                        -----                                                          --'
    '--  it is a collection of objects.                                                       --'
    '--   Typically, the objects will be products or polynomials.                           --'
    '--                                                                                                           --'
    '--  If the object is a product of polys (typically used to                               --'
    '--  express a quadratic.                                                                    --'
    '--                                                                                                           -- '
    '-- where there are  only two values  ca assumes it's the coeff and index         --'
    '-- where there are two brackets it assumes first one is coeff and 2nd var    --'
    '-- a 2nd optional parameter, index specifies the power for this variable    --'
    '--------------------------------------------------------------------------------------------'

    '-- -------------------------------------------------------------------'
    '--   A polynomial is stored as a Collection of objects                -- '
    '--   element 0 is the variable represented as a string                 -- '
    '--   elements 1 to end of collection are terms in descending order     -- '
    '--   of the variable. Each term is a collection containing coeffs     -- '
    '--   and index as numbers represented as strings                        -- '
    '-- -------------------------------------------------------------------- ' 
    Public Function caCubic(ByRef var As String, ByVal coeff3 As String, ByVal coeff2 As String, _
                      ByVal coeff1 As String, ByVal coeff0 As String) As Collection(Of Object)
        ' Val reads a coefficient that does not start with a number as 0, so such a leading
        ' coefficient is dropped like a zero. Passing down the chain keeps the leading term
        ' non-zero. For example, caQuartic(x,0,0,2,1,3) gives 2x^2+x+3.
        If Val(coeff3) = 0 Then
            Return caQ(var, coeff2, coeff1, coeff0)
        End If
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff3, "3")
        appendpolyterm(newpoly, coeff2, "2")
        appendpolyterm(newpoly, coeff1, "1")
        appendpolyterm(newpoly, coeff0, "0")
        Return newpoly
    End Function
    Public Function caQuartic(ByRef var As String, ByVal coeff4 As String, ByVal coeff3 As String, _
                      ByVal coeff2 As String, ByVal coeff1 As String, ByVal coeff0 As String) As Collection(Of Object)
        If Val(coeff4) = 0 Then
            Return caCubic(var, coeff3, coeff2, coeff1, coeff0)
        End If
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff4, "4")
        appendpolyterm(newpoly, coeff3, "3")
        appendpolyterm(newpoly, coeff2, "2")
        appendpolyterm(newpoly, coeff1, "1")
        appendpolyterm(newpoly, coeff0, "0")
        Return newpoly
    End Function
    Public Function caQ(ByRef var As String, ByVal coeff2 As String, _
                      ByVal coeff1 As String, ByVal coeff0 As String) As Collection(Of Object)
        ' Here coeff2 is already non-zero, so only the first part of the test below can hold,
        ' which happens when the quadratic is a single term.
        If Val(coeff2) = 0 Then
            Return caL(var, coeff1, coeff0)
        End If
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff2, "2")
        appendpolyterm(newpoly, coeff1, "1")
        appendpolyterm(newpoly, coeff0, "0")
        'if all but one coeff are 0 then add flag
        If (Val(coeff1) = 0 And Val(coeff0) = 0) Or (Val(coeff2) = 0 And Val(coeff0) = 0) Or (Val(coeff2) = 0 And Val(coeff1) = 0) Then
            ' The "1" suffix turns "pol" into "pol1". It marks a single-term polynomial that
            ' display may show without brackets inside a product.
            newpoly(0) &= "1"
        End If
        Return newpoly
    End Function


    Public Function caL(ByRef var As String, ByVal coeff1 As String, ByVal coeff0 As String) As Collection(Of Object)
        ' caC is the end of the chain, and a zero constant is kept as a zero term.
        If Val(coeff1) = 0 Then
            Return caC(var, coeff0)
        End If
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff1, "1")
        appendpolyterm(newpoly, coeff0, "0")
        'if a coeff is 0 then add flag
        If Val(coeff1) = 0 Or Val(coeff0) = 0 Then
            ' coeff1 is non-zero here, so the flag is set only when the constant is 0.
            newpoly(0) &= "1"
        End If

        Return newpoly
    End Function

    Public Function caC(ByRef var As String, ByVal coeff0 As String) As Collection(Of Object)
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff0, "0")
        ' A constant is always a single term, so it is always flagged.
        newpoly(0) &= "1"

        Return newpoly

    End Function


    Public Function caRecip(ByRef var As String, ByVal coeff0 As String) As Collection(Of Object)
        ' A zero coefficient gives the constant 0 rather than a reciprocal term.
        If Val(coeff0) = 0 Then
            Return caC(var, coeff0)
        End If
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff0, "-1")

        Return newpoly
    End Function
    Public Function caRecipSq(ByRef var As String, ByVal coeff0 As String) As Collection(Of Object)
        If Val(coeff0) = 0 Then
            Return caC(var, coeff0)
        End If
        'Declare new polynomial object
        Dim newpoly As New Collection(Of Object)

        initpoly(newpoly, var)
        appendpolyterm(newpoly, coeff0, "-2")

        Return newpoly
    End Function

    '---------------------------------------------------------------------'
    '   Represents a product.                                            -- '
    '   Elements 1 to end show objects and indices                          '
    '---------------------------------------------------------------------' 
    Public Function caPrd(ByRef obj1 As Object, ByRef obj2 As Object, _
                        Optional ByVal index1 As String = "1", _
                        Optional ByVal index2 As String = "1") As Collection(Of Object)

        'Declare new object
        Dim newobj As New Collection(Of Object)
        initproduct(newobj)
        appendproduct(newobj, obj1, index1)
        appendproduct(newobj, obj2, index2)
        ' Element 0 becomes "prd1". Tests using Like "prd*" still match it, but exact comparisons
        ' with "prd", as in the sum display, do not.
        newobj(0) &= "1"
        Return newobj

    End Function

    Public Function caPrd3(ByRef obj1 As Object, ByRef obj2 As Object, ByRef obj3 As Object, _
                        Optional ByVal index1 As String = "1", _
                        Optional ByVal index2 As String = "1", _
                        Optional ByVal index3 As String = "1") As Collection(Of Object)
        'Declare new object
        Dim newobj As New Collection(Of Object)
        initproduct(newobj)
        appendproduct(newobj, obj1, index1)
        appendproduct(newobj, obj2, index2)
        appendproduct(newobj, obj3, index3)
        newobj(0) &= "1"
        Return newobj

    End Function
    Public Function caPrd4(ByRef obj1 As Object, ByRef obj2 As Object, ByRef obj3 As Object, ByRef obj4 As Object, _
                     Optional ByVal index1 As String = "1", _
                     Optional ByVal index2 As String = "1", _
                     Optional ByVal index3 As String = "1", _
                     Optional ByVal index4 As String = "1") As Collection(Of Object)
        'Declare new object
        Dim newobj As New Collection(Of Object)
        initproduct(newobj)
        appendproduct(newobj, obj1, index1)
        appendproduct(newobj, obj2, index2)
        appendproduct(newobj, obj3, index3)
        appendproduct(newobj, obj4, index4)
        newobj(0) &= "1"
        Return newobj

    End Function
    Public Function caPrd5(ByRef obj1 As Object, ByRef obj2 As Object, ByRef obj3 As Object, ByRef obj4 As Object, ByRef obj5 As Object, _
                          Optional ByVal index1 As String = "1", _
                          Optional ByVal index2 As String = "1", _
                          Optional ByVal index3 As String = "1", _
                          Optional ByVal index4 As String = "1", _
                          Optional ByVal index5 As String = "1") As Collection(Of Object)
        'Declare new object
        Dim newobj As New Collection(Of Object)
        initproduct(newobj)
        appendproduct(newobj, obj1, index1)
        appendproduct(newobj, obj2, index2)
        appendproduct(newobj, obj3, index3)
        appendproduct(newobj, obj4, index4)
        appendproduct(newobj, obj5, index5)

        newobj(0) &= "1"
        Return newobj

    End Function
    Public Function caPow(ByRef obj1 As Object, _
                           Optional ByVal index1 As String = "1") As Collection(Of Object)
        'Declare new object
        Dim newobj As New Collection(Of Object)
        initproduct(newobj)
        appendproduct(newobj, obj1, index1)

        newobj(0) &= "1"
        Return newobj

    End Function
    '------------------------------------------------------------------------------'
    '-     Factorises a product of polynomials into products like x(x+2)(x-7)      -'
    '-     Element 0 of each sub- object contains "prd" to identify it as a product    -'
    '-     It's then split again into subsubobjects a,b                                          -'
    '------------------------------------------------------------------------------'
    Public Function PolyFactorise(ByRef p As Collection(Of Object)) As Collection(Of Object)

        Dim i As Integer, j As Integer
        Dim a As Integer, b As Integer, c As Integer
        Dim deg As Integer
        Dim q As Integer
        Dim br As Integer
        Dim var As String = ""
        Dim r As Integer, s As Integer
        Dim flag As Boolean
        Dim p1 As New Collection(Of Object)
        Dim p2 As New Collection(Of Object)
        Dim grid(30, 5) As String
        Dim index As Integer
        Dim discrim As Integer, aa As Integer, aa2 As Integer, b1 As Integer, b2 As Integer
        Dim common As Integer
        Dim elemq As String
        Dim elem As Object

        initproduct(p1)
        'Initial check that p is a product of polynomials
        If p(0) Like "prd*" Then
            For i = 1 To p.Count - 1
                If Not p(i)(0)(0) Like "pol*" Then
                    MsgBox("polynomial factorise error - not product of polynomials")
                    ' Here the caller's p is returned unchanged.
                    Return p
                End If
            Next

            ' Work on a deep copy so that dividing out the common factor below leaves the caller's
            ' coefficients unchanged.
            p2 = PolyDeepCopy(p)
            '------------------------------------------------
            '----First factorise out the constant in front-----
            '------------------------------------------------
            s = 1
            ' For each factor, r is the highest common factor of its non-zero coefficients,
            ' carrying the sign of the first one. s gathers r^index over all factors. For example,
            ' (2x+4)^2 gives r = 2, the factor becomes x+2 and s becomes 4.
            For i = 1 To p2.Count - 1
                flag = True
                q = Val(p2(i)(1)) 'Get the index of the polynomial part of this term
                var = p2(i)(0)(1)
                'Find hcf of all coefficients of this polynomial part as a massive integer
                br = p2(i)(0).count - 1
                For j = 2 To br
                    a = p2(i)(0)(j)(0)
                    If a <> 0 Then
                        If flag Then
                            r = a
                            flag = False
                        Else
                            r = hcf(Math.Abs(r), Math.Abs(a)) * Math.Sign(r)
                        End If
                    End If
                Next
                'If all coefficients were 0 then make sure r=0
                If flag Then r = 0
                ' If every coefficient was zero, r is 0 and s becomes 0 for the whole product.
                s *= r ^ q
                'Divide all terms by R
                If r <> 0 Then
                    br = p2(i)(0).count - 1
                    For j = 2 To br
                        p2(i)(0)(j)(0) /= r
                    Next
                End If
            Next

            '------------------------------
            '-- Put the constant into row 0 of grid           -----
            '------------------------------
            grid(0, 0) = "0:" & s
            ' Row 0 always holds the constant with index 1, so the result always starts with a
            ' constant factor, even when that constant is 1.
            grid(0, 1) = 1
            grid(0, 2) = s

            ' Row 1 is kept for the bare factor x (key "1:0:1") with index 0. An x factor then
            ' merges into this row and is listed straight after the constant. If no x appears, the
            ' index stays 0 and the build loop skips the row.
            grid(1, 0) = "1:" & 0 & ":" & 1
            grid(1, 1) = 0
            grid(1, 2) = 0
            grid(1, 3) = 1

            '-------------------------------------------------------------
            '-- Now factorise Quadratic and linear factors into grid      -'
            '--   Do this from the polynomial part of p2(i)(0)           -'
            '--  grid(i,0) contains the type of the unknown part which       -'
            '--     can be linear, quadratic(both real roots) and (real repeated) twice    -'
            '--  grid(i,1) contains the index on the object            -'
            '--  grid(i,2 and above) contains the unknown part parameters   -'
            '--      for linear    -       x:r where r is the real root     -'
            '--      for quadratic - x2:r1:r2 where r1 and r2 and real roots  -'
            '------------------------------------------------------------
            index = 2

            For i = 1 To p2.Count - 1
                ' This expects each polynomial to list its leading term at element 2, followed by
                ' every lower power down to the constant, as caQ and caL build them. A quadratic
                ' needs elements 3 and 4 present.
                a = p2(i)(0)(2)(0) : deg = p2(i)(0)(2)(1) 'leading coeff and its index
                ' A factor of degree 3 or more matches neither branch below, so after the message
                ' it is kept whole: a row of type 3 holds its place in p2.
                If deg > 2 Then
                    MsgBox("Polynomial factorise error - can't do cubics and above")
                    grid(index, 0) = "3:" & i : grid(index, 1) = p2(i)(1) : grid(index, 2) = i : index += 1
                End If

                'Quadratic
                If a <> 0 And deg = 2 Then
                    b = p2(i)(0)(3)(0)
                    c = p2(i)(0)(4)(0)
                    aa = a
                    aa2 = a
                    ' A negative discriminant gives a NaN square root, and NaN never equals
                    ' Int(NaN), so such quadratics are kept whole below.
                    discrim = b * b - 4 * a * c

                    'keep as a quadratic if the discriminant is not a perfect square
                    If Math.Sqrt(discrim) <> Int(Math.Sqrt(discrim)) Then
                        flag = False
                        elemq = "2:" & c & ":" & b & ":" & a
                        For j = 0 To index - 1
                            If grid(j, 0) = elemq Then
                                grid(j, 1) = Val(p2(i)(1)) + Val(grid(j, 1))
                                flag = True
                            End If
                        Next
                        If Not flag Then
                            grid(index, 0) = elemq
                            grid(index, 1) = p2(i)(1)
                            grid(index, 2) = c
                            grid(index, 3) = b
                            grid(index, 4) = a
                            index += 1
                        End If

                        'Perfect square discriminant - split into two linear factors
                    Else
                        ' ax^2+bx+c = (ax+b1)(ax+b2)/a, with b1 and b2 = (b ± √D)/2. When √D is
                        ' whole it has the same parity as b, so both halves are whole. For
                        ' example, 2x^2+5x+2 gives D = 9, b1 = 1 and b2 = 4.
                        b1 = 0.5 * (b - Math.Sqrt(discrim))
                        b2 = 0.5 * (b + Math.Sqrt(discrim))
                        'Cancel down aa#b1 into grid
                        common = hcf(aa, b1)
                        ' Cancelling each bracket by its own common factor removes the 1/a. In the
                        ' example, (2x+1) stays as it is and (2x+4) becomes (x+2), and their
                        ' product is the original quadratic.
                        aa \= common : b1 \= common
                        'Cancel down aa2#b2 into grid
                        common = hcf(aa2, b2)
                        aa2 \= common : b2 \= common
                        flag = False
                        ' Keys are "type:constant:leading" for linear factors and "type:c:b:a" for
                        ' quadratics. A repeated key adds its index to the existing row instead of
                        ' taking a new one, so (x+2)(x+2) becomes (x+2)^2.
                        elemq = "1:" & b1 & ":" & aa
                        For j = 0 To index - 1
                            If grid(j, 0) = elemq Then
                                grid(j, 1) = Val(p2(i)(1)) + Val(grid(j, 1))
                                flag = True
                            End If
                        Next
                        If Not flag Then
                            grid(index, 0) = elemq
                            grid(index, 1) = p2(i)(1)
                            grid(index, 2) = b1
                            grid(index, 3) = aa
                            grid(index, 4) = 0
                            index += 1
                        End If
                        flag = False
                        elemq = "1:" & b2 & ":" & aa2
                        For j = 0 To index - 1
                            If grid(j, 0) = elemq Then
                                grid(j, 1) = Val(p2(i)(1)) + Val(grid(j, 1))
                                flag = True
                            End If
                        Next
                        If Not flag Then
                            grid(index, 0) = elemq
                            grid(index, 1) = p2(i)(1)
                            grid(index, 2) = b2
                            grid(index, 3) = aa2
                            grid(index, 4) = 0
                            index += 1
                        End If
                    End If
                End If

                'look for linear terms
                If a <> 0 And deg = 1 Then
                    b = p2(i)(0)(3)(0)
                    flag = False
                    ' Linear factors use the same key form as the split quadratics, so a linear
                    ' factor equal to one half of a split merges with it.
                    elemq = "1:" & b & ":" & a
                    For j = 0 To index - 1
                        If grid(j, 0) = elemq Then
                            grid(j, 1) = Val(p2(i)(1)) + Val(grid(j, 1))
                            flag = True
                        End If
                    Next
                    If Not flag Then
                        grid(index, 0) = elemq
                        grid(index, 1) = p2(i)(1)
                        grid(index, 2) = b
                        grid(index, 3) = a
                        grid(index, 4) = 0
                        index += 1
                    End If
                End If
            Next

            'Now build the product from the contents of grid
            For i = 0 To index - 1
                ' Rows whose indices summed to 0 are left out of the product.
                If Not grid(i, 1) = 0 Then
                    ' Val reads only the type digit before the first ":" of the key.
                    j = Val(grid(i, 0))
                    'Constant
                    If j = 0 Then
                        elem = caC(var, grid(i, 2))
                        appendproduct(p1, elem, grid(i, 1))
                    End If
                    'Linear
                    If j = 1 Then
                        ' The grid stores the constant term in column 2 and the leading
                        ' coefficient in column 3, so the arguments are swapped back here.
                        elem = caL(var, grid(i, 3), grid(i, 2))
                        appendproduct(p1, elem, grid(i, 1))
                    End If
                    'Quad with two real roots
                    If j = 2 Then
                        elem = caQ(var, grid(i, 4), grid(i, 3), grid(i, 2))
                        appendproduct(p1, elem, grid(i, 1))
                    End If
                    'Cubic and above, kept whole
                    If j = 3 Then appendproduct(p1, p2(Val(grid(i, 2)))(0), grid(i, 1))
                End If
            Next
            ' The grid has 31 rows, so at most 29 distinct factors can be gathered besides the
            ' constant and x rows.
            Return p1
        Else
            MsgBox("Not a product!")
            ' p2 is still the empty collection it was declared as, so this path returns an empty
            ' collection, not p.
            Return p2
        End If
    End Function

    Public Sub PolyRatCancelDown(ByRef p1 As Collection(Of Object), ByRef p2 As Collection(Of Object))
        Dim i As Integer, j As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer
        Dim q As Integer
        Dim cflag As Boolean
        Dim grid(30, 5) As String
        Dim elemq As String
        Dim index1 As Integer


        '------------------------------------------------
        '----First remove hcf of constants before polynomial factorisation     -----
        '------------------------------------------------
        'FLAW - The first term isn't always the constant. The ordering messes up the factorisation alog
        q = hcf(Val(p1(1)(0)(2)(0)), Val(p2(1)(0)(2)(0))) * Math.Sign(Val(p2(1)(0)(2)(0)))
        ' Both leading constants are divided by their common factor, and the sign follows p2's
        ' constant. The factors at element 1 are taken to be the constants and are kept out of the
        ' grid below.
        p1(1)(0)(2)(0) /= q : p2(1)(0)(2)(0) /= q

        '------------------------------------------
        '-- Now factorise Quadratic and linear factors into grid      -'
        '--   Do this from the polynomial part of p2(i)(0)           -'
        '--  grid(i,0) contains the type of the unknown part which       -'
        '--     can be linear, quadratic(both real roots) (complex) and repeated twice    -'
        '--  grid(i,1) contains the index on the object            -'
        '--  grid(i,2 and above) contains the unknown part parameters   -'
        '--      for linear    -       x:r where r is the real root     -'
        '--      for quadratic - x2:r1:r2 where r1 and r2 and real roots  -'
        '      NOW BEGIN   --'
        '------------------------------------------------------------
        'copy p1 factors into grid
        If p1.Count >= 2 Then
            ' The factors of p1 from element 2 onward fill grid rows 0 upward in order, with their
            ' own indices.
            For i = 2 To p1.Count - 1
                a = p1(i)(0)(2)(0) : b = p1(i)(0)(2)(1) 'leading coeff and its index
                'Constant
                If b = 0 Then
                    grid(0, 0) = "0:" & a
                    grid(0, 1) = 1
                    grid(0, 2) = a
                End If
                'linear
                If b = 1 Then
                    c = p1(i)(0)(3)(0)
                    grid(i - 2, 0) = "1:" & c & ":" & a
                    grid(i - 2, 1) = p1(i)(1)
                    grid(i - 2, 2) = c
                    grid(i - 2, 3) = a
                    grid(i - 2, 4) = 0
                End If
                'quad with 2 real roots
                If b = 2 Then
                    c = p1(i)(0)(3)(0) : d = p1(i)(0)(4)(0)
                    grid(i - 2, 0) = "2:" & d & ":" & c & ":" & a
                    grid(i - 2, 1) = p1(i)(1)
                    grid(i - 2, 2) = d
                    grid(i - 2, 3) = c
                    grid(i - 2, 4) = a

                End If

            Next
        End If


        'copy p2 factors into grid, taking their index away
        If p2.Count >= 2 Then
            ' New keys from p2 are added after p1's rows.
            index1 = p1.Count - 2

            For i = 2 To p2.Count - 1
                a = p2(i)(0)(2)(0) : b = p2(i)(0)(2)(1) 'leading coeff and its index
                'Linear
                If b = 1 Then
                    c = p2(i)(0)(3)(0)
                    cflag = False
                    elemq = "1:" & c & ":" & a

                    ' A key shared by both sides keeps the difference of the indices. For example,
                    ' (x+1)^2 over (x+1) leaves (x+1) with index 1 on the p1 side. A factor only
                    ' in p2 gets a negative index.
                    For j = 0 To index1 - 1
                        If grid(j, 0) = elemq Then
                            grid(j, 1) = Val(grid(j, 1)) - Val(p2(i)(1))
                            cflag = True
                        End If
                    Next
                    If Not cflag Then
                        grid(index1, 0) = elemq
                        grid(index1, 1) = -p2(i)(1)
                        grid(index1, 2) = c
                        grid(index1, 3) = a
                        grid(index1, 4) = 0
                        index1 += 1
                    End If
                End If
                'quad with 2 real roots
                If b = 2 Then
                    c = p2(i)(0)(3)(0) : d = p2(i)(0)(4)(0)
                    cflag = False
                    elemq = "2:" & d & ":" & c & ":" & a
                    For j = 0 To index1 - 1
                        If grid(j, 0) = elemq Then
                            grid(j, 1) = Val(grid(j, 1)) - Val(p2(i)(1))
                            cflag = True
                        End If
                    Next
                    If Not cflag Then
                        grid(index1, 0) = elemq
                        grid(index1, 1) = -p2(i)(1)
                        grid(index1, 2) = d
                        grid(index1, 3) = c
                        grid(index1, 4) = a
                        index1 += 1
                    End If
                End If
            Next
        End If
        'Copy the remaining positive index from grid back into p1. Could be 2 complementary terms ie x/(x-a)
        If p1.Count >= 2 Then
            ' Only a positive remainder stays on the p1 side. A zero or negative remainder sets
            ' the index to 0, so that factor is removed below.
            For i = 2 To p1.Count - 1
                a = p1(i)(0)(2)(0) : b = p1(i)(0)(2)(1) 'leading coeff and its index
                'linear
                If b = 1 Then
                    c = p1(i)(0)(3)(0)
                    elemq = "1:" & c & ":" & a
                    For j = 0 To index1 - 1
                        If elemq = grid(j, 0) Then
                            If grid(j, 1) > 0 Then
                                p1(i)(1) = Val(grid(j, 1))
                            Else
                                p1(i)(1) = 0
                            End If
                        End If
                    Next
                End If
                'quad with 2 real roots
                If b = 2 Then
                    c = p1(i)(0)(3)(0) : d = p1(i)(0)(4)(0)
                    elemq = "2:" & d & ":" & c & ":" & a
                    For j = 0 To index1 - 1
                        If elemq = grid(j, 0) Then
                            If grid(j, 1) > 0 Then
                                p1(i)(1) = Val(grid(j, 1))
                            Else
                                p1(i)(1) = 0
                            End If
                        End If
                    Next
                End If

            Next
        End If
        'Copy the remaining negative index from grid back into p2. Could be 2 complementary terms ie 2/(x-a)
        If p2.Count >= 2 Then
            ' A negative remainder moves back to p2 as a positive index. Anything else becomes 0
            ' here.
            For i = 2 To p2.Count - 1
                a = p2(i)(0)(2)(0) : b = p2(i)(0)(2)(1) 'leading coeff and its index
                'linear
                If b = 1 Then
                    c = p2(i)(0)(3)(0)
                    elemq = "1:" & c & ":" & a
                    For j = 0 To index1 - 1
                        If elemq = grid(j, 0) Then
                            If grid(j, 1) < 0 Then
                                p2(i)(1) = -Val(grid(j, 1))
                            Else
                                p2(i)(1) = 0
                            End If
                        End If
                    Next
                End If
                'quad with 2 real roots
                If b = 2 Then
                    c = p2(i)(0)(3)(0) : d = p2(i)(0)(4)(0)
                    elemq = "2:" & d & ":" & c & ":" & a
                    For j = 0 To index1 - 1
                        If elemq = grid(j, 0) Then
                            If grid(j, 1) < 0 Then
                                p2(i)(1) = -Val(grid(j, 1))
                            Else
                                p2(i)(1) = 0
                            End If
                        End If
                    Next
                End If

            Next
        End If


        'Now remove the factors whose index has cancelled to 0
        If p1.Count >= 2 Then
            ' Going from the end keeps the positions still to be visited from shifting as items
            ' are removed. The loop stops at 2, so the constant at element 1 is never removed.
            For i = p1.Count - 1 To 2 Step -1
                If Val(p1(i)(1)) = 0 Then p1.Remove(p1(i))
            Next
        End If
        If p2.Count >= 2 Then
            For i = p2.Count - 1 To 2 Step -1
                If Val(p2(i)(1)) = 0 Then p2.Remove(p2(i))
            Next
        End If
    End Sub


    '----------------------------------------------------------------
    
    'Return a deep copy of p
    Public Function PolyDeepCopy(ByRef p As Collection(Of Object)) As Collection(Of Object)
        ' Stream the data in 

        formatter.Serialize(stream, p)
        ' Deserialize reads from the current position, so the position has to be back at the start
        ' after writing.
        stream.Seek(0, SeekOrigin.Begin) 'Put the read/write head back to the start to read. 

        ' Create a Deep Copy of p 
        Dim p1 = CType(formatter.Deserialize(stream), Collection(Of Object))
        ' Truncating leaves the shared stream empty for the next copy. Without this, old data
        ' would stay in the stream. The stream and formatter are shared by every call, so copies
        ' must not run at the same time, and every object inside p must be serialisable.
        stream.SetLength(0)
        Return p1

    End Function
    '----------------------------------------------------------------------------------
    'Description    : Append the factors of q to the product p and refactorise p
    '                  Used to help with expanding a 2 or more products
    '-------------------------------------------------------------------------------------
    Public Sub PolyAppend(ByRef p As Collection(Of Object), ByRef q As Collection(Of Object))
        Dim i As Integer, j As Integer, k As Integer
        Dim R As String


        ' The loop starts at 1, so q's constant factor is appended too. Each factor is rebuilt
        ' with caC, caL or caQ, so p gets new collections rather than q's own. The leading
        ' coefficient goes through an Integer, and factors of degree 3 or more are not appended.
        For i = 1 To q.Count - 1
            k = q(i)(0)(2)(0) 'leading coeff
            j = q(i)(0)(2)(1) 'index of x 0=>constant 1=>linear 2=>square
            R = q(i)(0)(1)

            If j = 0 Then
                appendproduct(p, caC(R, k), q(i)(1))
            End If
            If j = 1 Then
                appendproduct(p, caL(R, k, q(i)(0)(3)(0)), q(i)(1))
            End If
            ' The collection the caller passed in also gains the raw appended factors. The ByRef p
            ' is then pointed at the new factorised product.
            If j = 2 Then
                appendproduct(p, caQ(R, k, q(i)(0)(3)(0), q(i)(0)(4)(0)), q(i)(1))
            End If
        Next

        'Factorise p now it should contain the appended form of q
        p = PolyFactorise(p)

    End Sub
    '----------------------------------------------------------------
    '------------------------------------------------------------------
    ' Common denom for t# and b# - each represented as product pr.t, pr.b                 -'
    ' Each topv and botv is in factor form - need to cancel down head to get              -'
    '-   common denominator -                                                              '
    '------------------------------------------------------------------
    Public Sub PolyRatCommonDenom(ByRef p1 As PolyRat, ByRef p2 As PolyRat)
        Dim p3 As New Collection(Of Object)
        Dim p4 As New Collection(Of Object)
        ' Copies are used because PolyRatCancelDown changes both of its arguments.
        p3 = Copy(p1.d) 'Take a copy of the bottom of p1
        p4 = Copy(p2.d) 'Take a copy of the bottom of p2
        ' Afterwards p3 holds the factors of p1's denominator that p2's lacks, and p4 holds those
        ' that p2's lacks from p1's. Multiplying each fraction top and bottom by the other's
        ' leftovers gives both the same denominator. For example, with 1/4 and 1/6, p3 is 2 and p4
        ' is 3, so both denominators become 12.
        PolyRatCancelDown(p3, p4) 'set p3 and p4 to te LCM of the bottom 
        ' The numerator and denominator are multiplied by the same factors, so the value of p1 is
        ' unchanged. p1 and p2 are rewritten in place.
        PolyAppend(p1.n, p4)
        PolyAppend(p1.d, p4)
        PolyAppend(p2.n, p3)
        PolyAppend(p2.d, p3)
    End Sub
    '----------------------------------------------------------------
    'Description    : Rational PolyMultiply
    '-------------------------------------------------------------------------------------
    Public Function PolyRatMultiply(ByRef p1 As PolyRat, ByRef p2 As PolyRat) As PolyRat
        Dim newp As New PolyRat

        Factorise(p1)
        Factorise(p2)
        newp.n = Copy(p1.n)
        newp.d = Copy(p1.d)
        ' Multiplying two fractions appends numerator to numerator and denominator to denominator.
        ' No cancelling happens here. The Working functions cancel for display.
        PolyAppend(newp.n, p2.n)
        PolyAppend(newp.d, p2.d)
        Return newp

    End Function
    '----------------------------------------------------------------
    'Description    : Rational PolyDivide
    '-------------------------------------------------------------------------------------
    Public Function PolyRatDivide(ByRef p1 As PolyRat, ByRef p2 As PolyRat) As PolyRat
        Dim newp As New PolyRat

        Factorise(p1)
        Factorise(p2)
        newp.n = Copy(p1.n)
        newp.d = Copy(p1.d)
        ' Dividing by p2 is multiplying by its reciprocal, so p2's denominator joins the numerator
        ' and p2's numerator joins the denominator.
        PolyAppend(newp.n, p2.d)
        PolyAppend(newp.d, p2.n)
        Return newp

    End Function
    Public Function PolyRatMultiplyWorking(ByRef p1 As PolyRat, ByRef p2 As PolyRat, ByRef p3 As PolyRat) As String
        Dim work3 = Disp(p3)
        CancelDown(p3)
        Dim finalworking = Disp(p3)
        ' The cancelled form is shown only when it differs from the uncancelled text, so an equal
        ' step is never repeated.
        Return Disp(p1) & " <#times> " & Disp(p2) & " = " & work3 & If(work3 <> finalworking, " = " & finalworking, "")
    End Function
    Public Function PolyRatDivideWorking(ByRef p1 As PolyRat, ByRef p2 As PolyRat, ByRef p3 As PolyRat) As String
        Dim work3 = Disp(p3)
        CancelDown(p3)
        Dim finalworking = Disp(p3)
        ' The divisor is shown already flipped, so the working reads as a multiplication.
        Return Disp(p1) & " <#times> " & displayRat(p2.d, p2.n) & " = " & work3 & If(work3 <> finalworking, " = " & finalworking, "")
    End Function
    '-------------------------------------------------------------------------------
    'Description    : Rational PolyAdd
    '-------------------------------------------------------------------------------
    Public Function PolyRatAdd(ByRef p1 As PolyRat, ByRef p2 As PolyRat) As PolyRat
        Dim newp As New PolyRat

        Factorise(p1)
        Factorise(p2)

        ' After this, p1.d and p2.d hold the same factors, which is why the denominator is taken
        ' from p1 alone.
        PolyRatCommonDenom(p1, p2)
        newp.n = PolyAdd(p1.n, p2.n)
        newp.d = Copy(p1.d)
        Return newp

    End Function

    '----------------------------------------------------------------
    '---------------------------------------------------------------- 
    Public Function PolyRatSubtract(ByRef p1 As PolyRat, ByRef p2 As PolyRat) As PolyRat
        Dim newp As New PolyRat

        Factorise(p1)
        Factorise(p2)

        PolyRatCommonDenom(p1, p2)
        ' The numerators are subtracted only after both are over the common denominator.
        newp.n = PolySubtract(p1.n, p2.n)
        newp.d = Copy(p1.d)
        Return newp

    End Function
    Public Function PolyRatAddWorking(ByRef p1 As PolyRat, ByRef p2 As PolyRat, ByRef p3 As PolyRat) As String
        Dim work3 = Disp(p3)
        Factorise(p3)
        Dim work4 = Disp(p3)
        CancelDown(p3)
        Dim finalworking = Disp(p3)
        ' Each later step is added only if its text differs from the earlier ones, so no "= x = x"
        ' appears in the working.
        Return Disp(p1) & " <#plus> " & Disp(p2) & " = " & work3 & If(work3 <> work4, " = " & work4, "") & If(work4 <> finalworking And work3 <> finalworking, " = " & finalworking, "")
    End Function
    Public Function PolyRatSubtractWorking(ByRef p1 As PolyRat, ByRef p2 As PolyRat, ByRef p3 As PolyRat) As String
        Dim work3 = Disp(p3)
        Factorise(p3)
        Dim work4 = Disp(p3)
        CancelDown(p3)
        Dim finalworking = Disp(p3)
        Return Disp(p1) & " <#minus> " & Disp(p2) & " = " & work3 & If(work3 <> work4, " = " & work4, "") & If(work4 <> finalworking And work3 <> finalworking, " = " & finalworking, "")
    End Function

    Public Function PolyExpand(ByRef p As Collection(Of Object)) As Collection(Of Object)
        Dim i As Integer, j As Integer
        Dim pd As New Collection(Of Object)
        Dim p3 As New Collection(Of Object)
        Dim q As Integer
        Dim s As String

        ' The result uses the variable of the first factor. All factors are taken to share it.
        s = p(1)(0)(1)
        pd = caC(s, 1)
        For i = 1 To p.Count - 1
            q = p(i)(1)
            ' The factor's index is read as an Integer and applied by repeated multiplication, so
            ' an index of 0 or below contributes nothing.
            For j = 1 To q
                pd = caMultPoly(pd, p(i)(0))
            Next
        Next
        'Now make it a product of a poly
        initproduct(p3)
        appendproduct(p3, pd, "1")
        Return p3
    End Function

    Public Function PolyAdd(ByRef p As Collection(Of Object), ByRef q As Collection(Of Object)) As Collection(Of Object)
        Dim pr As New Collection(Of Object)
        Dim p3 As New Collection(Of Object)
        'Expand both p and q into a flat polynomial
        Expand(p)
        Expand(q)
        ' Only the first factor of each expanded product is used. Expand is relied on to leave a
        ' single polynomial at element 1.
        pr = caAddPoly(p(1)(0), q(1)(0))
        '-----------------------------------------------
        '--NOW DO A BIT TO MAKE IT A PRODUCT OF A POLY               -'
        '-----------------------------------------------
        initproduct(p3)
        appendproduct(p3, pr, "1")
        Return p3

    End Function

    Public Function PolySubtract(ByRef p As Collection(Of Object), ByRef q As Collection(Of Object)) As Collection(Of Object)
        Dim pr As New Collection(Of Object)
        Dim p3 As New Collection(Of Object)

        Expand(p)
        Expand(q)
        ' The order matters: the result is p minus q.
        pr = caSubPoly(p(1)(0), q(1)(0))

        initproduct(p3)
        appendproduct(p3, pr, "1")
        Return p3

    End Function

    '----------------------------------------------------------------
    '----------------------------------------------------------------
    '-------------------------------------------------- 
    ' Return the polynomial obtained if adding poly
    ' p to poly q  where poly p# and q# are elements
    ' of a Collection as created in caPol
    '--------------------------------------------------
    Public Function caAddPoly(ByRef obj1 As Object, ByRef obj2 As Object) As Collection(Of Object)
        Dim newpoly As New Collection(Of Object)
        Dim pterms(100) As String
        Dim var As String
        Dim i As Integer
        Dim started As Boolean

        'get the variable from the first poly
        var = obj1(1)


        'copy terms of obj1 to obj
        For i = 2 To obj1.Count - 1
            ' Slot numbers are index plus 50, so this array holds whole-number indices from -50 to
            ' 50 (for example, x^-2 goes in slot 48). An index outside that range raises
            ' IndexOutOfRangeException. Val stops at "/", so an index written as a fraction lands
            ' in its numerator's slot.
            pterms(Val(obj1(i)(1)) + 50) = obj1(i)(0)
        Next
        For i = 2 To obj2.Count - 1
            ' A slot never set is Nothing, and Xadd counts it as zero. A power that only obj2 has
            ' is therefore copied with its own sign.
            pterms(Val(obj2(i)(1)) + 50) = Xadd(pterms(Val(obj2(i)(1)) + 50), obj2(i)(0))
        Next

        'add in poly coeffs and add back to the object
        initpoly(newpoly, var)
        started = False

        ' Scanning from the highest slot drops leading zero coefficients. Once the first non-zero
        ' slot is found, every slot that was set is kept, including zeros, so the term list stays
        ' dense below the leading term. Keeping starts at the constant (slot 50) at the latest, so
        ' terms that all cancel leave the constant 0.
        For i = 100 To 0 Step -1
            If Val(pterms(i)) <> 0 Or i = 50 Then started = True
            ' The slot number is turned back into the index by subtracting 50, matching the offset
            ' used when filling.
            If started And Not pterms(i) Is Nothing Then appendpolyterm(newpoly, pterms(i), i - 50)
        Next
        Return newpoly

    End Function


    '----------------------------------------------------------------
    '----------------------------------------------------------------
    '-------------------------------------------------- 
    ' Return the polynomial obtained if adding poly
    ' p subtract to poly q  where poly p# and q# are
    ' module scale object variables
    '--------------------------------------------------
    Public Function caSubPoly(ByRef obj1 As Object, ByRef obj2 As Object) As Collection(Of Object)
        Dim newpoly As New Collection(Of Object)
        Dim pterms(100) As String
        Dim var As String
        Dim i As Integer
        Dim started As Boolean

        'get the variable from the first poly
        var = obj1(1)


        'copy terms of obj1 to obj
        For i = 2 To obj1.Count - 1
            ' This uses the same offset of 50 as caAddPoly, so indices must be whole numbers from
            ' -50 to 50.
            pterms(Val(obj1(i)(1)) + 50) = obj1(i)(0)
        Next
        For i = 2 To obj2.Count - 1
            ' Xsub subtracts from an unset slot as if it were zero, so a power only in obj2 comes
            ' out negated.
            pterms(Val(obj2(i)(1)) + 50) = Xsub(pterms(Val(obj2(i)(1)) + 50), obj2(i)(0))
        Next

        'add in poly coeffs and add back to the objec
        initpoly(newpoly, var)
        started = False
        For i = 100 To 0 Step -1
            If Val(pterms(i)) <> 0 Or i = 50 Then started = True
            If started And Not pterms(i) Is Nothing Then appendpolyterm(newpoly, pterms(i), i - 50)
        Next

        Return newpoly

    End Function
    Public Function caMultPoly(ByRef obj1 As Object, ByRef obj2 As Object) As Collection(Of Object)
        Dim newpoly As New Collection(Of Object)
        Dim pterms(100) As String
        Dim var As String
        Dim i, j As Integer
        Dim k, l As Integer
        Dim started As Boolean
        'get the variable from the first poly
        var = obj1(1)




        For i = 2 To obj1.Count - 1
            For j = 2 To obj2.Count - 1
                'Get the powers of this particular term
                k = Val(obj1(i)(1)) : l = Val(obj2(j)(1))
                ' This array has no offset, so each index sum k + l must be from 0 to 100. A
                ' negative index in either polynomial can index below 0. Coefficients are
                ' multiplied as Val numbers, so they must be plain decimal text.
                pterms(k + l) = Xadd(pterms(k + l), Val(obj1(i)(0)) * Val(obj2(j)(0)))
            Next
        Next
        initpoly(newpoly, var)
        started = False
        ' The output index is i itself, with no offset, unlike caAddPoly and caSubPoly.
        For i = 100 To 0 Step -1
            If Val(pterms(i)) <> 0 Or i = 0 Then started = True
            If started And Not pterms(i) Is Nothing Then appendpolyterm(newpoly, pterms(i), i)
        Next
        Return newpoly
    End Function


    '----------------------------------------------------------------
    Public Function Xadd(ByVal a As String, ByVal b As String) As String
        Return Val(a) + Val(b)
    End Function
    '----------------------------------------------------------------
    Public Function Xsub(ByVal a As String, ByVal b As String) As String
        Return Val(a) - Val(b)
    End Function

    Public Function initsum() As Collection(Of Object)
        'Declare new sum object
        Dim p As New Collection(Of Object)
        p.Add("sum")
        Return p
    End Function
    Public Sub appendsum(ByRef p As Collection(Of Object), ByVal coeff As String, ByRef obj As Object)
        Dim p2 As New Collection(Of Object)
        ' Sum entries store the coefficient first, unlike product entries, which store the object
        ' first and the index second.
        p2.Add(coeff)
        p2.Add(obj)
        p.Add(p2)
    End Sub
    Public Sub initproduct(ByRef p As Collection(Of Object))
        ' Clear lets a reused collection start again as an empty product.
        p.Clear()
        p.Add("prd") ' "prd" to denote this is a product
    End Sub


    Public Sub appendproduct(ByRef p As Collection(Of Object), ByRef obj As Object, ByVal index As String)
        Dim p2 As New Collection(Of Object)

        p2.Add(obj)
        p2.Add(index)
        p.Add(p2)
    End Sub
    Public Sub initpoly(ByRef p As Collection(Of Object), ByRef var As String)
        p.Clear()
        ' Element 1 is the variable, so terms always start at element 2, and every loop over terms
        ' begins there.
        p.Add("pol") ' "pol" to denote this is a polynomial
        p.Add(var) 'Store the variable
    End Sub
    Public Sub appendpolyterm(ByRef p As Collection(Of Object), ByVal coeff As String, ByVal index As String)

        Dim p2 As New Collection(Of Object)

        p2.Add(coeff)
        p2.Add(index)
        p.Add(p2)
    End Sub


    '----------------------------------------------------------------
    '----------------------------------------------------------------
    Public Sub differentiate(ByRef p As Collection(Of Object))
        Dim i As Integer, j As Integer
        Dim b1, b2 As String
        Dim a As New XFraction(1, 1)
        Dim b As New XFraction(1, 1)
        Dim r As New XFraction(1, 1)

        ' Terms start at element 2, since element 1 is the variable. Coefficients and indices may
        ' be "n/d" text. Terms are changed in place.
        If p.Count = 0 Then Exit Sub
        If p(0) Like "pol*" Then
            For i = 2 To p.Count - 1
                b1 = p(i)(0) : b2 = p(i)(1)
                j = InStr(1, b1, "/")
                If j = 0 Then
                    a.n = Val(b1) : a.d = 1
                Else
                    a.n = Val(Left$(b1, j - 1))
                    a.d = Val(Mid$(b1, j + 1))
                End If

                j = InStr(1, b2, "/")
                If j = 0 Then
                    b.n = Val(b2) : b.d = 1
                Else
                    b.n = Val(Left$(b2, j - 1))
                    b.d = Val(Mid$(b2, j + 1))
                End If
                ' d/dx of a·x^b is a·b·x^(b−1). For example, 3x^(1/2) becomes 3/2 x^(−1/2), and a
                ' constant's term becomes coefficient 0 with index −1.
                r = a * b

                If Math.Abs(r.n) Mod r.d = 0 Then
                    b1 = r.n / r.d
                Else
                    b1 = r.n & "/" & r.d
                End If
                ' b.n − b.d over b.d is b − 1 with the same denominator.
                b.n -= b.d


                If Math.Abs(b.n) Mod b.d = 0 Then
                    b2 = b.n / b.d
                Else
                    b2 = b.n & "/" & b.d
                End If
                p(i)(0) = b1
                p(i)(1) = b2
            Next
        End If
    End Sub

    '----------------------------------------------------------------
    '----------------------------------------------------------------
    '  This integrates
    '----------------------------------------------------------------
    Public Sub integrate(ByRef p As Collection(Of Object))
        Dim i As Integer, j As Integer
        Dim b1, b2 As String
        Dim a As New XFraction(1, 1)
        Dim b As New XFraction(1, 1)
        Dim r As New XFraction(1, 1)

        If p.Count = 0 Then Exit Sub
        If p(0) Like "pol*" Then
            For i = 2 To p.Count - 1
                b1 = p(i)(0) : b2 = p(i)(1)
                j = InStr(1, b1, "/")
                If j = 0 Then
                    a.n = Val(b1) : a.d = 1
                Else
                    a.n = Val(Left$(b1, j - 1))
                    a.d = Val(Mid$(b1, j + 1))
                End If

                j = InStr(1, b2, "/")
                If j = 0 Then
                    b.n = Val(b2) : b.d = 1
                Else
                    b.n = Val(Left$(b2, j - 1))
                    b.d = Val(Mid$(b2, j + 1))
                End If
                ' The index is raised first because the coefficient must be divided by the new
                ' index. For example, 6x^2 gives index 3 and coefficient 2, that is 2x^3. No
                ' constant of integration is added.
                b.n += b.d
                If Math.Abs(b.n) Mod b.d = 0 Then
                    b2 = b.n / b.d
                Else
                    b2 = b.n & "/" & b.d
                End If
                r = a / b

                If Math.Abs(r.n) Mod r.d = 0 Then
                    b1 = r.n / r.d
                Else
                    b1 = r.n & "/" & r.d
                End If
                p(i)(0) = b1
                p(i)(1) = b2
            Next
        End If
    End Sub
    '---------------------------------------------------------------
    '''' <summary>
    ''''     A method to multiply all indices of all polys by N
    '''' </summary>
    '''' <param name="p"></param>
    '''' <param name="N"></param>
    Public Sub AllIndicesTimesN(ByRef p As Collection(Of Object), N As Integer)
        Dim i As Integer, j As Integer
        Dim b1, b2 As String
        Dim a As New XFraction(1, 1)
        Dim b As New XFraction(1, 1)

        If p.Count = 0 Then Exit Sub
        If p(0) Like "pol*" Then
            For i = 2 To p.Count - 1
                b1 = p(i)(0) : b2 = p(i)(1)
                j = InStr(1, b1, "/")
                If j = 0 Then
                    a.n = Val(b1) : a.d = 1
                Else
                    a.n = Val(Left$(b1, j - 1))
                    a.d = Val(Mid$(b1, j + 1))
                End If

                j = InStr(1, b2, "/")
                If j = 0 Then
                    b.n = Val(b2) : b.d = 1
                Else
                    b.n = Val(Left$(b2, j - 1))
                    b.d = Val(Mid$(b2, j + 1))
                End If

                ' Only the index is scaled, and the coefficient is left unchanged.
                b.n *= N
                ' Simplify reduces the result so that, for example, 1/2 times 4 is stored as "2"
                ' and not "4/2".
                b = b.Simplify
                If Math.Abs(b.n) Mod b.d = 0 Then
                    b2 = b.n / b.d
                Else
                    b2 = b.n & "/" & b.d
                End If

                p(i)(1) = b2
            Next
        End If
    End Sub
    '----------------------------------------------------------------
    ' Divide one product by another
    ' eg if obj1 = (4x)(x+1) and obj2=(2)(x+1)
    ' displayRat(ob1(1),objet2(1)) would return
    ' 2x
    '----------------------------------------------------------------
    Public Function displayRat(ByRef obj1 As Collection(Of Object), ByRef obj2 As Collection(Of Object)) As String
        Dim newp As New Collection(Of Object)
        initproduct(newp)
        appendproduct(newp, obj1, "1")
        appendproduct(newp, obj2, "-1")
        Return display(newp)
    End Function
    '----------------------------------------------------------------
    '----------------------------------------------------------------
    '-- Return a poly that has the same terms but stripped of  --'
    '-- blanks and neighbouring th terms collected together.          --'
    '-- Could be min 4x2 + 2x                                                    --'
    Public Function polyNeaten(ByRef p As Collection(Of Object)) As Collection(Of Object)

        Dim i As Integer, j As Integer
        Dim last As Integer
        Dim v As String
        Dim newp As Collection(Of Object)
        Dim terms(), coeffs() As String
        Dim sorted As Boolean

        If p(0) Like "pol*" Then
            newp = New Collection(Of Object)
            ' last is the zero-based position of the final term in the arrays, because terms start
            ' at element 2. A polynomial with one term has last 0.
            last = p.Count - 3
            'A single term is already sorted
            sorted = (last = 0)
            If sorted Then
                newp = PolyDeepCopy(p)
            Else
                ReDim terms(last)
                ReDim coeffs(last)
                v = p(1)
                'Collect up all the deg and coeffs from each term into array terms and coeffs
                For i = 0 To last
                    coeffs(i) = p(2 + i)(0)
                    terms(i) = p(2 + i)(1)
                Next

                '------ sort the degs and coeffs -----------------------'
                For i = 1 To last
                    ' After pass i, positions 0 to i are in descending index order. The comparison
                    ' uses Val, which stops at "/", so "3/2" sorts as 3.
                    For j = 0 To i - 1
                        If Val(terms(i)) > Val(terms(j)) Then
                            MathSet.Swap(terms(i), terms(j))
                            MathSet.Swap(coeffs(i), coeffs(j))
                        End If
                    Next
                Next
                '------ collect together terms of the same degree ------'
                For i = last - 1 To 0 Step -1
                    ' Equal neighbours are found by comparing text, so "2" and "2.0" are not
                    ' merged. Working from the end lets each merge shift the later entries down
                    ' one place. For example, indices 2, 2, 1 become 2, 1.
                    If terms(i) = terms(i + 1) Then
                        last -= 1
                        coeffs(i) = Val(coeffs(i)) + Val(coeffs(i + 1))
                        If Not i = last Then
                            For j = i + 1 To last
                                coeffs(j) = coeffs(j + 1)
                                terms(j) = terms(j + 1)
                            Next
                        End If
                    End If
                Next

                '------------------------------------------------------'
                '-- OK sorted array stored so now add into a poly      --'
                '-- called newp which stores the sorted version        --'
                '----------------------------------------------------- --'
                initpoly(newp, v)

                For i = 0 To last
                    appendpolyterm(newp, coeffs(i), terms(i))
                Next
            End If
            Return newp
        Else
            Return p
        End If

    End Function


    Public Function dispPolyWorking(ByRef p As Collection(Of Object), ByRef vv As Integer) As String

        Dim i As Integer
        Dim maindisp As New System.Text.StringBuilder
        Dim ss, tt As String
        Dim neg As String
        Dim mode As Boolean

        maindisp.Clear()
        'Return standard display for a polynomial or error

        If Not p(0) Like "pol*" Then Return ""


        ' neg fills the place the variable has in display, for the value vv.
        neg = negbra(vv)
        mode = True
        For i = 2 To p.Count - 1
            tt = p(i)(0)
            'Continue on if coeff not 0
            If (tt <> "0") Then
                ss = p(i)(1)
                'If index is 0, do the coeff in numerals
                If Trim(ss) = "0" Then
                    If Val(tt) <> 0 Then
                        maindisp.Append(DoNumCoeff(tt, mode))
                    Else
                        maindisp.Append(DoCoeff(tt, mode))
                    End If
                Else
                    If Val(ss) >= 0 Or (Not caDisplayReciprocals) Then
                        If Val(tt) <> 0 Then
                            ' A non-numeric coefficient always gets the times sign. A numeric one
                            ' gets it unless it is 1 or −1, whose digit DoCoeff does not show.
                            maindisp.Append(DoCoeff(tt, mode) & If(tt <> "1" And tt <> "-1", " <#times> ", "") & neg)
                        Else
                            maindisp.Append(DoCoeff(tt, mode) & " <#times> " & neg)
                        End If

                        maindisp.Append(DoIndex(ss))
                    Else
                        'Do reciprocal Term
                        maindisp.Append(DoReciprocalTerm(tt, neg, ss, mode))
                    End If
                End If
                'First flag describes the status of the first term coming in
                mode = False
            End If
        Next i

        'If the first flag is still true then all coeffs were 0
        If mode Then maindisp.Clear() : maindisp.Append("0")
        Return maindisp.ToString
    End Function

    Public Function dispPolyWorking2(ByRef p As Collection(Of Object), ByRef vv As Integer) As String

        Dim i As Integer
        Dim maindisp As New System.Text.StringBuilder
        Dim ss, tt As String
        Dim neg As String
        Dim mode As Boolean

        maindisp.Clear()
        'Return standard display for a polynomial or error

        If Not p(0) Like "pol*" Then Return ""


        neg = negbra(vv)
        mode = True
        For i = 2 To p.Count - 1
            tt = p(i)(0)
            'Continue on if coeff not 0
            If (tt <> "0") Then
                ss = p(i)(1)
                'If index is 0, do the coeff in numerals
                If Trim(ss) = "0" Then
                    maindisp.Append(DoNumCoeff(tt, mode))
                Else
                    If Val(ss) >= 0 Or (Not caDisplayReciprocals) Then
                        If Val(tt) <> 0 Then
                            ' Numeric terms are shown already worked out. For example, 3x^2 with
                            ' vv = 2 shows 12.
                            maindisp.Append(DoNumCoeff(tt * vv ^ ss, mode))
                        Else
                            ' A term whose coefficient is not a number shows the value of the
                            ' power followed by the coefficient text, for example "4a".
                            maindisp.Append(DoCoeff(vv ^ ss, mode) & tt)
                        End If
                    Else
                        'Do reciprocal Term
                        maindisp.Append(DoReciprocalTerm(tt, neg, ss, mode))

                    End If
                End If
                'First flag describes the status of the first term coming in
                mode = False
            End If
        Next i

        'If the first flag is still true then all coeffs were 0
        If mode Then maindisp.Clear() : maindisp.Append("0")
        Return maindisp.ToString
    End Function
    Public Function dispPolyWorking3(ByRef p As Collection(Of Object), ByRef vv As Integer, ByRef numval As Integer) As String

        Dim i As Integer
        Dim maindisp As New System.Text.StringBuilder
        Dim ss, tt As String
        Dim neg As String
        Dim mode As Boolean

        maindisp.Clear()
        numval = 0
        'Return standard display for a polynomial or error

        If Not p(0) Like "pol*" Then Return ""


        neg = negbra(vv)
        mode = True
        For i = 2 To p.Count - 1
            tt = p(i)(0)
            'Continue on if coeff not 0
            If (tt <> "0") Then
                ss = p(i)(1)
                'If index is 0, do the coeff in numerals
                If Trim(ss) = "0" Then
                    If Val(tt) <> 0 Then
                        ' Numeric terms are summed into numval rather than displayed. numval is an
                        ' Integer, so a fractional total is rounded. If all terms are numeric, the
                        ' text is "0" and the value is in numval.
                        numval += tt
                    Else
                        maindisp.Append(DoNumCoeff(tt, mode))
                        mode = False
                    End If
                Else
                    If Val(ss) >= 0 Or (Not caDisplayReciprocals) Then
                        If Val(tt) <> 0 Then
                            ' For example, 3x^2 with vv = 2 adds 12 to numval.
                            numval += tt * vv ^ ss
                        Else
                            maindisp.Append(DoCoeff(vv ^ ss, mode) & tt)
                            mode = False
                        End If
                    Else
                        'Do reciprocal Term
                        maindisp.Append(DoReciprocalTerm(tt, neg, ss, mode))
                        mode = False
                    End If
                End If
            End If
        Next i

        'If the first flag is still true then all coeffs were 0
        If mode Then maindisp.Clear() : maindisp.Append("0")
        Return maindisp.ToString
    End Function

    '----------------------------------------------------------------
    '---------------------------------------------------------------- 
    '  This display is meant to show all traces of the calculation to get to the result put in
    Public Function display(ByRef p As Collection(Of Object)) As String
        '---------------------------------------------------------------- 
        '  This display is meant to show all traces of the calculation to get to the result put in
        '---------------------------------------------------------------- 

        Dim i, j, k, l, m As Integer
        Dim s1, s2, s3, var As String
        Dim maindisp As New Text.StringBuilder
        Dim tempdisp As New Text.StringBuilder
        Dim dflag, dflag2, dflag3, flag2, flag3, flag4, flaggy As Boolean
        Dim posterms, negterms As Integer
        Dim flagmone As Boolean
        Dim negono, firstone As Integer, flagonemone As Boolean

        maindisp.Clear() : tempdisp.Clear()
        'Return standard display for a polynomial or error

        If p(0) Like "pol*" Then
            var = p(1)
            dflag = True
            For i = 2 To p.Count - 1
                s1 = p(i)(0)
                If Val(s1) <> 0 Then
                    s2 = p(i)(1)
                    'If index is 0, do the coeff in numerals
                    If Trim(s2) = "0" Then
                        maindisp.Append(DoNumCoeff(s1, dflag))
                    Else
                        If Val(s2) >= 0 Or (Not caDisplayReciprocals) Then
                            ' With caDisplayRoots on, a fractional index j/k is split into a whole
                            ' power m and a remainder over the root. For example, x^(5/2) shows as
                            ' x^2 times the square root of x, and x^(2/3) shows as the cube root
                            ' of x, squared.
                            s3 = Trim(s2)
                            l = InStr(1, s3, "/")
                            If caDisplayRoots And l > 0 Then
                                j = Val(Left$(s3, l - 1))
                                k = Val(Mid$(s3, l + 1))
                                m = Int(j / k)
                                j -= m * k
                                If m > 0 Then
                                    maindisp.Append(DoCoeff(s1, dflag) & var)
                                    maindisp.Append(DoIndex(m))
                                Else
                                    maindisp.Append(DoCoeff(s1, dflag) & "")
                                End If
                                ' Brackets are needed only when the root itself is raised to a
                                ' power above 1.
                                If j > 1 Then maindisp.Append("(")
                                maindisp.Append(root(var, k))
                                If j > 1 Then maindisp.Append(ix(")", j))
                            Else
                                maindisp.Append(DoCoeff(s1, dflag) & var)
                                maindisp.Append(DoIndex(s2))
                            End If
                        Else
                            'Do reciprocal Term
                            maindisp.Append(DoReciprocalTerm(s1, var, s2, dflag))
                        End If
                    End If
                    'First flag describes the status of the first term coming in
                    dflag = False
                ElseIf Not s1 = "0" Then
                    ' The coefficient is text that does not read as a number, such as a letter. It
                    ' is shown as written, with no root handling.
                    s2 = p(i)(1)
                    If Trim(s2) = "0" Then
                        maindisp.Append(DoCoeff(s1, dflag))
                    Else
                        maindisp.Append(DoCoeff(s1, dflag) & var)
                        maindisp.Append(DoIndex(s2))
                    End If
                    dflag = False
                End If
            Next i

            'If the first flag is still true then all coeffs were 0
            If dflag Then maindisp.Clear() : maindisp.Append("0")
        End If

        If p(0) Like "prd*" Then
            dflag = True
            dflag2 = True
            dflag3 = True
            flaggy = False
            flagmone = False
            flagonemone = False
            posterms = 0
            negterms = 0
            ' Factors with positive and with negative indices are counted first. Whether a factor
            ' gets brackets depends on whether it is alone on its side of the fraction.
            For i = 1 To p.Count - 1
                s2 = Trim(p(i)(1))
                If Val(s2) >= 0 Then
                    posterms += 1
                Else
                    negterms += 1
                End If
            Next
            negono = 0
            firstone = 0
            For i = 1 To p.Count - 1
                s2 = Trim(p(i)(1))
                ' In rational mode, positive-index factors go into maindisp, the top of the
                ' fraction, and negative-index factors go into tempdisp, the bottom. Factors with
                ' index 0 are skipped.
                If caDisplayRational Then
                    If s2 <> "0" Then
                        ' Plain strings are appended as written. Collections are displayed by
                        ' recursion.
                        If IsReference(p(i)(0)) And Not TypeOf p(i)(0) Is String Then
                            s1 = display(p(i)(0))
                            s3 = p(i)(0)(0)
                            s3 = Mid$(s3, 4)
                            If s3 = "1" Then
                                flag4 = True
                            Else
                                flag4 = False
                            End If
                            ' flag2 is set only for text that round-trips through Str(Val()),
                            ' meaning a bare non-negative number. Negative numbers are shown with
                            ' minus markup, so they do not qualify.
                            If Trim(s1) = Trim(Str(Val(s1))) Then
                                flag2 = True
                            Else
                                flag2 = False
                            End If
                            ' Text of exactly one character between angle brackets needs no
                            ' brackets.
                            If s1 Like "<?>" Then
                                flag3 = True
                            Else
                                flag3 = False
                            End If
                            ' A zero factor in the numerator makes the whole value 0, and one in
                            ' the denominator makes it infinite. Both together give "Undefined",
                            ' as decided after the loop.
                            If s1 = "0" Then
                                If Val(s2) > 0 Then
                                    flagmone = True
                                Else
                                    flagonemone = True
                                End If
                            End If
                            If Val(s2) > 0 Then
                                negono += 1
                                If Left$(s1, 8) = "<#minus>" And (negono > 1 Or s2 <> "1") Then
                                    flag4 = False
                                End If
                                If s1 = "1" And negono = 1 And posterms > 1 Then
                                    ' A leading factor of 1, when other factors follow, is left
                                    ' out, so 1(x+2) shows as x+2.
                                    s1 = "" : flag4 = True : s2 = 1
                                    posterms -= 1
                                End If
                                ' A leading −1 with index 1 shows as a bare minus sign, so −1(x+2)
                                ' shows as −(x+2).
                                If s1 = "<#minus>1" And negono = 1 And posterms > 1 And s2 = "1" Then s1 = "<#minus>"

                                If Not flag2 And Not flag3 And s2 <> "1" Then flag4 = False
                                ' A factor goes unbracketed only if it is flagged as a single
                                ' term, is a plain number, is a lone marked-up symbol, or is the
                                ' only factor on its side with index 1. A signed factor that is
                                ' not first, or has an index, loses the single-term exemption.
                                If flag3 Or posterms = 1 And s2 = "1" Or flag4 Or flag2 Then
                                    maindisp.Append(s1)
                                Else
                                    maindisp.Append("(" & s1 & ")")
                                End If
                            Else
                                firstone += 1
                                If Left$(s1, 8) = "<#minus>" And (firstone > 1 Or s2 <> "-1") Then
                                    flag4 = False
                                End If
                                If s1 = "1" And firstone = 1 And negterms > 1 Then
                                    s1 = "" : flag4 = True
                                    s2 = -1
                                    negterms -= 1
                                End If
                                If s1 = "<#minus>1" And firstone = 1 And negterms > 1 And s2 = "-1" Then s1 = "<#minus>"
                                If Not flag2 And Not flag3 And s2 <> "-1" Then flag4 = False
                                If flag3 Or negterms = 1 And s2 = "-1" Or flag4 Or flag2 Then
                                    tempdisp.Append(s1)
                                Else
                                    tempdisp.Append("(" & s1 & ")")
                                End If
                            End If
                        Else
                            s1 = p(i)(0)
                            If Val(s2) > 0 Then
                                maindisp.Append(s1)
                            Else
                                tempdisp.Append(s1)
                            End If
                        End If
                        If Val(s2) > 0 Then
                            maindisp.Append(DoIndex(s2)) : dflag2 = False
                        Else
                            ' Denominator indices are shown without their minus, because they sit
                            ' under the fraction bar.
                            tempdisp.Append(DoIndex(Replace(s2, "-", ""))) : dflag3 = False
                        End If
                    End If
                Else
                    If s2 <> "0" Then
                        If IsReference(p(i)(0)) And Not TypeOf p(i)(0) Is String Then

                            s1 = display(p(i)(0))
                            s3 = p(i)(0)(0)
                            s3 = Mid$(s3, 4)
                            If s3 = "1" Then
                                flag4 = True
                            Else
                                flag4 = False
                            End If
                            If Trim(s1) = Trim(Str(Val(s1))) Then
                                flag2 = True
                            Else
                                flag2 = False
                            End If
                            If s1 Like "<?>" Then
                                flag3 = True
                            Else
                                flag3 = False
                            End If
                            If s1 = "0" Then flaggy = True
                            posterms += negterms
                            negono += 1
                            If Left$(s1, 8) = "<#minus>" And (negono > 1 Or s2 <> "1") Then
                                flag4 = False
                            End If
                            If s1 = "1" And negono = 1 And posterms > 1 Then
                                s1 = "" : flag4 = True
                                s2 = 1
                                posterms -= 1
                            End If
                            If s1 = "<#minus>1" And negono = 1 And posterms > 1 And s2 = "1" Then s1 = "<#minus>"
                            If Not flag2 And Not flag3 And s2 <> "1" Then flag4 = False
                            If flag3 Or posterms = 1 And s2 = "1" Or flag4 Or flag2 Then
                                maindisp.Append(s1)
                            Else
                                maindisp.Append("(" & s1 & ")")
                            End If
                        Else
                            s1 = p(i)(0)
                            maindisp.Append(s1)
                        End If
                        maindisp.Append(DoIndex(s2))
                        dflag = False
                    End If
                End If
            Next
            If caDisplayRational Then
                ' A side with no factors shows as 1, and a fraction bar is drawn only when the
                ' denominator is not 1.
                If dflag2 Then maindisp.Clear() : maindisp.Append("1")
                If dflag3 Then tempdisp.Clear() : tempdisp.Append("1")
                If tempdisp.ToString <> "1" Then
                    s1 = maindisp.ToString
                    maindisp.Clear()
                    maindisp.Append(ModFractions.FractBig(s1, tempdisp.ToString))
                End If
                ' The zero and undefined checks come last so that they override the fraction built
                ' above.
                If flagmone Then maindisp.Clear() : maindisp.Append("0")
                If flagonemone And Not flagmone Then maindisp.Clear() : maindisp.Append("<#infinity>")
                If flagonemone And flagmone Then maindisp.Clear() : maindisp.Append("Undefined")
            Else
                ' With no factors shown the product is 1. Any zero factor makes it 0.
                If dflag Then maindisp.Clear() : maindisp.Append("1")
                If flaggy Then maindisp.Clear() : maindisp.Append("0")
            End If
        End If

        If p(0) Like "sum*" Then
            '-- If all terms are 0 then return 0                                        --
            dflag = True

            For i = 1 To p.Count - 1
                s1 = p(i)(0)
                'Its a zero term do nothing
                If Val(s1) = 0 Then
                ElseIf IsReference(p(i)(1)) And Not TypeOf p(i)(1) Is String Then
                    s2 = display(p(i)(1))  'Recurse
                    If s2 <> "0" Then

                        '---if the term is a product then do brackets if is a sum and not just prod.
                        '--  use display if term is a product so display(p(i)(1)) returns "(" & product & ")"
                        '    if the sum consists of one term, the term is product and the other is a sum
                        If p(i)(1)(0) = "prd" Then
                            ' Sum terms are (coefficient, object) pairs. A product already shows
                            ' its own brackets where needed, and any other object is bracketed.
                            ' The test is for exactly "prd", so the tagged form "prd1" is
                            ' bracketed as well.
                            maindisp.Append(s2)
                        Else
                            maindisp.Append("(" & s2 & ")")
                        End If
                        dflag = False
                    End If
                Else
                    'index 
                    s2 = p(i)(1)
                    'Dont include the term if index is 1
                    If Val(s2) = 1 Then
                        ' For a plain term, a value of 1 shows the coefficient alone. Otherwise
                        ' the value is appended after the coefficient.
                        maindisp.Append(DoNumCoeff(s1, dflag))
                    Else
                        maindisp.Append(DoCoeff(s1, dflag) & s2)
                    End If
                    dflag = False
                End If
            Next
            'if all coefs are 0 then put in a 0
            If dflag Then maindisp.Clear() : maindisp.Append("0")
        End If

        Return maindisp.ToString

    End Function
    '----------------------------------------------------------------
    '---------------------------------------------------------------- 
    'This creates the correct format for displaying a coefficient in numerals
    ' parameter- coeff is the display string which contains the numerator
    ' If firstflag is true then any + signs are dropped. If false then coeffs have spaces as 
    '   separators and signs <minus> and <plus>
    Public Function DoNumCoeff(ByRef coeff As String, ByRef firstflag As Boolean) As String
        Dim s As String
        s = ""
        Dim addmode = caAddMode.caAdd

        '------------------------------------------------------'
        '-- Get coefficient and index without minus          --'
        '------------------------------------------------------'
        If InStr(1, coeff, "-") <> 0 Then addmode = caAddMode.caSub
        ' The checks run in this order because "+-" and "--" both contain "-". The later, more
        ' specific match must overwrite caSub.
        If InStr(1, coeff, "+-") <> 0 Then addmode = caAddMode.caAddNeg
        If InStr(1, coeff, "--") <> 0 Then addmode = caAddMode.caSubNeg
        ' On the first term only a lone minus is shown. SubNeg, minus a negative, shows no sign,
        ' since -(-3) is 3.
        If firstflag Then
            If addmode = caAddMode.caAddNeg Or addmode = caAddMode.caSub Then
                s = "<#minus>" & StripNumCoeff(coeff)
            Else
                s = StripNumCoeff(coeff)
            End If

        Else
            'From here on the first item comming in
            If addmode = caAddMode.caAdd Then s = " <#plus> " & StripNumCoeff(coeff)
            If addmode = caAddMode.caSub Then s = " <#minus> " & StripNumCoeff(coeff)
            ' On later terms a negative value is bracketed after its operator, for example " +
            ' (−3)".
            If addmode = caAddMode.caAddNeg Then s = " <#plus> (<#minus>" & StripNumCoeff(coeff) & ")"
            If addmode = caAddMode.caSubNeg Then s = " <#minus> (<#minus>" & StripNumCoeff(coeff) & ")"
        End If
        Return s
    End Function

    '----------------------------------------------------------------
    '---------------------------------------------------------------- 
    Public Function DoCoeff(ByRef coeff As String, ByRef firstflag As Boolean) As String
        Dim s As String
        s = ""
        Dim addmode = caAddMode.caAdd

        '------------------------------------------------------'
        '-- Get coefficient and index without minus          --'
        '------------------------------------------------------'
        If InStr(1, coeff, "-") <> 0 Then addmode = caAddMode.caSub
        If InStr(1, coeff, "+-") <> 0 Then addmode = caAddMode.caAddNeg
        If InStr(1, coeff, "--") <> 0 Then addmode = caAddMode.caSubNeg
        If firstflag Then
            If addmode = caAddMode.caAddNeg Or addmode = caAddMode.caSub Then
                ' DoCoeff signs terms like DoNumCoeff but never adds brackets, and StripCoeff
                ' drops a coefficient of 1 so that "1x" shows as "x".
                s = "<#minus>" & StripCoeff(coeff)
            Else
                s = StripCoeff(coeff)
            End If

        Else
            'From here on the first item comming in
            If addmode = caAddMode.caAdd Then s = " <#plus> " & StripCoeff(coeff)
            If addmode = caAddMode.caSub Then s = " <#minus> " & StripCoeff(coeff)
            If addmode = caAddMode.caAddNeg Then s = " <#plus> <#minus>" & StripCoeff(coeff)
            If addmode = caAddMode.caSubNeg Then s = " <#minus> <#minus>" & StripCoeff(coeff)
        End If
        Return s
    End Function
    Public Function StripNumCoeff(ByRef coeff As String) As String
        Dim t As String
        Dim i As Integer

        ' All signs are removed here. The caller has already turned them into markup.
        t = Replace(Replace(Trim(coeff), "-", ""), "+", "")
        i = InStr(1, t, "/")
        If i = 0 Then
            Return t
        Else
            Dim r = New ModFractions.fraction
            r.numer = Val(Left$(t, i - 1))
            r.denom = Val(Mid$(t, i + 1))
            Return ModFractions.FractDisplayVIS(r)
        End If
    End Function


    Public Function StripCoeff(ByRef coeff As String) As String
        Dim t As String
        Dim i As Integer

        t = Replace(Replace(Trim(coeff), "-", ""), "+", "")
        i = InStr(1, t, "/")
        If i = 0 Then
            ' A coefficient equal to 1, or n/n, shows as nothing, so only the variable is
            ' displayed.
            If Val(t) = 1 Then
                Return ""
            Else
                Return t
            End If
        Else
            Dim r = New ModFractions.fraction
            r.numer = Val(Left$(t, i - 1))
            r.denom = Val(Mid$(t, i + 1))
            If r.numer = r.denom Then Return ""
            Return ModFractions.FractDisplayVIS(r)
        End If
    End Function
    '----------------------------------------------------------------
    '---------------------------------------------------------------- 
    'This creates the superscript display of an index
    ' an index is a number stored as a string, which may be a fraction
    ' an index of 1 is not displayed
    Public Function DoIndex(ByVal index As String) As String
        Dim i As Integer
        Dim s As String

        '------------------------------------------------------'
        '-- Get the index without spaces                     --'
        '------------------------------------------------------'
        s = Trim(index)
        i = InStr(1, s, "/")
        If i = 0 Then
            ' An index of 1, or n/n, is not shown.
            If Val(s) = 1 Then
                Return ""
            End If
            Return "<^>" & ModAlgebra.Soleterm(s, "") & "<\^>"
        Else
            Dim r = New ModFractions.fraction
            r.numer = Val(Left$(s, i - 1))
            r.denom = Val(Mid$(s, i + 1))
            If r.numer = r.denom Then Return ""
            Return "<^>" & ModFractions.FractDisplayVISinline(r) & "<\^>"
        End If
    End Function

    '---------------------------------------------------------- ------------------'
    'Does the same as dofraccoeff if the firstflag is true and displays a 
    ' leading minus if the coefficient is negative
    ' If firstflag is false it will display the sign properly as add sub addminus subminus
    ' The variable and index are put under the coefficient as a fraction eg 3/(2x^2)
    '----------------------------------------------------------------'
    Public Function DoReciprocalTerm(ByRef coeff As String, ByRef var As String, ByRef index As String, ByRef firstflag As Boolean) As String
        Dim t, ind, n As String
        Dim tdisp As String = ""
        Dim r As Integer
        Dim addmode = caAddMode.caAdd

        '------------------------------------------------------'
        '-- Get coefficient and index without minus          --'
        '------------------------------------------------------' 
        If InStr(1, coeff, "-") <> 0 Then addmode = caAddMode.caSub
        If InStr(1, coeff, "+-") <> 0 Then addmode = caAddMode.caAddNeg
        If InStr(1, coeff, "--") <> 0 Then addmode = caAddMode.caSubNeg
        If firstflag Then
            ' The first-term sign rule matches DoNumCoeff: only Sub and AddNeg show a minus.
            If addmode = caAddMode.caAdd Or addmode = caAddMode.caSubNeg Then tdisp = ""
            If addmode = caAddMode.caSub Or addmode = caAddMode.caAddNeg Then tdisp = "<#minus>"

        Else
            'From here on the first item comming in
            If addmode = caAddMode.caAdd Then tdisp = " <#plus> "
            If addmode = caAddMode.caSub Then tdisp = " <#minus> "
            If addmode = caAddMode.caAddNeg Then tdisp = " <#plus> <#minus>"
            If addmode = caAddMode.caSubNeg Then tdisp = " <#minus> <#minus>"
        End If

        ' The index is shown without its minus, because the term is written under a fraction bar.
        ind = Replace(index, "-", "")
        n = Replace(Replace(Trim(coeff), "-", ""), "+", "")
        r = InStr(1, n, "/")
        t = ""
        'if r <> 0 then leave fraction sign and add in a bar instead to make 
        'e.g. 3/(2*x^2)
        ind = var & DoIndex(ind)
        ' A fractional coefficient keeps its numerator on top and moves its denominator under the
        ' bar in front of the variable. For example, coefficient "3/2", variable x and index "-2"
        ' give 3 over 2x^2.
        If r = 0 Then
            t &= n
        Else
            t &= Left$(n, r - 1)
            ind = Mid$(n, r + 1) & ind
        End If
        tdisp &= ModFractions.FractBig(t, ind)
        Return tdisp

    End Function

    '----------------------------------------------------------------
    '---------------------------------------------------------------- 
    '-- Take in a polynomial p and subs v into it - return the 
    ' return   the value as a string
    '---------------------------------------------------------------- 
    Public Function evaluate(ByRef p As Collection(Of Object), ByVal value As String, Optional ByRef fractflag As Boolean = False) As String
        Dim i As Integer
        Dim s As String = ""
        Dim ss As String = ""
        Dim sd As String
        Dim arr() As String
        Dim s1, s2 As String
        Dim flag1, flag2, flag3, monicflag, zeroflag, zeromodeflag, breakflag As Boolean
        Dim cnumer0, cdenom0 As Integer
        Dim vfract, cfract, cvaluefract, cvalue As ModFractions.fraction
        Dim vnumeric, cnumeric, cvaluenumeric As Double

        ' Infinity is passed straight back, whatever the polynomial.
        If value = "<#infinity>" Then Return value

        If fractflag Then
            ' With fractflag set, value must contain "/", because the second part of the split is
            ' read.
            arr = value.Split("/")
            cfract.numer = arr(0)
            cfract.denom = arr(1)
            vfract.numer = 0
            vfract.denom = 1
        Else
            cnumeric = value
            vnumeric = 0
        End If

        If p(0) Like "pol*" Then
            monicflag = True
            For i = 2 To p.Count - 1
                s1 = p(i)(0)
                If Val(s1) <> 0 Then
                    If fractflag Then
                        'If coeff is a fraction then split it into a fraction
                        If InStr(s1, "/") <> 0 Then
                            ' Coefficients may be "n/d" text. A whole number is taken over 1.
                            arr = s1.Split("/")
                            cvaluefract.numer = arr(0)
                            cvaluefract.denom = arr(1)
                        Else
                            cvaluefract.numer = s1
                            cvaluefract.denom = 1
                        End If
                    Else
                        cvaluenumeric = s1
                    End If
                    s2 = p(i)(1)

                    If Trim(s2) = "0" Then
                        If fractflag Then
                            vfract = ModFractions.FractAdd(vfract, cvaluefract)
                        Else
                            vnumeric = vnumeric + cvaluenumeric
                        End If
                    Else
                        If fractflag Then
                            ' Zero raised to a negative index cannot be evaluated, so the result
                            ' becomes infinity after the loop, whatever the other terms.
                            If cfract.numer = 0 And CSng(s2) < 0 Then
                                breakflag = True
                            Else
                                ' CSng parses the index, so indices here must be plain decimal
                                ' text.
                                cvalue = ModFractions.FractPower(cfract, CSng(s2))
                                vfract = ModFractions.FractAdd(vfract, ModFractions.FractMult(cvaluefract, cvalue))
                            End If
                        Else
                            If cnumeric = 0 And CSng(s2) < 0 Then
                                breakflag = True
                            Else
                                vnumeric = vnumeric + cvaluenumeric * cnumeric ^ CSng(s2)
                            End If
                        End If
                    End If
                End If
            Next i
            If fractflag Then
                s = vfract.numer & "/" & vfract.denom
            Else
                s = vnumeric
            End If
        End If
        ' Products and sums build display text rather than a number, following the same bracket
        ' and zero rules as display. Both "prd" and the "prd1" form from caPrd are products.
        If p(0) Like "prd*" Then
            monicflag = True
            flag1 = True
            flag2 = True
            zeroflag = False
            zeromodeflag = False
            flag3 = False

            If caDisplayRational Then
                cnumer0 = 0
                cdenom0 = 0
                For i = 1 To p.Count - 1
                    s2 = Trim(p(i)(1))
                    If Val(s2) > 0 Then
                        cnumer0 = cnumer0 + 1
                    Else
                        cdenom0 = cdenom0 + 1
                    End If
                Next
            End If
            For i = 1 To p.Count - 1
                s2 = Trim(p(i)(1))
                If caDisplayRational Then
                    If s2 <> "0" Then
                        If IsReference(p(i)(0)) And Not TypeOf p(i)(0) Is String Then
                            sd = display(p(i)(0))
                            If sd = "0" Then
                                If Val(s2) > 0 Then
                                    zeromodeflag = True
                                Else
                                    flag3 = True
                                End If
                            End If
                            If Val(s2) > 0 Then
                                If sd Like "<?>" Or (cnumer0 = 1 And s2 = "1") Then s &= sd Else s &= "(" & sd & ")"
                            Else
                                If sd Like "<?>" Or (cdenom0 = 1 And s2 = "-1") Then ss &= sd Else ss &= "(" & sd & ")"
                            End If
                        Else
                            sd = p(i)(0)
                            If Val(s2) > 0 Then s &= sd Else ss &= sd
                        End If
                        If Val(s2) > 0 Then
                            s &= DoIndex(s2)
                            flag1 = False
                        Else
                            ss &= DoIndex(Replace(s2, "-", ""))
                            flag2 = False
                        End If
                    End If
                Else
                    If s2 <> "0" Then
                        If IsReference(p(i)(0)) And Not TypeOf p(i)(0) Is String Then
                            sd = display(p(i)(0))
                            If sd = "0" Then
                                zeroflag = True
                            End If

                            If sd Like "<?>" Or (p.Count = 2 And s2 = "1") Then s &= sd Else s &= "(" & sd & ")"
                        Else
                            sd = p(i)(0)
                            s &= sd
                        End If
                        s &= DoIndex(s2)
                        monicflag = False
                    End If
                End If
            Next i

            If caDisplayRational Then
                If flag1 Then s = "1"
                If flag2 Then ss = "1"
                If ss <> "1" Then
                    s = ModFractions.FractBig(s, ss)
                End If
                If zeromodeflag Then s = "0"
                ' A zero factor in the numerator wins over a finite fraction. A zero factor in the
                ' denominator gives infinity, and both together give "Undefined".
                If flag3 And Not zeromodeflag Then s = "<#infinity>"
                If flag3 And zeromodeflag Then s = "Undefined"
            Else
                If monicflag Then s = "1"
                If zeroflag Then s = "0"
            End If
        End If

        If p(0) = "sum" Then
            monicflag = True
            '-- If all terms are 0 then return 0                                        --
            For i = 1 To p.Count - 1
                s1 = p(i)(0)
                If Val(s1) <> 0 Then
                    If IsReference(p(i)(1)) And Not TypeOf p(i)(1) Is String Then
                        sd = display(p(i)(1))
                        If sd <> "0" Then
                            ' Do brackets if term is a product eg a(b+c) / only need brackets with sum
                            If p(i)(1)(0) = "prd" Then
                                s &= sd
                            Else
                                s &= "(" & sd & ")"
                            End If
                            monicflag = False
                        End If
                    Else
                        sd = p(i)(1)
                        If Val(sd) = 1 Then
                            s &= DoNumCoeff(s1, monicflag)
                        Else
                            s &= DoCoeff(s1, monicflag) & sd
                        End If
                        monicflag = False
                    End If
                End If
            Next
            'if all coefs are 0 then put in a 0
            If monicflag Then s = "0"
        End If
        ' A zero raised to a negative index overrides any text built above.
        If breakflag Then Return "<#infinity>" Else Return s
    End Function
End Module
