Imports System.Linq

Public Class MenuTests
    ' Job 1: the last files and the recent-file list are kept in DirOpen between runs.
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

    ' Job 2: the structure drawing opens on a structure file and draws it.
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
            End Sub)
    End Sub

    ' Job 5: general response (KAnal 0); the maxima agree with the step rows.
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
    End Sub

    ' Job 5: frequency response (KAnal 1) converges and records one cycle.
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
