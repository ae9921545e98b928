''' <summary>
''' Main window. Holds the structure file (Fbars) and the analysis data file (Fm) with their
''' recent-file lists, and starts every job. The last files and the options are kept in DirOpen.
''' </summary>
Public Class BarsVRMenu
    ''' <summary>
    ''' KlistSet is 1 while ListSet refills the lists. This stops the SelectedIndexChanged handlers
    ''' from copying the first added item into a text box.
    ''' </summary>
    Dim KlistSet As Integer
    '
    Private Sub BarsVRMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DirOpen = Application.StartupPath
        Cr = vbCrLf
        Call OptFileIn()
        Call TmpFileIn()
        Call UseFileAIn()
        Call UseFileBIn()
        ' The boxes are filled after the saved names are restored. Their TextChanged handlers then
        ' write those same names back into Fbars and Fm.
        TextBox1.Text = Fbars
        TextBox2.Text = Fm
        Call ListSet()
        ' The position of each item matters: Button7 passes SelectedIndex + 1 as KindPost, so
        ' reordering this list changes which processing is started.
        ComboBox3.Items.AddRange(New Object() {"変位図", "応力図", "グラフデータ", "アニメーション", "周波数分析", "端数処理", "主要値表示"})
        ComboBox3.SelectedIndex = 0
        ' Boxes 3 to 6 are the time-history conditions (TimeMax, DTime, NstepF, Nstep). Boxes 7 to
        ' 9 are the frequency-response conditions (NKmax, NdivCyc, EpsCalc).
        TextBox3.Text = "1" : TextBox4.Text = "0.01" : TextBox5.Text = "1" : TextBox6.Text = "10"
        TextBox7.Text = "20" : TextBox8.Text = "36" : TextBox9.Text = "0.01"
    End Sub

    Private Sub BarsVRMenu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call TmpFileOut()
        Call OptFileOut()
    End Sub

    ''' <summary>
    ''' Another window may have changed Fbars or Fm (the data file names its structure file, and
    ''' a saved data file becomes Fm), so the boxes are refreshed when the menu comes back.
    ''' </summary>
    Private Sub BarsVRMenu_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Text = Fbars
        TextBox2.Text = Fm
        Call ListSet()
    End Sub

    Private Sub ListSet()
        Dim i As Integer
        KlistSet = 1
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        ' Slots 1 to 6 hold the listed files; empty slots are skipped. Slot 0 is where a new entry
        ' is placed before UFileAddA or UFileAddB.
        For i = 1 To 6
            If UFileA(i) <> "" Then ComboBox1.Items.Add(UFileA(i))
            If UFileB(i) <> "" Then ComboBox2.Items.Add(UFileB(i))
        Next i
        KlistSet = 0
    End Sub

    ''' <summary>
    ''' True when fxx can be opened; otherwise the message names the file by rd1.
    ''' </summary>
    Private Function FileCheck(ByVal fxx As String, ByVal rd1 As String) As Boolean
        Try
            ' The reader is opened and closed at once only to test that the file exists and is
            ' readable. Any exception gives the message and a result of False.
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fxx)
            sr.Close()
            FileCheck = True
        Catch
            MsgBox(rd1 + "データファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            FileCheck = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the structure file Fbars; False, after a message, when it cannot be read.
    ''' </summary>
    Private Function StructRead() As Boolean
        If Not FileCheck(Fbars, "構造") Then Return False
        Try
            Call Dfile2InputU(Fbars)
        Catch
            MsgBox("構造データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Return False
        End Try
        ' Fbars enters the recent list only after a successful read.
        UFileA(0) = Fbars
        Call UFileAddA()
        Call ListSet()
        Return True
    End Function

    Private Function FileAsk(ByVal fxx As String) As String
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = fxx
        ' When the dialog is cancelled, the box keeps its old text.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then fxx = OpenFileDialog1.FileName
        FileAsk = fxx
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox1.Text = FileAsk(TextBox1.Text)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox2.Text = FileAsk(TextBox2.Text)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Typing in the box updates Fbars at once. Every job reads the global, not the box.
        Fbars = TextBox1.Text
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Fm = TextBox2.Text
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The chosen item reaches Fbars through TextBox1's TextChanged handler.
        If KlistSet = 0 And ComboBox1.SelectedIndex >= 0 Then TextBox1.Text = ComboBox1.SelectedItem
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        If KlistSet = 0 And ComboBox2.SelectedIndex >= 0 Then TextBox2.Text = ComboBox2.SelectedItem
    End Sub

    '構造図の表示
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not StructRead() Then Exit Sub
        ' Elem2DPrep runs after the structure is read and before the drawing window opens.
        Call Elem2DPrep()
        Dim bdraw As BarsDraw = New BarsDraw
        bdraw.Show()
    End Sub

    '質量マトリックス計算
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim kh, i As Integer
        Dim rd1 As String
        If Not StructRead() Then Exit Sub
        Call MatErrorCheck(kh)
        If kh < 0 Then
            MsgBox("材料データが正しくありません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        ' One density is asked for each material. It must be numeric and greater than 0, for
        ' example "7.85". The first bad answer ends the handler, leaving RouMat only partly
        ' filled.
        ReDim RouMat(Nmat)
        For i = 1 To Nmat
            rd1 = InputBox("材料番号" + Str(i) + "の密度を入力してください。", "材料の密度")
            If Not IsNumeric(rd1) OrElse Val(rd1) <= 0 Then
                MsgBox("密度の入力が間違っています！", MsgBoxStyle.OkOnly, "データエラー")
                Exit Sub
            End If
            RouMat(i) = Val(rd1)
        Next i
        ' BarsVRCal3a is started only after every material has a valid density in RouMat.
        Dim bcal3a As BarsVRCal3a = New BarsVRCal3a
        bcal3a.Show()
    End Sub

    '解析データの編集
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Only the existence of the file is checked here. Because InOut = 0, AnalDat6 reads Fm
        ' itself when it loads.
        If Not FileCheck(Fm, "入力") Then Exit Sub
        UFileB(0) = Fm
        Call UFileAddB()
        Call ListSet()
        InOut = 0
        Dim adat As AnalDat6 = New AnalDat6
        adat.Show()
    End Sub

    ''' <summary>
    ''' A condition must be a positive number; otherwise the message is shown and False returned.
    ''' </summary>
    Private Function CondGet(ByVal tb As TextBox, ByRef zb As Single) As Boolean
        ' IsNumeric is tested first because Val alone would accept "1abc" as 1. OrElse keeps a
        ' non-numeric text from reaching Val.
        If Not IsNumeric(tb.Text) OrElse Val(tb.Text) <= 0 Then
            MsgBox("計算条件の入力が間違っています！", MsgBoxStyle.OkOnly, "データエラー")
            tb.Focus()
            Return False
        End If
        zb = Val(tb.Text)
        Return True
    End Function

    '振動応答計算
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim z1, z2, z3, z4 As Single
        Dim rd1 As String = ""
        If Not FileCheck(Fm, "入力") Then Exit Sub
        Try
            ' Reading Fm also sets Fbars, which is why Fbars is copied into TextBox1 and
            ' StructRead comes after this read.
            Call DfileInputU(Fm)
        Catch
            MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End Try
        UFileB(0) = Fm
        Call UFileAddB()
        Call ListSet()
        TextBox1.Text = Fbars
        If Not StructRead() Then Exit Sub
        If KAnal = 0 Then
            ' AndAlso stops at the first invalid box, so the user sees only one message and focus
            ' moves to that box.
            If Not (CondGet(TextBox3, z1) AndAlso CondGet(TextBox4, z2) AndAlso CondGet(TextBox5, z3) AndAlso CondGet(TextBox6, z4)) Then Exit Sub
            ' CInt rounds halves to the nearest even number. For example, 2.5 gives 2 and 3.5
            ' gives 4.
            TimeMax = z1 : DTime = z2 : NstepF = CInt(z3) : Nstep = CInt(z4)
        Else
            If Not (CondGet(TextBox7, z1) AndAlso CondGet(TextBox8, z2) AndAlso CondGet(TextBox9, z3)) Then Exit Sub
            NKmax = CInt(z1) : NdivCyc = CInt(z2) : EpsCalc = z3
        End If
        If CheckBox1.Checked Then
            KindSLoad = 1
        Else
            KindSLoad = 0
        End If
        Call FileName(Fm, rd1)
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = rd1 & ".rep"
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Fy = SaveFileDialog1.FileName
        ' The current file names are written out before the calculation window starts.
        Call TmpFileOut()
        Dim bcal3 As BarsVRCal3 = New BarsVRCal3
        bcal3.Show()
    End Sub

    '解析結果の処理
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' The first item gives KindPost = 1.
        KindPost = ComboBox3.SelectedIndex + 1
        Dim bpost As BarsVRPost = New BarsVRPost
        bpost.Show()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Me.Close()
    End Sub
End Class
