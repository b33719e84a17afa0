' Supplies helpers for building question sheets: a shuffled order of subtopic codes chosen by
' question number, blank answer space sized by option settings, English plurals, and text
' measuring and wrapping for the PDF output. GetQ reads the module-level SubtopicCode array and
' NumSubtopics count, reshuffles through Mix at the start of each cycle, and leaves the chosen
' code in wr. FormatText measures every word through TextLength, which strips markup tags before
' asking classpdf.QLen for a width.
Partial Module MathSet


    ''' <summary>Changes the order of the 2 terms</summary>
    Public Sub Swap(ByRef a As Object, ByRef b As Object)
        Dim c As Object
        c = a
        a = b
        b = c
    End Sub

#Region "Randoms"

    ' Takes the list of subtopic codes and mixes the order so the questions are in random order.

    Public Sub [Mix]()
        Dim I As Integer
        Dim J As Integer
        If NumSubtopics > 0 Then  ' there are multiple subtopics
            ' Walks down from the last index and swaps each slot with one picked by
            ' ModNumeric.Ran(0, I), so slots 0 to NumSubtopics all take part in the shuffle.
            For I = NumSubtopics To 1 Step -1
                J = ModNumeric.Ran(0, I)
                Swap(SubtopicCode(I), SubtopicCode(J))
            Next
        End If
    End Sub

    Public Sub GetQ(ByRef i As Integer)
        If NumSubtopics = 0 Then
            wr = SubtopicCode(0)
        Else
            Dim t As Integer
            ' Cycles through NumSubtopics + 1 codes, with i expected to start at 1. For example,
            ' with NumSubtopics = 3, both i = 1 and i = 5 give t = 0, so the list is reshuffled
            ' before questions 1, 5, 9 and so on.
            t = (i - 1) Mod (NumSubtopics + 1)
            If t = 0 And NumSubtopics > 0 Then [Mix]()
            wr = SubtopicCode(t)
        End If
    End Sub

#End Region

    ''' <summary>Provides appropriate Answer space which depends on the amount of space required and the answer format</summary>
    Public Function AnsSpace(ByRef i As mpAnswerOptions, Optional ByRef equals As Boolean = True) As String
        Dim I2 As Integer
        Dim I3 As Integer

        AnsSpace = ""

        If optWorkingSpace = 0 Then Exit Function
        ' The last digit of i picks the underline length (1 to 4), and i \ 20 gives the number of
        ' line-break blocks. For example, i = 42 gives I2 = 2 (ten underscores) and I3 = 2.
        I2 = i Mod 10
        I3 = i \ 20
        ' A setting above 2 forces at least one block of breaks, which also drops the equals sign
        ' below.
        If optWorkingSpace > 2 And I3 = 0 Then I3 = 1
        If I3 = 0 Then AnsSpace = If(equals, Eq, " ")
        ' Each "<cr>" is 4 characters, so this takes I3 * optWorkingSpace tags, capped at the 24
        ' in the literal. For example, I3 = 2 with optWorkingSpace = 1 takes 8 characters, which
        ' is two "<cr>".
        If I3 > 0 Then AnsSpace = AnsSpace & Left("<cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr><cr>", I3 * optWorkingSpace * 4)
        If I2 = 1 Then AnsSpace = AnsSpace & "_____"
        If I2 = 2 Then AnsSpace = AnsSpace & "__________"
        If I2 = 3 Then AnsSpace = AnsSpace & "____________________"
        If I2 = 4 Then AnsSpace = AnsSpace & "____________________________________________________________"
        Exit Function
    End Function

#Region "Formating"

    ''' <summary>Provides the plural of an English word</summary>
    Public Function Plural(ByRef t As String, ByRef i As Integer) As String
        ' Only a count of exactly 1 keeps the singular, so 0 gives the plural.
        If i = 1 Then Return t
        Dim lc As String
        Dim s As String
        Dim e As String

        Select Case t.ToLower
            Case "child" : Return t & "ren"
            Case "man" : Return "men"
            Case "woman" : Return "women"
            Case Else
                lc = "." & t.ToLower & "."
                ' Dots on both sides make this a whole-word match. For example, "her" becomes
                ' ".her.", which does not match inside ".hero.".
                If ".potato.tomato.hero.echo.veto.torpedo.embargo.".Contains(lc) Then Return t & "es"
                ' Drops the final "f" and adds "ves", so "leaf" becomes "lea" plus "ves".
                If ".calf.leaf.wolf.half.shelf.scarf.loaf.elf.thief.self.hoof.".Contains(lc) Then Return Left(t, Len(t) - 1) & "ves"
                Select Case t.ToLower
                    Case "life" : Return "lives"
                    Case "wife" : Return "wives"
                    Case "knife" : Return "knives"
                    Case "ox" : Return "oxen"
                    Case "foot" : Return "feet"
                    Case "mouse" : Return "mice"
                    Case "louse" : Return "lice"
                    Case "tooth" : Return "teeth"
                    Case "goose" : Return "geese"
                    Case "penny" : Return "pence"
                    Case "die" : Return "dice"
                    Case "vertex" : Return "vertices"
                    Case "matrix" : Return "matrices"
                    Case "index" : Return "indices"
                    Case "axis" : Return "axes"
                    Case "polyhedron" : Return "polyhedra"
                    Case Else
                        If ".bison.buffalo.deer.fish.moose.pike.sheep.salmon.trout.swine.series.".Contains(lc) Then Return t ' group names
                End Select
                s = Right(t, 1)
                e = Right(t, 2)
                ' A y after a letter other than a, e or o becomes "ies", so "dairy" becomes
                ' "dairies".
                If s = "y" And e <> "ay" And e <> "ey" And e <> "oy" Then Return Left(t, Len(t) - 1) & "ies" ' dairy; but say, donkey
                If s = "s" Or s = "x" Or e = "sh" Or e = "ch" Then Return t & "es"
        End Select
        Return t & "s"
    End Function

    ''' <summary>Provides the length of a phrase for the PDF document. It does not work for maths phrases.</summary>
    Public Function TextLength(ByRef Phrase As String) As Single
        ' Some phrases need <> removed first.
        Dim s As String
        s = Phrase
        If s.Contains("<") Then
            ' Each "<#...>" tag is measured as one "+". Named tags are removed before the
            ' single-character rule runs, so "<^>" disappears rather than being kept as "^".
            s = Text.RegularExpressions.Regex.Replace(s, "\<\#.*?\>", "+")
            s = Text.RegularExpressions.Regex.Replace(s, "\<(ii|bb|ss|nn|\^|\\\^|_|\\_|\\root|\\bigroot|bar|\\bar|barlow|\\barlow)\>", "")
            s = Text.RegularExpressions.Regex.Replace(s, "\<(.)\>", "$1")
            s = Text.RegularExpressions.Regex.Replace(s, "\<(root|bigroot)\>", "=")
            s = Text.RegularExpressions.Regex.Replace(s, "\<F\\\>.*?\<F\)\>", "")
            s = Text.RegularExpressions.Regex.Replace(s, "\<F\(\>", "")
            s = Text.RegularExpressions.Regex.Replace(s, "\<f\\\>.*?\<f\)\>", "")
            s = Text.RegularExpressions.Regex.Replace(s, "\<f\(\>", "")
        End If
        TextLength = classpdf.QLen(s, "F1", optFontsize)
    End Function

    ''' <summary>Wraps the text into lines that fit the width of a column on the page</summary>
    Public Function FormatText(ByRef text As String, ByRef numcols As Integer, ByRef QA As mpQA) As String
        ' For example, margins of 20 and 20 give 21 - 4 = 17.
        PrintWidth = 21 - (MarginLeft + MarginRight) * 0.1
        Dim I As Integer
        Dim J As Integer
        Dim W As Single
        Dim LineWidth As Single
        Dim MaxWidth As Single
        Dim result As String
        Dim word As String
        Dim NumberWidth As String
        Dim words() As String
        Dim lines() As String

        NumberWidth = TextLength("55: ")
        If QA = mpQA.Q Then
            ' Each column loses 1.6 widths of a question number. Answers also give up one number
            ' width before dividing.
            MaxWidth = PrintWidth / numcols - 1.6 * CDbl(NumberWidth)
        Else
            MaxWidth = (PrintWidth - CDbl(NumberWidth)) / numcols - 1.6 * CDbl(NumberWidth)
        End If
        result = ""
        ' Swapping NL for a pilcrow lets a single-character split wrap each hard line on its own.
        lines = text.Replace(NL, "¶").Split("¶"c)
        For J = 0 To lines.GetUpperBound(0)
            words = lines(J).Split(" "c)
            If J > 0 Then result = result & NL
            LineWidth = 0
            For I = 0 To words.GetUpperBound(0)
                word = words(I) & " "
                W = TextLength(word)
                ' A word that starts a line is never moved, even if it is wider than MaxWidth.
                If LineWidth + W > MaxWidth And LineWidth > 0 Then
                    result = result & NL & word
                    LineWidth = W
                Else
                    LineWidth = LineWidth + W
                    result = result & word
                End If
            Next
        Next
        ' "<cr>" tags become real line breaks only after wrapping, so their width was still
        ' counted while the lines were filled.
        Return Trim(result.Replace(" <cr>", NL))
    End Function

#End Region

End Module
