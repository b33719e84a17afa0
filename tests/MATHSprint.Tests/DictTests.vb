''' <summary>
''' The value pools of My.Resources as resetvars loads them and the generators draw on them.
''' </summary>
Public Class DictTests
    ''' <summary>The codes of the topic tree for the generators that exist, as "topic codes".</summary>
    Private Shared ReadOnly TreeCodes As String() = {
        "tables 0-12", "fourops 1-8,11-21,31-35,41-45,51-59,61-69,71-79,81-88,91-98", "bidmas 1-8,11-12,21-30",
        "factors 1-4,11-15,17-24", "cancelfractions 1-3,11,21-22", "fractions 1-6,13-16,21-26,41-46,53-56,61-66",
        "decimals 1-4,21-23,31-33", "surds 1-7,11-14,16-19,21,31-36,41-44", "numindices 1-11,19,21-23", "venn 1-2",
        "sets 1-2", "fpdconvert 1-4,11-16,21", "percent 1-9,11-13,21-23,31-33,41-43,51-54,61", "ratios 1-2,11-12,21-22",
        "dpsf 1-2,11-12", "standardform 1-5,11-14", "indices1 1-5,11-15,21-29,31-33,41-45,61-69,81-83,85-86",
        "wordyalgebra 11-14", "collect 1-7,10-17", "expand2 1-5,11-12,21-35", "expand3 1-9,21-26", "factor2 1-13,21-25",
        "rearrange 1-4", "equations1 1-6,11-24,31-34,41-48,51-56", "simeqn 11-14,21-24,31-34,41-44,51-54,61-64,71-74,81-84",
        "inequals 1-8,21-28,51-54,56-59,81-82,84-85,87-88,91-95,97", "construct 11-18,21-24,31-36,51-56", "circle1 11-17",
        "trig1 1-2,6-7,20-29,31-39,51-55,81-89", "trig2 1-6", "convert1 1-6,11-16", "vectors1 1-6",
        "transformations 1-4,6,8,11-12,16-17,21,26", "stat1 1-6,11-16,26-27,31-34,38,41-44,48,51-54,58",
        "definitions 1-6,9-16,21-26,31-36,39-46,51-56,61-78,81-82,85-86,201-212,221-224", "proof 1-6,11-27,31-33",
        "binomial 1-8,11-16,21-25", "differ1 1-4,11-12,21-24,31-32,41-42,61-66", "chainrule 1-2,6-9,21-22,31-33",
        "integrate1 1-7,11-15,17,21-27,31-35,37,41-47,51-57,61-65,67,71-75,77",
        "logexp1 1-2,6-10,16-17,21-27,31-34,36-39,41-44,46-49,51-52,61-63", "matrices 1-10,21-22,31-42",
        "complex 1-12,21-23,26-27", "ST_definitions 1-8", "ST_correlation 1-3,11-13,21-23,31-33,52-57",
        "ST_venn 1-4,6-9,11-14,16-19,21-23,26-28,31-33,36-38,41-43,51-53,56-58,61-63,71-74,76-77,101-104,106-109,121,126,131,136,141,151,156,161,171-174,176-177",
        "d1network 11-13,21,31-32,41-44", "d1packing 1,3,5", "d1order 1,3", "d1simplex 11-12"}

    <Fact>
    Public Sub ResourcesLoadIntoDict()
        Reset(1)
        Assert.Equal(3, Dict("Proof6").entry.Length) ' a text list continued over lines
        Assert.Contains("£", Dict("ProofToolkit3").entry(1))
        Assert.Equal(" <#less> / <#greater> ", Dict("randominequal").entry(0))
    End Sub

    <Fact>
    Public Sub EveryTreeCodeFillsEveryPart()
        Const parts As Integer = 4
        Dim failed As New List(Of String)
        For Each line In TreeCodes
            Dim topic = line.Split(" "c)(0)
            For Each span In line.Split(" "c)(1).Split(","c)
                Dim ends = span.Split("-"c)
                For c = CInt(ends(0)) To CInt(ends(ends.Length - 1))
                    Dim code = topic & "." & c
                    Try
                        Reset(c)
                        Gen(code, parts)
                        For p = 1 To parts
                            If q(1, p) = "" Or an(1, p) = "" Then failed.Add(code & " part " & p & " empty") : Exit For
                        Next
                    Catch ex As Exception
                        failed.Add(code & ": " & ex.GetType.Name & " " & ex.Message)
                    End Try
                Next
            Next
        Next
        Assert.True(failed.Count = 0, String.Join(vbLf, failed))
    End Sub

    <Fact>
    Public Sub PoolsGiveEachEntryOncePerPassAndStayInRange()
        Reset(3)
        For pass = 1 To 3
            Dim drawn = Enumerable.Range(1, 30).Select(Function(i) CInt(GD1("ran1-30"))).OrderBy(Function(v) v)
            Assert.Equal(Enumerable.Range(1, 30), drawn)
        Next
        For i = 1 To 200
            Assert.InRange(MathSet.rand(-3, 4, "t"), -3, 4)
            Dim z = MathSet.randZeroless(-2, 2, "t")
            Assert.True(z <> 0 And Math.Abs(z) <= 2)
        Next
    End Sub
End Class
