''' <summary>
''' Markup helpers on strings: bold, shrunk and superscript text, and "n/d" fractions as
''' evaluate writes them. Each may be called as an extension or as a plain function.
''' </summary>
Public Module StringExtensions
    ''' <summary>Bold text.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function b(ByVal s As String) As String
        Return "<bb>" & s & "<nn>"
    End Function

    ''' <summary>Shrunk text, as in a table cell.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function shr(ByVal s As String) As String
        Return "<shrink>" & s & "<\shrink>"
    End Function

    ''' <summary>Superscript text, kept even when it is "1" (unlike ix).</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function super(ByVal s As String) As String
        Return "<^>" & s & "<\^>"
    End Function

    ''' <summary>
    ''' "n/d" (or "n") as an XFraction, e.g. "-3/4" → −3/4.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFraction(ByVal s As String) As XFraction
        Dim parts() As String = s.Split("/"c)
        Return New XFraction(CLng(Val(parts(0))), If(parts.Length > 1, CLng(Val(parts(1))), 1))
    End Function

    ''' <summary>
    ''' "n/d" in display markup: a fraction with the sign in front, or the whole number.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function AsFraction(ByVal s As String) As String
        Return ToFraction(s).ToString(False)
    End Function
End Module
