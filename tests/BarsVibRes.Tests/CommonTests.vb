Imports System.Linq

Public Class CommonTests
    ' DfileOutU writes what DfileInputU reads back: MCK with individual damping and a damper,
    ' frequency response; and MK, whose damping settings are dropped.
    <Fact>
    Public Sub DataFileRoundTrip()
        Dim dataFile = Path.Combine(WorkDir(), "roundVR.dat")
        Run(Sub()
                Fbars = "frame.dat" : Title = "試験" : Ntype = 2 : Npoint = 4 : Nmat = 1 : Norder = 2
                KindVEqua = 1 : KindDamp = 1 : Ndamp = 1 : KAnal = 1 : Kboundfree = 1
                RouMat = {0, 7.85F} : NodeMatR = {0, 2, 3} : KdispMatR = {0, 1, 3}
                RMmatrix = {0, 0.5F, 0.25F} : Cmatrix = {0, 3, 4}
                KPdamp = New Integer(1, 2) {} : KPdamp(1, 1) = 2 : KPdamp(1, 2) = 3
                DataDamp = New Single(1, 3) {} : DataDamp(1, 3) = 50
                NPvib = 2 : NLvib = 2 : FreqLVib = 1.5 : KindLvib = 1
                KPvib = {0, 2, 3} : JLoadVib = New Integer(2, 3) {} : JLoadVib(1, 1) = 1 : JLoadVib(2, 3) = 1
                DataFreq = New Single(2, 2) {} : DataFreq(1, 1) = 10 : DataFreq(2, 1) = 20 : DataFreq(2, 2) = 90
                DfileOutU(dataFile)
            End Sub)
        Fbars = "" : RMmatrix = Nothing : Cmatrix = Nothing : DataFreq = Nothing : KindDamp = 0
        DfileInputU(dataFile)
        Assert.Equal("frame.dat", Fbars)
        Assert.Equal({1, 1, 1, 2, 2}, {KindVEqua, KindDamp, KAnal, NPvib, NLvib})
        Assert.Equal({0, 0.5F, 0.25F}, RMmatrix)
        Assert.Equal({0, 3.0F, 4.0F}, Cmatrix)
        Assert.Equal(3, KdispMatR(2))
        Assert.Equal(3, KPdamp(1, 2))
        Assert.Equal(50.0F, DataDamp(1, 3))
        Assert.Equal(1, JLoadVib(2, 3))
        Assert.Equal(90.0F, DataFreq(2, 2))
        Assert.Equal(1.5F, FreqLVib)
        Run(Sub()
                KindVEqua = 0 : KAnal = 0 : NvibTime = 1 : FLvibTime = New Single(1, 2) {} : FLvibTime(1, 2) = -5
                DfileOutU(dataFile)
            End Sub)
        KindDamp = 1 : Ndamp = 3
        DfileInputU(dataFile)
        Assert.Equal({0, 0, 0, 1}, {KindDamp, Ndamp, KAnal, NvibTime})
        Assert.Equal(-5.0F, FLvibTime(1, 2))
    End Sub

    ' RoundPrep finds the digit count for numbers above and below 1; RoundTreat rounds to it.
    <Fact>
    Public Sub RoundsToPreparedDigits()
        Dim kind, nb As Integer
        RoundPrep(kind, nb, 2500)
        Assert.Equal({0, 3}, {kind, nb})
        Dim big As Single = 123456
        RoundTreat(kind, nb, big)
        Assert.Equal(123000.0F, big)
        RoundPrep(kind, nb, 0.002)
        Assert.Equal({1, 3}, {kind, nb})
        Dim small As Single = 1.23456
        RoundTreat(kind, nb, small)
        Assert.Equal(1.235F, small, 5)
    End Sub

    ' AdjustRatio shows a displacement at about 5% of the structure; all displacements 0 (step 0)
    ' give the magnification 1. Run on its own thread, so that a loop that never ends fails.
    <Fact>
    Public Sub DisplayMagnification()
        Dim ratios As Single() = {0.0001, 0}
        Dim t As New Threading.Thread(Sub()
                                          AdjustRatio(ratios(0))
                                          AdjustRatio(ratios(1))
                                      End Sub) With {.IsBackground = True}
        t.Start()
        Assert.True(t.Join(10000), "AdjustRatio did not return")
        Assert.Equal({500.0F, 1.0F}, ratios)
    End Sub

    ' The recent-file list keeps the newest first, moves a file used again to the top without
    ' a second entry, and drops the oldest.
    <Fact>
    Public Sub RecentFilesOrder()
        DirOpen = WorkDir()
        For i = 1 To 6 : UFileA(i) = "ABCDEF".Substring(i - 1, 1) : Next
        UFileA(0) = "D" : UFileAddA()
        Assert.Equal("DABCEF", String.Concat(UFileA.Skip(1)))
        UFileA(0) = "D" : UFileAddA()
        Assert.Equal("DABCEF", String.Concat(UFileA.Skip(1)))
        UFileA(0) = "G" : UFileAddA()
        Assert.Equal("GDABCE", String.Concat(UFileA.Skip(1)))
        Assert.Equal({"G", "D", "A", "B", "C", "E"}, File.ReadAllLines(Path.Combine(DirOpen, "BarsVRUFileA.tmp")))
    End Sub
End Class
