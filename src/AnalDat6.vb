''' <summary>
''' Shows and edits the analysis data held in BarsVRCom, and saves it with DfileOutU. InOut = 1:
''' the data was just computed by BarsVRCal3a; InOut = 0: Fm is read here. The multi-line boxes
''' hold one comma-separated row a line, in the order DfileOutU writes them.
''' </summary>
Public Class AnalDat6
    '
    Private Sub AnalDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, j, nd As Integer
        Dim rd1 As String
        ' When InOut = 0, DfileInputU fills the shared globals from Fm. If the read fails, the
        ' message is shown and the form still fills from whatever the globals hold.
        If InOut = 0 Then
            Try
                Call DfileInputU(Fm)
            Catch
                MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            End Try
        End If
        ' nd is the number of direction flags in each excitation row: 3, or 2 when Ntype = 1.
        ' Ntype 1 has no θ column, which is also why the label below drops that column's name.
        nd = 3
        If Ntype = 1 Then nd = 2
        If Ntype = 1 Then Label7.Text = Replace(Label7.Text, "、θ方向有無", "")
        rd1 = "タイトル：" & Title & Cr & "構造データファイル：" & Fbars & Cr
        rd1 = rd1 & "問題のタイプ" & Str(Ntype) & "   節点数" & Str(Npoint) & "   行列の次数" & Str(Norder) & Cr & "材料の密度："
        For i = 1 To Nmat
            rd1 = rd1 & Str(RouMat(i))
        Next i
        Label2.Text = rd1
        RadioButton1.Checked = (KindVEqua = 0)
        RadioButton2.Checked = (KindVEqua > 0)
        RadioButton3.Checked = (KindDamp = 0)
        RadioButton4.Checked = (KindDamp > 0)
        TextBox1.Text = LTrim(Str(CoeffM))
        TextBox2.Text = LTrim(Str(CoeffK))
        rd1 = ""
        ' The diagonal of the C matrix is shown only when both KindVEqua and KindDamp are
        ' positive. It is Norder lines with one value each, the count that saving demands.
        If KindVEqua > 0 And KindDamp > 0 Then
            For i = 1 To Norder
                rd1 = rd1 & LTrim(Str(Cmatrix(i))) & Cr
            Next i
        End If
        TextBox3.Text = rd1
        rd1 = ""
        ' Each damper row is two node numbers followed by the three DataDamp values, for example
        ' "2,3,0,0,100". These five values match RowGet(TextBox4, 5, …) on save.
        For i = 1 To Ndamp
            rd1 = rd1 & LTrim(Str(KPdamp(i, 1))) & "," & LTrim(Str(KPdamp(i, 2)))
            For j = 1 To 3
                rd1 = rd1 & "," & LTrim(Str(DataDamp(i, j)))
            Next j
            rd1 = rd1 & Cr
        Next i
        TextBox4.Text = rd1
        RadioButton5.Checked = (KAnal = 0)
        RadioButton6.Checked = (KAnal > 0)
        CheckBox1.Checked = (Kboundfree > 0)
        RadioButton7.Checked = (KindLvib = 0)
        RadioButton8.Checked = (KindLvib > 0)
        rd1 = ""
        ' Each excitation row is a node number followed by nd flags. For example, with Ntype 2,
        ' "2,1,0,0" loads node 2 in the first direction only.
        For i = 1 To NPvib
            rd1 = rd1 & LTrim(Str(KPvib(i)))
            For j = 1 To nd
                rd1 = rd1 & "," & LTrim(Str(JLoadVib(i, j)))
            Next j
            rd1 = rd1 & Cr
        Next i
        TextBox5.Text = rd1
        rd1 = ""
        ' The time table has rows 0 to NvibTime, so it shows NvibTime + 1 lines. Each line holds
        ' NLvib values, one per positive flag counted over all excitation rows.
        If KAnal = 0 Then
            For i = 0 To NvibTime
                For j = 1 To NLvib
                    If j > 1 Then rd1 = rd1 & ","
                    rd1 = rd1 & LTrim(Str(FLvibTime(i, j)))
                Next j
                rd1 = rd1 & Cr
            Next i
        End If
        TextBox6.Text = rd1
        TextBox7.Text = LTrim(Str(FreqLVib))
        rd1 = ""
        If KAnal > 0 Then
            For i = 1 To NLvib
                rd1 = rd1 & LTrim(Str(DataFreq(i, 1))) & "," & LTrim(Str(DataFreq(i, 2))) & Cr
            Next i
        End If
        ' Each assignment to a box above raises DataEdited, which sets KdataChange to 1.
        ' KdataChange is therefore set from InOut only after the last box is filled.
        TextBox8.Text = rd1
        ' Data just computed is not saved yet; data read from Fm is.
        KdataChange = InOut
    End Sub

    ''' <summary>
    ''' Only the second button of each radio pair is handled, because switching a pair changes both
    ''' of its buttons.
    ''' </summary>
    Private Sub DataEdited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        TextBox1.TextChanged, TextBox2.TextChanged, TextBox3.TextChanged, TextBox4.TextChanged,
        TextBox5.TextChanged, TextBox6.TextChanged, TextBox7.TextChanged, TextBox8.TextChanged,
        RadioButton2.CheckedChanged, RadioButton4.CheckedChanged, RadioButton6.CheckedChanged,
        RadioButton8.CheckedChanged, CheckBox1.CheckedChanged
        ' This flag goes back to 0 only after DfileOutU has written the file in Button1_Click.
        KdataChange = 1
    End Sub

    ''' <summary>
    ''' Reads the rows of tb into zb(1..n, 1..nv) and returns n, or -1 when a row does not hold nv
    ''' values.
    ''' </summary>
    Private Function RowGet(ByVal tb As TextBox, ByVal nv As Integer, ByRef zb(,) As Single) As Integer
        Dim i, j As Integer
        Dim sdat() As String
        ' RemoveEmptyEntries drops blank lines, so the trailing Cr left by the load does not add
        ' an empty row. Both CRLF and LF line ends are accepted.
        Dim rows() As String = tb.Text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' zb is used from index 1; row 0 and column 0 stay unused. Empty text gives zb(0, nv) and
        ' a return value of 0.
        ReDim zb(rows.Length, nv)
        For i = 1 To rows.Length
            sdat = rows(i - 1).Split(","c)
            ' RowGet stops at the first bad row. For example, "2,3,0,100" with nv = 5 splits into
            ' 4 values, so RowGet returns -1.
            If sdat.Length <> nv Then Return -1
            For j = 1 To nv
                zb(i, j) = Val(sdat(j - 1))
            Next j
        Next i
        Return rows.Length
    End Function

    '保存
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim zb(,) As Single = Nothing
        Dim i, j, n, nd, kh As Integer
        Dim msg1 As String = ""
        nd = 3
        If Ntype = 1 Then nd = 2
        ' The globals are overwritten as each control is read. After an error message they keep
        ' the values converted so far, and the form stays open.
        KindVEqua = 0
        If RadioButton2.Checked Then KindVEqua = 1
        KindDamp = 0
        If RadioButton4.Checked Then KindDamp = 1
        CoeffM = Val(TextBox1.Text)
        CoeffK = Val(TextBox2.Text)
        ' Ndamp starts at 0, so when KindVEqua = 0 no damper rows are kept.
        Ndamp = 0
        If KindVEqua = 1 Then
            If KindDamp = 1 Then
                ' The count must equal Norder exactly. Cmatrix is re-dimensioned either way and
                ' stays all zero when the count is wrong.
                If RowGet(TextBox3, 1, zb) <> Norder Then msg1 = "Ｃ行列の対角要素の個数が間違っています！"
                ReDim Cmatrix(Norder)
                For i = 1 To Norder
                    If msg1 = "" Then Cmatrix(i) = zb(i, 1)
                Next i
            End If
            ' RowGet returns -1 for a row of the wrong length and 0 for an empty box. In both
            ' cases Ndamp stays 0.
            n = RowGet(TextBox4, 5, zb)
            If n < 0 Then msg1 = "ダンパーデータの個数が間違っています！"
            If n > 0 Then Ndamp = n
            ReDim KPdamp(Ndamp, 2), DataDamp(Ndamp, 3)
            For i = 1 To Ndamp
                KPdamp(i, 1) = CInt(zb(i, 1))
                KPdamp(i, 2) = CInt(zb(i, 2))
                For j = 1 To 3
                    DataDamp(i, j) = zb(i, j + 2)
                Next j
            Next i
        End If
        KAnal = 0
        If RadioButton6.Checked Then KAnal = 1
        Kboundfree = 0
        If CheckBox1.Checked Then Kboundfree = 1
        KindLvib = 0
        If RadioButton8.Checked Then KindLvib = 1
        ' A row holds nd + 1 values: 3 when Ntype = 1, otherwise 4.
        n = RowGet(TextBox5, nd + 1, zb)
        If n < 0 Then
            msg1 = "振動外力の節点データの個数が間違っています！"
            ' Setting n to 0 makes the loop below do nothing, so NPvib = 0.
            n = 0
        End If
        NPvib = n
        NLvib = 0
        ReDim KPvib(NPvib), JLoadVib(NPvib, 3)
        For i = 1 To NPvib
            KPvib(i) = CInt(zb(i, 1))
            If KPvib(i) < 1 Or KPvib(i) > Npoint Then msg1 = "振動外力の節点番号が間違っています！"
            For j = 1 To nd
                JLoadVib(i, j) = CInt(zb(i, j + 1))
                ' NLvib counts positive flags over all rows. For example, "2,1,0,0" and "3,0,1,1"
                ' give NLvib = 3, so each row of the time table or amplitude list then needs 3
                ' entries.
                If JLoadVib(i, j) > 0 Then NLvib = NLvib + 1
            Next j
        Next i
        If KAnal = 0 Then
            n = RowGet(TextBox6, NLvib, zb)
            ' A result below 1 means either a bad row or an empty table.
            If n < 1 Then
                msg1 = "時間テーブルの個数が間違っています！"
                n = 1
                ' zb is replaced with one zero row so that the copy below stays in bounds.
                ReDim zb(1, NLvib)
            End If
            ' Table rows start at index 0. For example, the lines "0" and "10" give n = 2,
            ' NvibTime = 1 and FLvibTime(1, 1) = 10.
            NvibTime = n - 1
            ReDim FLvibTime(NvibTime, NLvib)
            For i = 0 To NvibTime
                For j = 1 To NLvib
                    FLvibTime(i, j) = zb(i + 1, j)
                Next j
            Next i
        Else
            FreqLVib = Val(TextBox7.Text)
            If RowGet(TextBox8, 2, zb) <> NLvib Then msg1 = "振幅、位相差の個数が間違っています！"
            ReDim DataFreq(NLvib, 2)
            For i = 1 To NLvib
                ' On a single-line If, both statements after the colon depend on the condition.
                If msg1 = "" Then DataFreq(i, 1) = zb(i, 1) : DataFreq(i, 2) = zb(i, 2)
            Next i
        End If
        If msg1 = "" Then
            ' DampErrorCheck runs only when every earlier check passed. It returns kh = 1 for a
            ' node-number error and kh = 2 for a coefficient error.
            Call DampErrorCheck(kh)
            If kh = 1 Then msg1 = "ダンパーの節点番号が間違っています！"
            If kh = 2 Then msg1 = "ダンパーの減衰係数が間違っています！"
        End If
        ' msg1 holds the last error found. Any error ends the handler before the dialog, so
        ' nothing is written.
        If msg1 <> "" Then
            MsgBox(msg1, MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fm
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Fm becomes the chosen path. The menu's Activated handler shows that path when the menu
        ' window comes back.
        Fm = SaveFileDialog1.FileName
        Call DfileOutU(Fm)
        KdataChange = 0
        UFileB(0) = Fm
        ' UFileAddB places UFileB(0) first in the recent list.
        Call UFileAddB()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub AnalDat6_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim ix As Integer
        Call DataStoreCheck(ix)
        ' Answering No to DataStoreCheck keeps the window open.
        If ix = vbNo Then e.Cancel = True
    End Sub
End Class
