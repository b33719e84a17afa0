Imports System.Drawing.Text

Partial Module MathSet

    Public Const MPVersion As String = "V5.03"

#Region "Constants"

    'GLOBAL VARIABLES USED BY BOTH MODEXAMQ AND MODEXAMA
    'Numbers Used in Examples etc
    Public Const MaxQuestions As Integer = 999

    Public Const MaxParts As Integer = 26 'Max number of sub-parts a question may have
    ''' <summary>
    ''' 4(√2 − 1)/3, the usual control-point distance, as a fraction of the radius, for drawing a
    ''' quarter circle as a cubic Bézier curve.
    ''' </summary>
    Public Const Kappa As Double = 0.5522847498

    'miscellaneous strings
    Public Const grShadeBlack As String = "Hf`0`"
    Public Const grShadeDGrey As String = "Hf`-64`"
    Public Const grShadeGrey As String = "Hf`-128`"
    Public Const grShadeLGrey As String = "Hf`-192`"
    Public Const grShadeWhite As String = "Hf`-255`"
    Public Const grLineBlack As String = "H`0`"
    Public Const grLineDGrey As String = "H`-64`"
    Public Const grLineGrey As String = "H`-128`"
    Public Const grLineLGrey As String = "H`-192`"
    Public Const grLineWhite As String = "H`-255`"
    Public Const grDotted As String = "D`0.05`0.15`"
    Public Const grSolid As String = "D`0`0`"

    'Symbols used in speech bubbles
    Public Const Times As String = " <#times> "
    Public Const Divide As String = " <#divide> "
    Public Const Plus As String = " <#plus> "
    Public Const Minus As String = " <#minus> "
    Public Const PlusMinus As String = "<#plusminus>"
    ''' <summary>
    ''' Unary sign, so it has no spaces, unlike Minus, which pads a binary operator.
    ''' </summary>
    Public Const Neg As String = "<#minus>"
    Public Const Deg As String = "<#degree>"
    Public Const Eq As String = " = "
    Public Const Greater As String = " <#greater> "
    Public Const Less As String = " <#less> "
    Public Const GreaterEq As String = " <#greaterequal> "
    Public Const LessEq As String = " <#lessequal> "
    Public Const Dot As String = " <#dot> "
    ''' <summary>
    ''' Same markup as Times, so a cross product prints with the times sign.
    ''' </summary>
    Public Const Cross As String = " <#times> "
    Public Const Bar As String = "<#vbar>"
    Public Const NL As String = "<cr>"

    'Enclosures
    Public Const MATlbr2 As String = "<AR(><#(top><A\><#(bot><A)>"
    Public Const MATrbr2 As String = "<AL(><#)top><A\><#)bot><A)>"
    Public Const MATlbr3 As String = "<AR(><#(top><A\><#(mid><A\><#(bot><A)>"
    Public Const MATrbr3 As String = "<AL(><#)top><A\><#)mid><A\><#)bot><A)>"

    Public Const MATlsq2 As String = "<AR(><#[top><A\><#[bot><A)>"
    Public Const MATrsq2 As String = "<AL(><#]top><A\><#]bot><A)>"
    Public Const MATlsq3 As String = "<AR(><#[top><A\><#[mid><A\><#[bot><A)>"
    Public Const MATrsq3 As String = "<AL(><#]top><A\><#]mid><A\><#]bot><A)>"

    Public Const MATvec2 As String = "<AC(>{0}<A\>{1}<A)>"
    Public Const MATvec3 As String = "<AC(>{0}<A\>{1}<A\>{2}<A)>"
    Public Const MATabs2 As String = "<AC(><#vbar><A\><#vbar><A)>"
    Public Const MATabs3 As String = "<AC(><#vbar><A\><#vbar><A\><#vbar><A)>"

    Public Const MATinv2 As String = "<AC(><^><#minus>1<\^><A\><A)>"
    Public Const MATinv3 As String = "<AC(><^><#minus>1<\^><A\><A\><A)>"

    Public Const MATsqr2 As String = "<AC(><2><A\><A)>"
    Public Const MATsqr3 As String = "<AC(><2><A\><A\><A)>"

    Public Const Hi2 As String = "<AR(><2><A\><A)>"


    'Calculus integrals
    Public Const MATint As String = "<#integral>"
    Public Const MATint2 As String = "<AL(><#integraltp><A\><#integralbt><A)>"
    Public Const MATlimits2 As String = "<AL(><^>{1}<\^><A\><_>{0}<\_><A)>"
    Public Const MATint3 As String = "<AL(><#integraltp><A\><#integralex><A\><#integralbt><A)>"
    Public Const MATlimits3 As String = "<AL(><^>{1}<\^><A\><A\><_>{0}<\_><A)>"

    'Venns 
    Public Const Venn2_72 As String = "<gg:0,0,7.2,4.0,-1>W`0.02`" _
        & "E`2.7`2.0`1.8`1.5'" _
        & "S`E`4.5`2.0`1.8`1.5'" _
        & "S`T`1.2`3.4`{0}`" _
        & "T`6.0`3.4`{1}`" _
        & "T`1.8`2.0`{2}`" _
        & "T`3.6`2.0`{3}`" _
        & "T`5.4`2.0`{4}`" _
        & "T`6.3`0.6`{5}`" _
        & "M`0`0`L`7.2`0`L`7.2`4.0`L`0`4.0`L`0`0`S<\gg>"

    ''' <summary>
    ''' The closing path draws the border at the width and height given in the gg header, so the two
    ''' must change together. Values fill the slots by position.
    ''' </summary>
    Public Const Venn3_72 As String = "<gg:0,0,7.2,4.6,-1>W`0.02`" _
        & "E`2.7`2.7`2.2`1.4`S`E`4.5`2.7`2.2`1.4`S`E`3.6`1.6`2.5`1.2`S`" _
        & "T`1.0`4.0`{0}`" _
        & "T`6.2`4.0`{1}`" _
        & "T`1.5`0.6`{2}`" _
        & "T`1.5`3.1`{3}`" _
        & "T`3.6`3.4`{4}`" _
        & "T`5.7`3.1`{5}`" _
        & "T`3.6`2.2`{6}`" _
        & "T`2.0`1.9`{7}`" _
        & "T`5.2`1.9`{8}`" _
        & "T`3.6`0.9`{9}`" _
        & "T`6.3`0.6`{10}`" _
        & "M`0`0`L`7.2`0`L`7.2`4.6`L`0`4.6`L`0`0`S<\gg>"

    Public Const Euler121_72 As String = "<gg:0,0,7.2,4.0,-1>W`0.02`" _
        & "E`1.6`2.0`1.4`1.2`S`E`3.6`2.0`2.0`1.4'S`E`5.6`2.0`1.4`1.2`" _
        & "S`T`1.4`3.5`{0}`" _
        & "T`3.6`3.7`{1}`" _
        & "T`5.8`3.5`{2}`" _
        & "T`0.9`2.0`{3}`" _
        & "T`2.3`2.0`{4}`" _
        & "T`3.6`2.0`{5}`" _
        & "T`4.9`2.0`{6}`" _
        & "T`6.3`2.0`{7}`" _
        & "T`6.3`0.4`{8}`" _
        & "M`0`0`L`7.2`0`L`7.2`4.0`L`0`4.0`L`0`0`S<\gg>"

    ''' <summary>
    ''' {0} and {1} each appear twice, the second time with a prime mark, so one value labels both a
    ''' category and its complement. {2} to {10} fill the 3 by 3 body row by row from the top, and
    ''' the right column and bottom row hold the totals. The top-left cell is left without outer
    ''' edges.
    ''' </summary>
    Public Const TwoWay_72 As String = "<gg:0,0,7.2,3.2,-1>W`0.02`" _
        & "M`7.2`0`L`0`0`L`0`0.8`L`7.2`0.8`L`7.2`1.6`L`0`1.6`L`0`2.4`L`7.2`2.4`L`7.2`3.2`L`1.8`3.2`S`" _
        & "M`0`2.4`L`0`0`L`1.8`0`L`1.8`3.2`L`3.6`3.2`L`3.6`0`L`5.4`0`L`5.4`3.2`L`7.2`3.2`L`7.2`0`S`" _
        & "T`0.9`0.4`Total`" _
        & "T`6.3`2.8`Total`" _
        & "T`2.7`2.8`{0}`" _
        & "T`4.5`2.8`{0} <#prime>`" _
        & "T`0.9`2.0`{1}`" _
        & "T`0.9`1.2`{1} <#prime>`" _
        & "T`2.7`2.0`{2}`" _
        & "T`4.5`2.0`{3}`" _
        & "T`6.3`2.0`{4}`" _
        & "T`2.7`1.2`{5}`" _
        & "T`4.5`1.2`{6}`" _
        & "T`6.3`1.2`{7}`" _
        & "T`2.7`0.4`{8}`" _
        & "T`4.5`0.4`{9}`" _
        & "T`6.3`0.4`{10}" _
        & "<\gg>"

#End Region 'Constants

#Region "Declarations"

    'GLOBAL VARIABLES USED BY BOTH MODEXAMQ AND MODEXAMA
    'Arrays for APPDATA
    Public UserName As String
    Public AppPath As String
    Public UserPath As String
    Public cr As String
    Private TopicSplit, SubtopicSplit As Object
    Private NumSubtopics As Integer
    Private TopicName As String
    Private Subtopic As String
    Public SchoolName As String
    Public AuthCode As String
    Public ExpiryDate As Date

    'Counters
    Public SpcBeforeMain As Single
    Public SpcBeforeSub As Single

    'PRINT OPTION VARIABLES 
    Public optFontname As Integer
    Public optFontsize As Integer
    Public optStyle As Integer
    Public optFormulae As Boolean, optExamples As Boolean, optExamStyle As Boolean, optHideAnswers As Boolean
    Public optShowQuestions As Boolean, optShowAnswers As Boolean
    Public optWorkingSpace As Integer
    Public optSeed As Integer
    Public MarginTop As Integer
    Public MarginBottom As Integer
    Public MarginLeft As Integer
    Public MarginRight As Integer
    Public ExamSchoolName As String
    Public ExamDate As String
    Public ExamGroup As String
    Public ExamTime As String
    Public ExamRubric As String
    Public ExamTitle As String
    Public stockrubric As String
    Public DirtyFlag As Boolean     'Value is true if changes made since last save.
    Public SavefilenameFlag As Boolean  'Value is true if save filename is set
    Public Savefilename As String   'Value is latest save filename

    'Globals used for PDF printing
    Public PrintWidth As Single
    Public PrintHeight As Single

    'Globals used for caching
    Public Cache As System.Text.StringBuilder 'Global storage for cache
    Public CacheFlag As Boolean        'Value is true, if cache is active (i.e. printing a question).
    Public AbortPrint As Boolean       'Value is true, if user initiated cancel in progress window.
    'Required for random numbers
    Public RandomClass As Random

    'some locale specific information
    Public DecimalSeparator As String
    Public ListSeparator As String
    Public ListSeparatorSp As String

    'flags set during initialisation
    Public MachineLocale As String
    Public MPLocale As String
    Public MPWebsite As String
    Public MPWebBuy As String

    'Formulae
    Public FormulaPythag As String
    Public FormulaSOHCAHTOA As String
    Public FormulaCircle As String
    Public FormulaPrism As String
    Public FormulaSphere As String
    Public FormulaCone As String
    Public FormulaCylinder As String
    Public FormulaTriangleABC As String
    Public FormulaQuadratic As String
    Public FormulaTrapezium As String

    'Prompt text for the user 
    Public TxTopicDoesNotExist As String
    Public TxWorkOut As String
    Public TxWorkOutAllDigits As String
    Public TxWorkOutAllFactors As String
    Public TxListAllFactors As String
    Public TxWriteAsProductOfPrimeFactors As String
    Public TxFindHCF As String
    Public TxFindLCM As String
    Public TxCancelDownFraction As String
    Public TxFillInMissingNumber As String
    Public TxConvertFractions As String
    Public TxToMixed As String
    Public TxToTopHeavy As String
    Public TxConvertRecurringToFraction As String
    Public TxSimplifySurds As String
    Public TxSimplifyInIndexForm As String
    Public TxShadeVennRegions As String
    Public TxIdentifyVennRegions As String
    Public TxSimplify As String
    Public TxSolve As String
    Public TxMultiplyOutSimplify As String
    Public TxFactorise As String
    Public TxSimplifyAFAP As String
    Public TxMakeXSubject As String
    Public TxSolveByFactorising As String
    Public TxSolveQuadFormulaSurd As String
    Public TxSolveQuadFormulaDecimal As String
    Public TxSolveSimultaneous As String
    Public TxShadeUnwantedRegion As String
    Public TxIdentifyUnshadedRegion As String

    'transformation matrix constants 
    Public MatIdentity As ModGraphics.TransMat
    Public Mat90 As ModGraphics.TransMat
    Public Mat180 As ModGraphics.TransMat
    Public Mat270 As ModGraphics.TransMat
    Public MatRefl0 As ModGraphics.TransMat
    Public MatRefl90 As ModGraphics.TransMat
    Public MatRefl45 As ModGraphics.TransMat
    Public MatRefl135 As ModGraphics.TransMat
    Public MatEnlarge2 As ModGraphics.TransMat
    Public MatEnlarge3 As ModGraphics.TransMat
    Public MatEnlarge4 As ModGraphics.TransMat

    'Interface to PDFSharp
    Public classpdf As DoPDF
    'Basic App data
    Public AppName As String
    Public FileSuffix As String
    Public LicenceFile As String
    Public Const MPReleaseDate As Date = #2020-2-24#
    Public chksum2 As Integer
    Public chkseed As Integer       'used to force checksum change each release.

#End Region

    'Arrays for storing questions and answers as created by code
    Public q(MaxQuestions, MaxParts) As String
    Public an(MaxQuestions, MaxParts) As String

    'Array to store number of parts for each question
    Public NumParts(MaxQuestions) As Integer
    Private SubtopicCode(999) As Integer

    ''' <summary>
    ''' Index 0 is a placeholder, so real colours start at 1.
    ''' </summary>
    Public colour() As String = {"null", "red", "magenta", "yellow", "green", "cyan", "blue", "white", "lightgrey", "darkgrey", "black", "navy", "midblue"}
    Public mm(MaxQuestions, MaxParts) As Metric

    Public Parts(MaxQuestions) As SubCount

    'Dictionary to store all the entries 
    Public Dict As New Dictionary(Of String, Ditems)

    'This is a width table for calculating column widths. Since many strings contain markup noting
    'superscripting, enclosures etc., it would be difficult and time consuming to calculate column 
    'width by interogation of the grid classes. By knowing the width of each character, the column
    'width can be approximated to an acceptable level for aligning formulae, matrices and simultaneous
    'equations.

    'These tables are dependent on the fonts used. A set might exist for other fonts.

    'The tables are complete for the dots at the moment and possibly will remain that way.

    Public WidthFont(,) As Integer = {{333, 250, 333, 408, 500, 500, 833, 778, 180, 333, 333, 500, 564, 250, 333, 250, 278, 500, 500, 500, 500, 500, 500, 500, 500, 500, 500, 278, 278, 564, 564, 564, 444, 921, 722, 667, 667, 722, 611, 556, 722, 722, 333, 389, 722, 611, 889, 722, 722, 556, 722, 667, 556, 611, 722, 722, 944, 722, 722, 611, 333, 278, 333, 469, 500, 333, 444, 500, 444, 500, 444, 333, 500, 500, 278, 278, 500, 278, 778, 500, 500, 500, 500, 333, 389, 278, 500, 500, 722, 500, 500, 444, 480, 200, 480, 541, 778, 500, 778, 333, 500, 444, 1000, 500, 500, 333, 1000, 556, 333, 889, 778, 611, 778, 778, 333, 333, 444, 444, 350, 500, 1000, 333, 980, 389, 333, 722, 778, 444, 722, 250, 333, 500, 500, 500, 500, 200, 500, 333, 760, 276, 500, 564, 333, 760, 500, 400, 549, 300, 300, 333, 576, 453, 250, 333, 300, 310, 500, 750, 750, 750, 444, 722, 722, 722, 722, 722, 722, 889, 667, 611, 611, 611, 611, 333, 333, 333, 333, 722, 722, 722, 722, 722, 722, 722, 564, 722, 722, 722, 722, 722, 722, 556, 500, 444, 444, 444, 444, 444, 444, 667, 444, 444, 444, 444, 444, 278, 278, 278, 278, 500, 500, 500, 500, 500, 500, 500, 549, 500, 500, 500, 500, 500, 500, 500, 500},
                                {272, 278, 278, 355, 556, 556, 889, 667, 191, 333, 333, 389, 584, 278, 333, 278, 278, 556, 556, 556, 556, 556, 556, 556, 556, 556, 556, 278, 278, 584, 584, 584, 556, 1015, 667, 667, 722, 722, 667, 611, 778, 722, 278, 500, 667, 556, 833, 722, 778, 667, 778, 722, 667, 611, 722, 667, 944, 667, 667, 611, 278, 278, 278, 469, 556, 333, 556, 556, 500, 556, 556, 278, 556, 556, 222, 222, 500, 222, 833, 556, 556, 556, 556, 333, 500, 278, 556, 500, 722, 500, 500, 500, 334, 260, 334, 584, 750, 556, 750, 222, 556, 333, 1000, 556, 556, 333, 1000, 667, 333, 1000, 750, 611, 750, 750, 222, 222, 333, 333, 350, 556, 1000, 333, 1000, 500, 333, 944, 750, 500, 667, 278, 333, 556, 556, 556, 556, 260, 556, 333, 737, 370, 556, 584, 333, 737, 552, 400, 549, 333, 333, 333, 576, 537, 278, 333, 333, 365, 556, 834, 834, 834, 611, 667, 667, 667, 667, 667, 667, 1000, 722, 667, 667, 667, 667, 278, 278, 278, 278, 722, 722, 778, 778, 778, 778, 778, 584, 778, 722, 722, 722, 722, 667, 667, 611, 556, 556, 556, 556, 556, 556, 889, 500, 556, 556, 556, 556, 278, 278, 278, 278, 556, 556, 556, 556, 556, 556, 556, 549, 611, 556, 556, 556, 556, 500, 556, 500}}


    Public fontlist() As String = {"Times", "Arial", "LibreBaskerville", "Optimum", "ChampagneLimousines", "Saira", "Gelpen", "ArchitectsDaughter", "Cadman", "OpenDyslexicAlta", "SylexiadSans", "Luciole"}
    Public pfc(24) As PrivateFontCollection 'all fonts will be held in this array, rather than a list or dictionary. Text is probably faster. char escapement required so no benefit scanning list.

    ''' <summary>
    ''' Rebuilds every pool from scratch, so all shuffles and positions are lost. Dict.Add throws on
    ''' a repeated key, so keys must be unique across both resource files and the generated pools
    ''' below.
    ''' </summary>
    Public Sub resetvars() 'Set some additional values.

        System.Array.Clear(q, 0, q.Length)
        System.Array.Clear(an, 0, an.Length)
        System.Array.Clear(mm, 0, mm.Length)
        ' Clearing first lets resetvars run again without Add failing on keys that already exist.
        Dict.Clear()

        'Fill dictionary with defaults from the resource files.
        'a=outer counter. b=inner counter. c=list of +/- pairs from 2 to 10. d and e strings to hold lists of ranges of numbers 
        'f g=similar strings to hold lists of fractions 

        Dim a, b As Integer
        Dim c, d, e, f, g, h, i, j As String
        'd=list of + ve numbers
        'e=list of +/- posit and negative numbers
        'f=list of +/- posit and negative fractions including integers
        'g=list of fractions which are 1 or more
        'h=list of single digit fractions
        'i=list of positive integer fractions
        'j=just a list of fractions other than 1.
        Dim Q1 As String = My.Resources.DictionaryNumericData
        Dim key, text As String
        Dim S1() As String = Q1.Split({vbCrLf}, StringSplitOptions.None) 'split the question block on cr-lf, and then pick out first word before beginning processing for the respective search key.
        Dim A1(), S2() As String
        ' Lines split only on CR-LF, so a resource saved with bare LF line ends reads as one line.
        ' Every used line needs "key|values"; a line without "|" throws.
        Dim ubound As Integer = S1.GetUpperBound(0)
        For a = 0 To ubound
            A1 = S1(a).Split("|")
            If A1(0) = "" Then Continue For
            If A1(0)(0) = "#" Then Continue For
            ' Only the whole list is trimmed, not each value, so spaces after commas stay in the
            ' values.
            S2 = A1(1).Trim.Split(",")
            Dict.Add(A1(0).Trim, New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        Next

        'Build a set and format it (2,-1,0,1,2)
        c = ""
        d = ""
        e = ""
        ' e, f and i keep their leading comma so they can be appended straight after d. c, d, g, h
        ' and j have theirs cut off below.
        f = ",0/0"
        g = ""
        h = ""
        i = ",0/0"
        j = ""
        For a = 1 To 10
            For b = 1 To 10
                ' Every a/b with a and b from 2 to 10 in all four sign combinations: 9 × 9 × 4 =
                ' 324 entries.
                If a > 1 And b > 1 Then c = c & "," & a & "/" & b & "," & (0 - a) & "/" & b & "," & a & "/" & (0 - b) & "," & (0 - a) & "/" & (0 - b)
                d = d & "," & a & "/" & b
                e = e & "," & (0 - a) & "/" & b
                e = e & "," & a & "/" & (0 - b)
                e = e & "," & (0 - a) & "/" & (0 - b)
                ' g keeps a >= b (55 entries), h keeps 2 to 9 only (64), and j drops equal pairs
                ' (90).
                If a >= b Then g = g & "," & a & "/" & b
                If a < 10 And b < 10 And a > 1 And b > 1 Then h = h & "," & a & "/" & b
                If a <> b Then j = j & "," & a & "/" & b
            Next
            ' i adds a/0 and 0/a, and f also adds -a/0 and 0/-a. With the leading "0/0" that makes
            ' 21 and 41 entries.
            i = i & "," & a & "/0,0/" & a
            f = f & "," & a & "/0,0/" & a
            f = f & "," & (0 - a) & "/0,0/" & (0 - a)
        Next

        c = Mid(c, 2)
        d = Mid(d, 2)
        g = Mid(g, 2)
        h = Mid(h, 2)
        j = Mid(j, 2)

        S2 = d.Split(",")
        Dict.Add("pair1-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = (d & e).Split(",")
        ' 100 all-positive pairs plus 300 with at least one negative.
        Dict.Add("+-pair1-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = e.Substring(1).Split(",")
        ' 300 entries, each with at least one negative.
        Dict.Add("-alwayspair1-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = c.Split(",")
        Dict.Add("+-pair2-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = (d & e & f).Split(",")
        ' 100 + 300 + 41 = 441 entries, the only pool here with zeros and negatives together.
        Dict.Add("+-0pair1-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = (d & i).Split(",")
        ' 100 + 21 = 121 entries, including "0/0".
        Dict.Add("pair0-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = g.Split(",")
        Dict.Add("hilo1-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = h.Split(",")
        Dict.Add("pair2-9", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        ' The 64 pairs from h plus 17 pairs containing 10 give all 81 pairs from 2 to 10, with
        ' 10/10 once.
        S2 = (h & ",2/10,3/10,4/10,5/10,6/10,7/10,8/10,9/10,10/10,10/9,10/8,10/7,10/6,10/5,10/4,10/3,10/2").Split(",")
        Dict.Add("pair2-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
        S2 = j.Split(",")
        Dict.Add("pairdiff1-10", New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})

        Dim S As String = My.Resources.DictionaryTextData
        S1 = S.Split({vbCrLf}, StringSplitOptions.None)
        ubound = S1.GetUpperBound(0)
        For a = 0 To ubound
            A1 = S1(a).Split("|")
            If A1(0) = "" Then Continue For
            If A1(0)(0) = "#" Then Continue For
            key = A1(0).Trim : text = A1(1)
            ' A value list ending in a comma continues on the following lines until one does not.
            ' A continuation line's key is ignored, but it still needs "|". Text values are not
            ' trimmed.
            If Right(A1(1), 1) <> "," Then
                S2 = text.Split(",")
                Dict.Add(key, New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
            Else
                Do
                    ' Advancing the For counter here makes the outer loop resume after the last
                    ' continuation line. A list whose final line still ends in a comma runs past
                    ' the end of S1.
                    a += 1
                    A1 = S1(a).Split("|")
                    text += A1(1)
                Loop While Right(A1(1), 1) = ","
                S2 = text.Split(",")
                Dict.Add(key, New Ditems With {.pointer = 9999, .ubound = S2.GetUpperBound(0), .entry = S2})
            End If
        Next

        'Initialise the transformation matrices classes by filling the array, systematically.
        MatIdentity.m1 = 1.0 : MatIdentity.m2 = 0.0 : MatIdentity.m3 = 0.0 : MatIdentity.m4 = 1.0
        ' Mat90 and Mat270 are each other's inverse. Mat180 and every reflection are their own
        ' inverse.
        Mat180.m1 = -1.0 : Mat180.m2 = 0.0 : Mat180.m3 = 0.0 : Mat180.m4 = -1.0
        Mat90.m1 = 0.0 : Mat90.m2 = -1.0 : Mat90.m3 = 1.0 : Mat90.m4 = 0.0
        Mat270.m1 = 0.0 : Mat270.m2 = 1.0 : Mat270.m3 = -1.0 : Mat270.m4 = 0.0
        MatRefl0.m1 = 1.0 : MatRefl0.m2 = 0.0 : MatRefl0.m3 = 0.0 : MatRefl0.m4 = -1.0
        MatRefl90.m1 = -1.0 : MatRefl90.m2 = 0.0 : MatRefl90.m3 = 0.0 : MatRefl90.m4 = 1.0
        MatRefl45.m1 = 0.0 : MatRefl45.m2 = 1.0 : MatRefl45.m3 = 1.0 : MatRefl45.m4 = 0.0
        MatRefl135.m1 = 0.0 : MatRefl135.m2 = -1.0 : MatRefl135.m3 = -1.0 : MatRefl135.m4 = 0.0
        MatEnlarge2.m1 = 2.0 : MatEnlarge2.m2 = 0.0 : MatEnlarge2.m3 = 0.0 : MatEnlarge2.m4 = 2.0
        MatEnlarge3.m1 = 3.0 : MatEnlarge3.m2 = 0.0 : MatEnlarge3.m3 = 0.0 : MatEnlarge3.m4 = 3.0
        MatEnlarge4.m1 = 4.0 : MatEnlarge4.m2 = 0.0 : MatEnlarge4.m3 = 0.0 : MatEnlarge4.m4 = 4.0

    End Sub

    ''' <summary>
    ''' Returns the next value from a shuffled pool of every integer from a to b. The pool is built
    ''' on first use and kept in Dict under a key such as "ran1-6", or "ran1-6:x" when t is "x". A
    ''' different t gives an independent pool over the same range. a must not exceed b, or Substring
    ''' fails on the empty list.
    ''' </summary>
    Public Function rand(ByRef a As Integer, ByRef b As Integer, Optional ByRef t As String = "") As Integer

        'Simple method to return next random integer from sequence in Dict, resets when needed
        'This will generate a dictionary with the range requested if one is not found.
        Dim key As String = ""

        'Generate key from the values that have been passed.
        key = "ran" & a & "-" & b & If(t <> "", ":" & t, "")

        'Check Dictionary to see if key is present, if not insert default data!!
        If Dict.ContainsKey(key) Then Return GD1(key)

        'create a random number sequence in the user specified range. 
        Dim ranstring As String = ""
        Dim i As Integer, ranarray() As String
        For i = a To b
            ranstring &= "," & i
        Next
        ranstring = ranstring.Substring(1)
        ranarray = ranstring.Split(",")
        Dict.Add(key, New Ditems With {.pointer = 9999, .ubound = ranarray.GetUpperBound(0), .entry = ranarray})
        ' The stored string is converted to Integer on return.
        Return GD1(key)

    End Function

    ''' <summary>
    ''' As rand, but zero is left out: -2 to 2 gives the pool -2, -1, 1, 2 under "ranNoZ-2-2". The
    ''' range must hold at least one non-zero value.
    ''' </summary>
    Public Function randZeroless(ByRef a As Integer, ByRef b As Integer, Optional ByRef t As String = "") As Integer

        'Simple method to return next random integer from set sequence, resets when needed
        'This will generate a dictionary with the range requested if one is not found.
        Dim key As String = ""

        'Generate key from the values that have been passed.
        key = "ranNoZ" & a & "-" & b & If(t <> "", ":" & t, "")

        'Check Dictionary to see if key is present, if not insert default data!!
        If Dict.ContainsKey(key) Then Return GD1(key)

        'create a random number sequence in the user specified range. 
        Dim ranstring As String = ""
        Dim i As Integer, ranarray() As String
        For i = a To b
            If i <> 0 Then ranstring &= "," & i
        Next
        ranstring = ranstring.Substring(1)
        ranarray = ranstring.Split(",")
        Dict.Add(key, New Ditems With {.pointer = 9999, .ubound = ranarray.GetUpperBound(0), .entry = ranarray})
        Return GD1(key)

    End Function

    ''' <summary>
    ''' Returns the next entry of the named pool, shuffling on first use and after each full pass,
    ''' so every entry comes up once per pass. A key that is not in Dict throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Function GD(ByRef key As String) As String()
        'Segment extracts the nth istance from a dictionary entry and increments pointer
        Dim di As Ditems = Dict(key)
        Dim p As Integer = di.pointer
        Dim i, n As Integer
        ' 9999 marks a pool that has never been drawn from. The first draw shuffles the whole pool
        ' with a Fisher–Yates pass. Every pool is created with this value, so a pool rebuilt by
        ' resetvars starts fresh.
        If p = 9999 Then 'set up random order
            Dim ubound As Integer = di.ubound
            For i = ubound To 1 Step -1
                n = Ran(0, i)
                Swap(di.entry(i), di.entry(n))
            Next
            p = 0
        End If
        ' Entries hold values separated by "/". For example "3/-4" gives {"3", "-4"}, and an entry
        ' without "/" gives a single value.
        Dim pair() As String = di.entry(p).Split("/")
        p += 1
        Dim ubound1 As Integer = di.ubound 'Reaches last element of array
        If p = ubound1 + 1 Then 'Back to start, reshuffle the deck
            p = 0
            ' A pass is used up, so the pool is reshuffled in three overlapping bands rather than
            ' in full. The bounds use "/" and are rounded to Integer when the loop starts, and
            ' halves round to even: ubound 9 gives a start of 4, not 5.
            For i = ubound1 / 2 To 1 Step -1
                n = Ran(0, i)
                Swap(di.entry(i), di.entry(n))
            Next
            ' The middle band lets entries cross between the two halves. With ubound 8 it swaps
            ' among slots 2 to 6.
            For i = 3 * ubound1 / 4 To ubound1 / 4 + 1 Step -1
                n = Ran(ubound1 / 4, i)
                Swap(di.entry(i), di.entry(n))
            Next
            ' This band runs last and swaps only inside the upper half. So entries drawn in the
            ' last quarter of a pass cannot reach the first half of the next pass, as long as Ran
            ' stays within its bounds. With ubound 8, slots 7 and 8 only move among slots 5 to 8.
            ' This is what stops a value coming round again straight away.
            For i = ubound1 To ubound1 / 2 + 2 Step -1
                n = Ran(ubound1 / 2 + 1, i)
                Swap(di.entry(i), di.entry(n))
            Next
        End If
        di.pointer = p
        di = Nothing
        Return pair
    End Function
    'return a 1 element array in an object
    Public Sub GD1(ByRef key As String, ByRef a As Object)
        Dim pair As String() = GD(key)
        a = pair(0)
    End Sub
    'and 2..5 
    Public Sub GD2(ByRef key As String, ByRef a As Object, ByRef b As Object)
        ' GD2 to GD5 index the split entry directly, so every entry in the pool must hold at least
        ' as many "/" parts as values requested, or an IndexOutOfRangeException follows.
        Dim pair As String() = GD(key)
        a = pair(0)
        b = pair(1)
    End Sub
    Public Sub GD3(ByRef key As String, ByRef a As Object, ByRef b As Object, ByRef c As Object)
        Dim pair As String() = GD(key)
        a = pair(0)
        b = pair(1)
        c = pair(2)
    End Sub

    Public Sub GD4(ByRef key As String, ByRef a As Object, ByRef b As Object, ByRef c As Object, ByRef d As Object)
        Dim pair As String() = GD(key)
        a = pair(0)
        b = pair(1)
        c = pair(2)
        d = pair(3)
    End Sub
    Public Sub GD5(ByRef key As String, ByRef a As Object, ByRef b As Object, ByRef c As Object, ByRef d As Object, ByRef e As Object)
        Dim pair As String() = GD(key)
        a = pair(0)
        b = pair(1)
        c = pair(2)
        d = pair(3)
        e = pair(4)
    End Sub
    Public Function GDvector2(ByRef key As String) As Vector2
        Dim pair As String() = GD(key)
        GDvector2 = New Vector2(pair(0), pair(1))
    End Function
    Public Function GDfraction(ByRef key As String) As XFraction
        Dim pair As String() = GD(key)
        GDfraction = New XFraction(pair(0), pair(1))
    End Function
    Public Function GD1(ByRef key As String) As Object
        Dim pair As String() = GD(key)
        GD1 = pair(0)

    End Function

End Module
