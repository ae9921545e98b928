Imports System.Linq

Public Class MenuTests
    ' The last files and the recent-file list are kept in DirOpen between runs.
    <Fact>
    Public Sub KeepsLastFilesBetweenRuns()
        Dim dir = WorkDir()
        Dim struct = Path.Combine(dir, "frame.dat")
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                menu.TextBox1.Text = struct
                menu.Button3.PerformClick()
                menu.Close()
            End Sub)
        Assert.Equal(struct, File.ReadAllLines(Path.Combine(DirOpen, "BarsVibRes.tmp"))(0))
        Assert.Equal(struct, File.ReadAllLines(Path.Combine(DirOpen, "BarsVRUFileA.tmp"))(0))
        Fbars = "" : UFileA(1) = ""
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                Assert.Equal(struct, menu.TextBox1.Text)
                Assert.Equal(struct, menu.ComboBox1.Items(0))
            End Sub)
    End Sub

    ' The structure drawing opens on a structure file and draws it; dragging and panning.
    <Fact>
    Public Sub DrawsStructure()
        Dim dir = WorkDir()
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                menu.TextBox1.Text = Path.Combine(dir, "frame.dat")
                menu.Button3.PerformClick()
                Dim draw = Find(Of BarsDraw)()
                Assert.NotNull(draw)
                Assert.Equal("門形ラーメンの試験モデル", draw.Label1.Text)
                Assert.True(Drawn(draw.PictureBox1.Image) > 300)
                DragsAndPans(draw.PictureBox1, True)
            End Sub)
    End Sub

    ' General response (KAnal 0); the maxima agree with the step rows.
    <Fact>
    Public Sub CalculatesGeneralResponse()
        Dim dir = WorkDir()
        Dim resultFile = Calculate(MakeData(dir, 0))
        Assert.Contains(Seen, Function(s) s.StartsWith("計算確認|計算が終了しました。"))
        Dim steps = Rows(resultFile, "＜変位データ＞", 4)
        Assert.Equal(11 * 4, steps.Count)
        Dim top = steps.OrderByDescending(Function(r) Math.Abs(CSng(r(2)))).First()
        Dim line = Summary(resultFile, "δX")
        Assert.Equal(CSng(top(2)), CSng(line(1)))
        Assert.Equal(CInt(top(1)), CInt(line(2)))
        Assert.Equal(CSng(top(0)), CSng(line(3)))
        Assert.True(Math.Abs(CSng(line(1))) > 0)
        ' A force already in the table's first row starts the motion at once: after one step the
        ' structure has moved about twice as far as when the same force comes one step later.
        Dim atOnce = Rows(Calculate(MakeData(dir, 0, "frame.dat", {10, 10, 0}), "1", "1"), "＜変位データ＞", 4)
        Dim later = Rows(Calculate(MakeData(WorkDir(), 0, "frame.dat", {0, 10, 0}), "1", "1"), "＜変位データ＞", 4)
        Assert.InRange(CSng(atOnce(5)(2)) / CSng(later(5)(2)), 1.8, 2.2)
    End Sub

    ' The same structure described in two ways gives the same displacements: a damper from node
    ' 3 to node 2 and one from 2 to 3; a column pinned at its foot, with its self-weight, given as
    ' kind 4 from the top and as kind 3 from the foot; a spring on one node and a spring of the
    ' same stiffness to the fixed node below it, after a node with two unknowns.
    <Fact>
    Public Sub SameStructureGivenTwoWays()
        Dim dir = WorkDir()
        Dim damped = New String(1) {}
        Dim dataFile = MakeData(dir, 0, "truss.dat")
        For i = 0 To 1
            Run(Sub()
                    DfileInputU(dataFile)
                    Ndamp = 1 : ReDim KPdamp(1, 2), DataDamp(1, 3)
                    KPdamp(1, 1) = 3 - i : KPdamp(1, 2) = 2 + i : DataDamp(1, 3) = 500
                    damped(i) = Path.Combine(dir, "damper" & i & "VR.dat")
                    DfileOutU(damped(i))
                End Sub)
        Next
        SameDisplacements(Calculate(damped(0)), Calculate(damped(1)), 3)
        Dim pinned = Path.Combine(dir, "pinned.dat")
        Dim text = File.ReadAllText(pinned)
        File.WriteAllText(Path.Combine(dir, "column.dat"), text.Replace("3,4,1,3,4", "3,3,1,4,3"))
        File.WriteAllText(Path.Combine(dir, "spring.dat"), text.Replace("1,2,0,0,0,-1E6,0", "1,2,1,-1E6,0,0,0"))
        Dim one = Calculate(MakeData(dir, 0, "pinned.dat"), staticLoads:=True)
        SameDisplacements(one, Calculate(MakeData(dir, 0, "column.dat"), staticLoads:=True), 4)
        SameDisplacements(one, Calculate(MakeData(dir, 0, "spring.dat"), staticLoads:=True), 4)
    End Sub

    ' With static loads and no excitation every output step is the same, so each extreme of the
    ' stresses is the first one reached, at time 0; also in a frame whose first member end, a
    ' truss bar's, carries no moment.
    <Fact>
    Public Sub StaticLoadsAloneKeepExtremesAtTimeZero()
        Dim lines = File.ReadAllLines(Calculate(MakeData(WorkDir(), 0, "pinned.dat", {0, 0, 0}), staticLoads:=True))
        Dim extremes = lines.SkipWhile(Function(l) l <> "＜応力・軸力等の最大・最小値データ＞").Skip(3).TakeWhile(Function(l) Not l.StartsWith("END")).ToList()
        Assert.Equal(13, extremes.Count)
        Assert.All(extremes, Sub(l) Assert.Equal(0.0F, CSng(l.Split(","c)(4))))
    End Sub

    Private Shared Sub SameDisplacements(ByVal a As String, ByVal b As String, ByVal points As Integer)
        Dim ra = Rows(a, "＜変位データ＞", points), rb = Rows(b, "＜変位データ＞", points)
        Dim top = ra.Max(Function(r) Math.Abs(CSng(r(2))))
        Assert.True(top > 0)
        For i = 0 To ra.Count - 1
            For j = 2 To ra(i).Length - 1
                Assert.True(Math.Abs(CSng(ra(i)(j)) - CSng(rb(i)(j))) < 0.001 * top, a & " row " & i & ": " & String.Join(",", ra(i)) & " / " & String.Join(",", rb(i)))
            Next
        Next
    End Sub

    ' Frequency response (KAnal 1) converges and records one cycle.
    <Fact>
    Public Sub CalculatesFrequencyResponse()
        Dim dir = WorkDir()
        Dim resultFile = Calculate(MakeData(dir, 1))
        Assert.Contains(Seen, Function(s) s.StartsWith("計算確認|計算が終了しました。"))
        Dim steps = Rows(resultFile, "＜変位データ＞", 4)
        Assert.Equal(37 * 4, steps.Count)
        Dim top = steps.Max(Function(r) Math.Abs(CSng(r(2))))
        Assert.Equal(top, Math.Abs(CSng(Summary(resultFile, "δX")(1))))
    End Sub

    ' A condition that is empty, not a number or not positive stops the calculation.
    <Fact>
    Public Sub RefusesBadCondition()
        Dim dir = WorkDir()
        Dim dataFile = MakeData(dir, 0)
        For Each bad In {"", "abc", "0", "-1"}
            Run(Sub()
                    Dim menu As New BarsVRMenu
                    menu.Show()
                    menu.TextBox2.Text = dataFile
                    menu.TextBox4.Text = bad
                    menu.Button6.PerformClick()
                End Sub)
            Assert.Equal({"データエラー|計算条件の入力が間違っています！"}, Seen)
        Next
        Assert.False(File.Exists(Path.ChangeExtension(dataFile, ".rep")))
    End Sub
End Class
