Imports System.Linq

''' <summary>
''' Each task of 解析結果の処理, chosen in the menu and set in BarsVRPost.
''' </summary>
Public Class PostTests
    Private ReadOnly Dir As String = WorkDir()
    Private ReadOnly DataFile As String = MakeData(Dir, 0)
    Private ReadOnly ResultFile As String = Calculate(DataFile)

    Private Sub Post(ByVal task As Integer, Optional ByVal result As String = Nothing, Optional ByVal data As String = Nothing)
        Dim menu As New BarsVRMenu
        menu.Show()
        menu.ComboBox3.SelectedIndex = task - 1
        menu.Button7.PerformClick()
        Dim post = Find(Of BarsVRPost)()
        post.TextBox1.Text = If(data, DataFile)
        post.TextBox2.Text = If(result, ResultFile)
        post.Button1.PerformClick()
    End Sub

    ' The rows of step 50 (time .5) in the result file.
    Private Function StepRows(ByVal marker As String, ByVal count As Integer) As List(Of String())
        Return Rows(ResultFile, marker, count).Where(Function(r) CSng(r(0)) = 0.5F).ToList()
    End Function

    ' Displacement diagram at step 50 from the file's values; the maxima on request;
    ' dragging and panning; without the structure and with the number size left empty; back to
    ' the view before draw-all after a node's label was shown.
    <Fact>
    Public Sub DisplacementDiagram()
        Run(Sub()
                Post(1)
                Dim pos5 = Find(Of BarsVRPos5)()
                pos5.TextBox1.Text = "50"
                pos5.Button1.PerformClick()
                Dim pos6 = Find(Of BarsVRPos6)()
                Assert.NotNull(pos6)
                pos5.Button3.PerformClick()
                DragsAndPans(pos6.PictureBox1, True)
                pos6.Button8.PerformClick()
                pos6.TextBox1.Text = ""
                pos6.Button5.PerformClick()
                pos6.Button8.PerformClick()
                Dim x = Xnew(3), y = Ynew(3)
                XYCalc2(Kaxis, x, y)
                Mouse(pos6.PictureBox1, "Down", MouseButtons.Right, CInt(x), CInt(y))
                Assert.Equal(3, KmousePoint)
                pos6.Button3.PerformClick()
                pos6.Button5.PerformClick()
                pos6.Button6.PerformClick()
                Assert.Equal({1, 3}, {KE1, KE2})
            End Sub)
        Dim row = StepRows("＜変位データ＞", 4)(2)
        Assert.Equal(CSng(row(2)), Tdisp(3, 1))
        Assert.Equal(CSng(row(3)), Tdisp(3, 2))
        Assert.Contains(Seen, Function(s) s.StartsWith("最大値データ|") And s.Contains("δX"))
    End Sub

    ' The result processing on a result whose output steps end with one that is not a multiple
    ' of the output step (100 after 90, every 30 steps): the diagrams of its last step
    ' and, as its excitation ended before step 30, the maxima without an excitation row. On the analysis data file chosen as the result, and on a result cut short after
    ' step 50's header: the processing refuses them, and the diagrams and the animation
    ' stop with an error, without hanging.
    <Fact>
    Public Sub OddAndBadResults()
        Dim sparse = Calculate(MakeData(WorkDir(), 0), "1", "30")
        Dim cut = Path.Combine(Dir, "cut.rep")
        Dim lines = File.ReadAllLines(ResultFile)
        File.WriteAllLines(cut, lines.Take(Array.IndexOf(lines, "＜時間メッシュ番号、時間＞, 50, .5") + 1))
        Run(Sub()
                For task = 1 To 2
                    Post(task, sparse)
                    Find(Of BarsVRPos5)().TextBox1.Text = "100"
                    Find(Of BarsVRPos5)().Button1.PerformClick()
                    If task = 1 Then Find(Of BarsVRPos5)().Button3.PerformClick()
                Next
                Assert.NotNull(Find(Of BarsVRPos6)())
                Assert.NotNull(Find(Of BarsVRPos3)())
                For Each f In Application.OpenForms.Cast(Of Form)().ToArray() : f.Close() : Next
                Post(1, DataFile)
                Assert.Null(Find(Of BarsVRPos5)())
                Post(1, cut)
                Find(Of BarsVRPos5)().TextBox1.Text = "100"
                Assert.Throws(Of NullReferenceException)(Sub() Find(Of BarsVRPos5)().Button1.PerformClick())
                Post(4, cut)
                Assert.True(Find(Of BarsVRPos9)().IsDisposed)
            End Sub)
        Assert.Equal({"δX", "δY", "θ"}, Seen(0).Split({vbCrLf}, StringSplitOptions.None).Skip(2).Take(3).Select(Function(l) l.Split(","c)(0)))
        Assert.Equal({"ファイルエラー|計算結果ファイルにデータがありません！", "データエラー|結果ファイルの読み込みでエラーになりました！"}, Seen.Skip(1))
    End Sub

    ' Stress diagram of σb max at step 50; dragging and panning.
    <Fact>
    Public Sub StressDiagram()
        Run(Sub()
                Post(2)
                Dim pos5 = Find(Of BarsVRPos5)()
                pos5.TextBox1.Text = "50"
                pos5.RadioButton3.Checked = True
                pos5.Button1.PerformClick()
                DragsAndPans(Find(Of BarsVRPos3)().PictureBox1, True)
            End Sub)
        Dim stress = StepRows("＊＊ 応力・軸力等の出力 ＊＊", 6)
        Dim values = File.ReadAllLines(Fy2).Skip(2).Select(Function(l) CSng(l.Split(","c)(2))).ToArray()
        Assert.Equal(6, values.Length)
        For i = 0 To 5
            Assert.Equal(Math.Max(CSng(stress(i)(7)), CSng(stress(i)(8))), values(i))
        Next
    End Sub

    ' Graph data of nodes 2 and 3 (δX) and of element 2 (σf), checked against the file;
    ' bad numbers are refused.
    <Fact>
    Public Sub GraphData()
        Dim csv = Path.Combine(Dir, "graph.csv")
        Run(Sub()
                Post(3)
                Dim pos7 = Find(Of BarsVRPos7)()
                For Each bad In {"", "0", "5", String.Join(",", Enumerable.Repeat("1", 21))}
                    pos7.TextBox1.Text = bad
                    pos7.Button1.PerformClick()
                Next
                pos7.TextBox1.Text = "2,3"
                SavePath = csv
                pos7.Button1.PerformClick()
                Dim lines = File.ReadAllLines(csv)
                Assert.Equal("時間,δX2,δX3", lines(0))
                Assert.Equal(12, lines.Length)
                Dim disp = StepRows("＜変位データ＞", 4)
                Assert.Equal({0.5F, CSng(disp(1)(2)), CSng(disp(2)(2))}, lines(6).Split(","c).Select(Function(v) CSng(v)))
                pos7.RadioButton2.Checked = True
                pos7.TextBox1.Text = "2"
                SavePath = csv
                pos7.Button1.PerformClick()
                Dim stress = StepRows("＊＊ 応力・軸力等の出力 ＊＊", 6)
                Assert.Equal({0.5F, CSng(stress(2)(3)), CSng(stress(3)(3))}, File.ReadAllLines(csv)(6).Split(","c).Select(Function(v) CSng(v)))
            End Sub)
        Assert.Equal(Enumerable.Repeat("データエラー|", 4), Seen.Take(4).Select(Function(s) s.Substring(0, 7)))
        Assert.Equal("ファイル出力完了|グラフデータをファイルへ出力しました。", Seen(4))
    End Sub

    ' The animation runs, and saving writes one JPEG frame per output step, each with its
    ' step's shape; dragging.
    <Fact>
    Public Sub AnimationFrames()
        Dim jpg = Path.Combine(Dir, "anim.jpg")
        Run(Sub()
                Post(4)
                Dim pos9 = Find(Of BarsVRPos9)()
                pos9.TextBox1.Text = "0"
                pos9.Button1.PerformClick()
                SavePath = jpg
                pos9.Button4.PerformClick()
                pos9.Button5.PerformClick()
                DragsAndPans(pos9.PictureBox1, False)
            End Sub)
        Assert.Contains("動作終了|アニメーションが終了しました！", Seen)
        Assert.Contains("動作終了|スライドのファイル保存が終了しました！", Seen)
        Assert.Equal(11, Directory.GetFiles(Dir, "anim*.jpg").Length)
        Assert.True(File.Exists(Path.Combine(Dir, "anim_0010.jpg")))
        ' The blue shape below the caption: at rest at step 0, moved at step 50.
        Dim shape = Function(name As String)
                        Dim bmp As New Bitmap(Path.Combine(Dir, name))
                        Dim blue As New List(Of Integer)
                        For py = 40 To bmp.Height - 1 Step 2
                            For px = 0 To bmp.Width - 1 Step 2
                                Dim c = bmp.GetPixel(px, py)
                                If c.B > 150 And c.R < 100 Then blue.Add(py * bmp.Width + px)
                            Next
                        Next
                        Return blue
                    End Function
        Assert.NotEqual(shape("anim.jpg"), shape("anim_0005.jpg"))
    End Sub

    ' The spectrum of a displacement that follows a 5 Hz sine peaks at 5 Hz; a
    ' frequency-response result is refused.
    <Fact>
    Public Sub FrequencyAnalysis()
        Dim sine = Path.Combine(Dir, "sine.rep")
        Dim lines As New List(Of String) From {"＜パラメーター条件＞", "計算打切り時間, .99", "計算時間間隔, .01", "振動外力時間間隔の倍率, 1", "出力時間間隔の倍率, 1"}
        For i = 0 To 99
            lines.AddRange({"＜時間メッシュ番号、時間＞," & i & "," & (i / 100).ToString(), "＜変位データ＞", "時間、節点番号、δX、δY、θ"})
            For p = 1 To 4
                lines.Add(String.Join(",", {(i / 100).ToString(), p.ToString(), If(p = 2, (2 * Math.Sin(Math.PI * i / 10)).ToString("R"), "0"), "0", "0"}))
            Next
        Next
        File.WriteAllLines(sine, lines)
        Dim spectrum = Path.Combine(Dir, "sineF.csv")
        Run(Sub()
                Post(5, sine)
                Dim posF = Find(Of BarsVRPosF)()
                posF.TextBox1.Text = "2"
                SavePath = spectrum
                posF.Button1.PerformClick()
            End Sub)
        Assert.Equal("周波数分析|振幅が最大の周波数は 5です。", Seen(0))
        Dim amp = File.ReadAllLines(spectrum).Skip(1).Select(Function(l) l.Split(","c).Select(Function(v) CSng(v)).ToArray()).ToArray()
        Assert.Equal(51, amp.Length)
        Assert.Equal(5.0F, amp(5)(0))
        Assert.Equal(2.0F, amp(5)(1), 3)
        Assert.Equal(0.0F, amp(4)(1), 3)
        Dim freqFile = MakeData(Dir, 1)
        Dim freqResult = Calculate(freqFile)
        Run(Sub()
                Post(5, freqResult, freqFile)
                Assert.Null(Find(Of BarsVRPosF)())
            End Sub)
        Assert.Equal("ファイルエラー|周波数応答のフーリエ変換には対応していません！", Seen(0))
    End Sub

    ' The rounded copy keeps the file's layout.
    <Fact>
    Public Sub RoundedCopy()
        Dim copy = Path.Combine(Dir, "rounded.rep")
        SavePath = copy
        Run(Sub() Post(6))
        Assert.Contains("ファイル出力理完了|端数処理した解析結果のファイル出力が終了しました。", Seen)
        Dim a = File.ReadAllLines(ResultFile), b = File.ReadAllLines(copy)
        Assert.Equal(a.Length, b.Length)
        Assert.Equal(CSng(Summary(ResultFile, "δX")(1)), CSng(Summary(copy, "δX")(1)), 3)
    End Sub

    ' The key values are shown and copied to the clipboard on Yes; also for a result
    ' whose excitation ended before the first output step, so that it has no excitation rows.
    <Fact>
    Public Sub KeyValues()
        Dim copied As String = Nothing
        Run(Sub()
                Post(7)
                copied = Clipboard.GetText()
            End Sub)
        Assert.StartsWith("解析結果の主要値表示|門形ラーメンの試験モデル", Seen(0))
        Assert.Contains("全δ", Seen(0))
        Assert.Equal(CalcRes, copied)
        Dim shortData = MakeData(WorkDir(), 0)
        Dim shortResult = Calculate(shortData, "1")
        Assert.DoesNotContain(File.ReadAllLines(shortResult), Function(l) l.StartsWith("Ｆvx"))
        Run(Sub()
                Post(7, shortResult, shortData)
                copied = Clipboard.GetText()
            End Sub)
        Dim shown = Seen(0).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Contains("＜応力・軸力等の最大・最小値データ＞", shown)
        Assert.Equal(1, shown.Count(Function(l) l.StartsWith("全δ")))
        Assert.Contains(shown, Function(l) l.StartsWith("軸σf max"))
        Assert.Equal(CalcRes, copied)
    End Sub

    ' コピー印刷 puts the title and the drawing on the page in the drawing, the
    ' displacement diagram and the stress diagram, and prints on the CUPS PDF printer that
    ' .ci/run sets up (a handler that breaks the page crashes the print).
    <Fact>
    Public Sub PrintsDrawings()
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                menu.TextBox1.Text = Path.Combine(Dir, "frame.dat")
                menu.Button3.PerformClick()
                Dim draw = Find(Of BarsDraw)()
                Printed(draw.PrintDocument1, draw.Button1)
                Post(1)
                Find(Of BarsVRPos5)().TextBox1.Text = "50"
                Find(Of BarsVRPos5)().Button1.PerformClick()
                Dim pos6 = Find(Of BarsVRPos6)()
                Printed(pos6.PrintDocument1, pos6.Button1)
                Post(2)
                Find(Of BarsVRPos5)().TextBox1.Text = "50"
                Find(Of BarsVRPos5)().Button1.PerformClick()
                Dim pos3 = Find(Of BarsVRPos3)()
                Printed(pos3.PrintDocument1, pos3.Button1)
            End Sub)
    End Sub

    Private Shared Sub Printed(ByVal doc As Printing.PrintDocument, ByVal button As Button)
        Dim standard = doc.PrintController
        Dim preview As New Printing.PreviewPrintController()
        doc.PrintController = preview
        button.PerformClick()
        Dim pages = preview.GetPreviewPageInfo()
        Assert.Single(pages)
        Assert.True(Drawn(pages(0).Image) > 100, button.FindForm().Name)
        Dim pdf = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim count = If(Directory.Exists(pdf), Directory.GetFiles(pdf).Length, 0)
        doc.PrintController = standard
        button.PerformClick()
        For i = 1 To 300
            If Directory.Exists(pdf) AndAlso Directory.GetFiles(pdf).Length > count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(count + 1, Directory.GetFiles(pdf).Length)
    End Sub
End Class
