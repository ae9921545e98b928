''' <summary>
''' Frequency analysis of a general-response displacement: the discrete Fourier transform of one
''' node's displacement over all output steps of Fy, written as the one-sided amplitude spectrum.
''' </summary>
Public Class BarsVRPosF
    '
    Private Sub BarsVRPosF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Items.AddRange(New Object() {"δX", "δY"})
        If Ntype > 1 Then ComboBox1.Items.Add("θ")
        ComboBox1.SelectedIndex = 0
        TextBox1.Text = "1"
    End Sub

    '実行
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j, n, kmax As Integer
        Dim re, im, dt, amp, ampmax As Single
        Dim rd1 As String = ""
        Dim tval() As Single = Nothing
        Dim gval(,) As Single = Nothing
        ' The node number must lie between 1 and Npoint.
        If Val(TextBox1.Text) < 1 Or Val(TextBox1.Text) > Npoint Then
            MsgBox("節点番号が間違っています！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        KindGraph = 1
        NPgraph = 1
        KPgraph(1) = CInt(Val(TextBox1.Text))
        ' The list index gives the variable code: δX gives 1, δY gives 2 and θ gives 3.
        KvalueG = ComboBox1.SelectedIndex + 1
        Call FileName(Fy, rd1)
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|CSVファイル(*.csv)|*.csv"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = rd1 & "F.csv"
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        n = GraphDataIn(tval, gval)
        ' dt is the time between output steps, and bin i is at frequency i / (n·dt). For example,
        ' with DTime 0.01, Nstep 10 and n = 100, dt = 0.1 and bin 1 is at 0.1 Hz.
        dt = DTime * Nstep
        Dim sw As New System.IO.StreamWriter(SaveFileDialog1.FileName)
        sw.WriteLine("周波数," & ComboBox1.Text & LTrim(Str(KPgraph(1))) & "の振幅")
        ' X(k) = Σ x(j)·exp(-2πi·jk/N), samples j = 0 to N-1.
        For i = 0 To n \ 2
            re = 0 : im = 0
            For j = 0 To n - 1
                re = re + gval(j + 1, 1) * Math.Cos(Dpai * j * i / n)
                im = im - gval(j + 1, 1) * Math.Sin(Dpai * j * i / n)
            Next j
            ' Dividing by n and doubling every bin above 0 gives the one-sided amplitude. For
            ' example, a cosine of amplitude A at bin k gives |X| = A·n/2, which becomes A/2 after
            ' dividing and A after doubling.
            amp = Math.Sqrt(re * re + im * im) / n
            If i > 0 Then amp = 2 * amp
            ' Bin 0, the mean, is left out of the peak search. If every other bin is 0, kmax stays
            ' 0.
            If i > 0 And amp > ampmax Then
                ampmax = amp
                kmax = i
            End If
            sw.WriteLine(LTrim(Str(i / (n * dt))) & "," & LTrim(Str(amp)))
        Next i
        sw.Close()
        ' The reported peak frequency is kmax / (n·dt), on the same scale as the written rows.
        MsgBox("振幅が最大の周波数は" & Str(kmax / (n * dt)) & "です。", MsgBoxStyle.OkOnly, "周波数分析")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
