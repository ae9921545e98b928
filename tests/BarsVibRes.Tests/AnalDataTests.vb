Imports System.Linq

Public Class AnalDataTests
    ' Structure file → densities → mass matrix → AnalDat6 → saved …VR.dat, named after the
    ' structure file also in a folder whose name has a dot.
    <Fact>
    Public Sub SavesMassMatrixAsAnalysisData()
        Dim dir = Directory.CreateDirectory(Path.Combine(WorkDir(), "v1.2")).FullName
        File.Copy(Path.Combine(DataDir(), "frame.dat"), Path.Combine(dir, "frame.dat"))
        Dim struct = Path.Combine(dir, "frame.dat")
        Dim dataFile = Path.Combine(dir, "frameVR.dat")
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                menu.TextBox1.Text = struct
                Answers.Enqueue("7.85")
                menu.Button4.PerformClick()
                Dim edit = Find(Of AnalDat6)()
                Assert.Equal(dataFile, Fm)
                edit.TextBox5.Text = "2,1,0,0"
                edit.TextBox6.Text = "0" & vbCrLf & "10"
                SavePath = dataFile
                edit.Button1.PerformClick()
            End Sub)
        Assert.Contains("ファイル保存完了|データをファイルへ保存しました。", Seen)
        Fbars = "" : RMmatrix = Nothing
        DfileInputU(dataFile)
        Assert.Equal(struct, Fbars)
        Assert.Equal(6, Norder)
        ' Node 2, X: 13/35 of the column's mass plus 1/3 of the beam's (ρ·A·L = 7.85·0.01·L).
        Assert.Equal(13 / 35 * 0.2355 + 0.314 / 3, RMmatrix(1), 4)
        Assert.Equal(2, KPvib(1))
        Assert.Equal(10.0F, FLvibTime(1, 1))
    End Sub

    ' An existing file is edited and saved; a node outside the model is refused, and
    ' closing with unsaved edits asks first.
    <Fact>
    Public Sub EditsExistingData()
        Dim dir = WorkDir()
        Dim dataFile = MakeData(dir, 0)
        Dim before = File.ReadAllText(dataFile)
        Run(Sub()
                Dim menu As New BarsVRMenu
                menu.Show()
                menu.TextBox2.Text = dataFile
                menu.Button5.PerformClick()
                Dim edit = Find(Of AnalDat6)()
                Assert.Equal("2,1,0,0", edit.TextBox5.Text.Trim())
                edit.TextBox5.Text = "9,1,0,0"
                edit.Button1.PerformClick()
                Assert.Equal(before, File.ReadAllText(dataFile))
                edit.TextBox5.Text = "3,0,1,0"
                edit.TextBox1.Text = "0.5"
                Answers.Enqueue("No")
                edit.Close()
                Assert.NotNull(Find(Of AnalDat6)())
                SavePath = dataFile
                edit.Button1.PerformClick()
            End Sub)
        Assert.Equal("データエラー|振動外力の節点番号が間違っています！", Seen(0))
        Assert.Equal("データ変更の警告|" & dataFile & "ファイルが変更されていますが、保存なしでよいですか？", Seen(1))
        DfileInputU(dataFile)
        Assert.Equal(3, KPvib(1))
        Assert.Equal(1, JLoadVib(1, 2))
        Assert.Equal(0.5F, CoeffM)
        Assert.Equal(0, KdataChange)
    End Sub

    ' Dampers: a bad node (kh 1) or coefficient (kh 2) is refused; a damper to an outside point
    ' (second node not positive) and a row of the wrong length are handled.
    <Fact>
    Public Sub ChecksDampers()
        Dim dir = WorkDir()
        Dim dataFile = MakeData(dir, 0)
        Run(Sub()
                InOut = 0 : Fm = dataFile
                Dim edit As New AnalDat6
                edit.Show()
                For Each row In {"0,2,0,0,100", "2,7,0,0,100", "2,3,0,0,0", "2,3,0,100"}
                    edit.TextBox4.Text = row
                    edit.Button1.PerformClick()
                Next
                edit.TextBox4.Text = "2,0,-1,3,100"
                SavePath = dataFile
                edit.Button1.PerformClick()
            End Sub)
        Assert.Equal({"データエラー|ダンパーの節点番号が間違っています！",
                      "データエラー|ダンパーの節点番号が間違っています！",
                      "データエラー|ダンパーの減衰係数が間違っています！",
                      "データエラー|ダンパーデータの個数が間違っています！"}, Seen.Take(4))
        DfileInputU(dataFile)
        Assert.Equal(1, Ndamp)
        Assert.Equal(0, KPdamp(1, 2))
        Assert.Equal(-1.0F, DataDamp(1, 1))
        Assert.Equal(100.0F, DataDamp(1, 3))
    End Sub
End Class
