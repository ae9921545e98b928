''' <summary>
''' Graph data: the time histories of up to 20 nodes (displacements) or elements (the stress
''' variables of BarsVRPos5) read from the result file Fy and written to Fgraph as CSV.
''' </summary>
Public Class BarsVRPos7
    ' KvalueG of each entry of ComboBox1.
    Dim KvalueList() As Integer
    '
    Private Sub BarsVRPos7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim rd1 As String = ""
        If KindGraph = 2 Then
            RadioButton2.Checked = True
        Else
            RadioButton1.Checked = True
        End If
        ' The previously chosen numbers are shown again, joined by commas.
        For i = 1 To NPgraph
            If i > 1 Then rd1 = rd1 & ","
            rd1 = rd1 & LTrim(Str(KPgraph(i)))
        Next i
        TextBox1.Text = rd1
        Call VariableSet()
    End Sub

    Private Sub VariableSet()
        ComboBox1.Items.Clear()
        If RadioButton1.Checked Then
            ComboBox1.Items.AddRange(New Object() {"δX", "δY"})
            ' This list holds 3 codes even when θ is not added, so δX maps to code 1 and δY to
            ' code 2 either way.
            KvalueList = New Integer() {1, 2, 3}
            If Ntype > 1 Then ComboBox1.Items.Add("θ")
        ElseIf Ntype = 1 Then
            ComboBox1.Items.AddRange(New Object() {"σf max", "σf min", "τ max"})
            ' For Ntype 1 elements the codes skip 3 to 6, so "τ max" keeps code 7.
            KvalueList = New Integer() {1, 2, 7}
        Else
            ComboBox1.Items.AddRange(New Object() {"σf max", "σf min", "σb max", "σb min", "σA max", "σA min", "τ max"})
            KvalueList = New Integer() {1, 2, 3, 4, 5, 6, 7}
        End If
        ' Every rebuild resets the choice to the first variable.
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Only RadioButton1 is handled, because switching to RadioButton2 also changes
        ' RadioButton1.
        Call VariableSet()
    End Sub

    '作成
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j, n, nmax, kind As Integer
        Dim rd1 As String = ""
        Dim tval() As Single = Nothing
        Dim gval(,) As Single = Nothing
        ' Empty entries are dropped, so "1,,3" gives two numbers.
        Dim sdat() As String = TextBox1.Text.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        If RadioButton1.Checked Then
            kind = 1
            nmax = Npoint
        Else
            kind = 2
            nmax = Nelem
        End If
        If sdat.Length = 0 Or sdat.Length > 20 Then
            MsgBox("番号は1～20個を指定してください！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        For i = 1 To sdat.Length
            ' Each number must lie between 1 and nmax, which is Npoint for nodes and Nelem for
            ' elements.
            If Val(sdat(i - 1)) < 1 Or Val(sdat(i - 1)) > nmax Then
                MsgBox("番号が間違っています！", MsgBoxStyle.OkOnly, "データエラー")
                Exit Sub
            End If
        Next i
        KindGraph = kind
        NPgraph = sdat.Length
        For i = 1 To NPgraph
            KPgraph(i) = CInt(Val(sdat(i - 1)))
        Next i
        ' The stored code comes from KvalueList, not from the list index itself.
        KvalueG = KvalueList(ComboBox1.SelectedIndex)
        Call FileName(Fy, rd1)
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|CSVファイル(*.csv)|*.csv"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = rd1 & ".csv"
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Fgraph = SaveFileDialog1.FileName
        ' GraphDataIn is called only after KindGraph, NPgraph, KPgraph and KvalueG are set above.
        ' It fills tval and gval and returns n, the number of rows written below.
        n = GraphDataIn(tval, gval)
        Dim sw As New System.IO.StreamWriter(Fgraph)
        If KAnal = 0 Then
            rd1 = "時間"
        Else
            rd1 = "角度"
        End If
        For i = 1 To NPgraph
            If kind = 1 Then
                rd1 = rd1 & "," & ComboBox1.Text & LTrim(Str(KPgraph(i)))
            Else
                ' Each element gives two header columns, one per end node taken from NNelem.
                For j = 1 To 2
                    rd1 = rd1 & ",要素" & LTrim(Str(KPgraph(i))) & "節点" & LTrim(Str(NNelem(KPgraph(i), j))) & " " & ComboBox1.Text
                Next j
            End If
        Next i
        sw.WriteLine(rd1)
        For i = 1 To n
            rd1 = LTrim(Str(tval(i)))
            ' The number of value columns follows gval's second bound.
            For j = 1 To UBound(gval, 2)
                rd1 = rd1 & "," & LTrim(Str(gval(i, j)))
            Next j
            sw.WriteLine(rd1)
        Next i
        sw.Close()
        MsgBox("グラフデータをファイルへ出力しました。", MsgBoxStyle.OkOnly, "ファイル出力完了")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
