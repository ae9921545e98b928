' Lets the user pick one output step of the result file Fy and loads it for display. The step is a
' time mesh number when KAnal is 0, or a mesh number within one cycle otherwise. Load sets the
' limits and defaults, and Activated and the Enter key show the time or angle the number stands
' for. Button1 checks the number, reads that step's displacements into Tdisp through CfileInput1U,
' then opens BarsVRPos6, or for stress plots also writes per-row stress values to a temporary file
' through CfileInput2U and opens BarsVRPos3. Button3 shows the file's maximum-value section, read
' once into Res.
Imports System.IO
Imports System.Math

Public Class BarsVRPos5
    ''' <summary>
    ''' Holds the maximum-value text shown by Button3; once filled it is not reread, so later clicks
    ''' show the same text for the life of the form.
    ''' </summary>
    Dim Res As String
    ''' <summary>
    ''' Last time mesh number, set in Load only when KAnal is 0; Button1, Activated and the Enter
    ''' key compare with it or divide by it.
    ''' </summary>
    Dim Kmax As Integer
    '
    Private Sub CfileInput1U(ByVal fxx As String)
        '
        Dim i, k, n As Integer
        ' Reads the displacements of step Kstep from fxx into Tdisp, fields 2 and 3 of each of the
        ' Npoint rows going to Tdisp(i,1) and Tdisp(i,2); KAnal, Kstep and Npoint must be set
        ' before the call.
        Dim cdata() As String
        ProgressBar1.Visible = True
        Dim fl As New StreamReader(fxx)
        n = 0
        '
        If KAnal = 0 Then
            ' Progress is counted in result blocks: the skipped blocks plus the chosen one. With
            ' Kstep 40 and Nstep 10, k is 5 and each skipped block moves the bar 20%. The last
            ' step need not be a multiple of Nstep: Kstep 100 and Nstep 30 give k = 5 (0, 30,
            ' 60, 90 and 100).
            k = Ceiling(Kstep / Nstep) + 1
            Do
                ' Only lines whose first field is the block header are examined; field 1 is the
                ' step number and field 2 the time, and TimeNew keeps the last header's time, so
                ' after the exit it holds the chosen step's time.
                cdata = fl.ReadLine.Split(",")
                If cdata(0) = "＜時間メッシュ番号、時間＞" Then
                    Dim k1 As Integer = CType(cdata(1), Integer)
                    TimeNew = cdata(2)
                    ' Leaving here keeps the reader just past the chosen header, where the
                    ' displacement search below starts; each earlier block goes through
                    ' ResFileScanU on the same reader and counts one unit of progress.
                    If k1 = Kstep Then Exit Do
                    ResFileScanU(fl)
                    n = n + 1
                    ProgressBar1.Value = 100 * n / k
                    Application.DoEvents()
                End If
            Loop
        Else
            ' In cycle mode every mesh number from 0 has a block, so Kstep 9 means nine skipped
            ' blocks plus the chosen one, giving k = 10.
            k = Kstep + 1
            Do
                cdata = fl.ReadLine.Split(",")
                If cdata(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                    Dim k1 As Integer = CType(cdata(1), Integer)
                    ' Cycle headers carry the angle in field 2 and the time within the cycle in
                    ' field 3.
                    AngleN = cdata(2)
                    TimeNew = cdata(3)
                    If k1 = Kstep Then Exit Do
                    ResFileScanU(fl)
                    n = n + 1
                    ProgressBar1.Value = 100 * n / k
                    Application.DoEvents()
                End If
            Loop
        End If
        '
        Do
        Loop Until fl.EndOfStream OrElse fl.ReadLine = "＜変位データ＞"
        fl.ReadLine()
        '
        For i = 1 To Npoint
            cdata = fl.ReadLine.Split(",")
            Tdisp(i, 1) = cdata(2)
            Tdisp(i, 2) = cdata(3)
        Next
        ' The chosen block is the final unit, so the bar reaches 100 once all k units are counted.
        n = n + 1
        ProgressBar1.Value = 100 * n / k
        Application.DoEvents()
        '
        fl.Close()
        '
    End Sub
    '
    Private Sub CfileInput2U(ByVal fxx As String, ByVal fyy As String)
        '
        Dim idisp(Npoint) As Integer
        ' Copies the stress rows of step Kstep from fxx to fyy as element number, node number and
        ' the value StressValue derives for Kvalue, after two heading lines; the file is read
        ' again from its start, so the progress bar restarts from zero.
        Dim i, j, k, n, kinp, k2, Kelem, m As Integer
        Dim av As Single
        Dim aa As String
        Dim pre(9) As Single
        Dim cdata() As String
        ProgressBar1.Visible = True
        ' Each stress row carries Kelem values after its three leading fields: 4 when Ntype is 1,
        ' otherwise 9; they fill pre(1) to pre(Kelem) and pre(0) stays unused.
        If Ntype = 1 Then
            Kelem = 4
        Else
            Kelem = 9
        End If
        Dim fl As New StreamReader(fxx)
        Dim fq As New StreamWriter(fyy)
        n = 0
        aa = "対象の応力ファイル"
        fq.WriteLine(aa)
        aa = "要素No.、節点No.、応力"
        fq.WriteLine(aa)
        '
        If KAnal = 0 Then
            ' Same block search and progress count as in CfileInput1U, leaving the reader just
            ' past the chosen header.
            k = Ceiling(Kstep / Nstep) + 1
            Do
                aa = fl.ReadLine
                cdata = aa.Split(",")
                If cdata(0) = "＜時間メッシュ番号、時間＞" Then
                    Dim k1 As Integer = CType(cdata(1), Integer)
                    TimeNew = cdata(2)
                    If k1 = Kstep Then Exit Do
                    ResFileScanU(fl)
                    n = n + 1
                    ProgressBar1.Value = 100 * n / k
                    Application.DoEvents()
                End If
            Loop
        Else
            k = Kstep + 1
            Do
                aa = fl.ReadLine
                cdata = aa.Split(",")
                If cdata(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                    Dim k1 As Integer = CType(cdata(1), Integer)
                    AngleN = cdata(2)
                    TimeNew = cdata(3)
                    If k1 = Kstep Then Exit Do
                    ResFileScanU(fl)
                    n = n + 1
                    ProgressBar1.Value = 100 * n / k
                    Application.DoEvents()
                End If
            Loop
        End If
        '
        Do
            ' The displacement section is passed over: its marker, one more line and Npoint rows.
            aa = fl.ReadLine
        Loop Until aa Is Nothing OrElse aa = "＜変位データ＞"
        aa = fl.ReadLine
        For i = 1 To Npoint
            aa = fl.ReadLine
        Next
        '
        Do
            aa = fl.ReadLine
        Loop Until aa = "＊＊ 応力・軸力等の出力 ＊＊"
        aa = fl.ReadLine
        ' Each of the Nelem elements has two rows, so with Nelem 3 the output gets six data lines
        ' after the two headings.
        For k2 = 1 To Nelem
            For j = 1 To 2
                aa = fl.ReadLine
                cdata = aa.Split(",")
                i = CType(cdata(1), Integer)
                kinp = CType(cdata(2), Integer)
                For m = 1 To Kelem
                    ' Fields from 3 onward go to pre(1) onward: with Kelem 4, cdata(3) to
                    ' cdata(6).
                    pre(m) = CType(cdata(m + 2), Single)
                Next
                '
                av = StressValue(Kvalue, pre)
                '
                aa = Str(i) + ",  " + Str(kinp) + ",  " + Str(av)
                fq.WriteLine(aa)
            Next
        Next
        n = n + 1
        ProgressBar1.Value = 100 * n / k
        Application.DoEvents()
        '
        fl.Close()
        fq.Close()
        '
    End Sub
    '
    Private Sub ResMaxData1U()
        '
        Dim i, n As Integer
        Dim aa As String
        ' Builds Res from the displacement maximum section of Fy: the two lines after its marker,
        ' then, after the 全δ row, the kept maximum lines, all joined with Cr.
        Dim fl As New StreamReader(Fy)
        '
        Do
            aa = fl.ReadLine
        Loop Until aa = "＜振動外力と変位の最大値データ＞"
        aa = fl.ReadLine
        Res = aa
        aa = fl.ReadLine
        Res = Res + Cr + aa
        '
        ' The excitation rows (none when the excitation ended before the first output step, or
        ' one per excited direction) and the 全δ row before the kept lines are skipped.
        Do
            aa = fl.ReadLine
        Loop Until aa Is Nothing OrElse aa.StartsWith("全δ")
        ' The number of displacement maximum lines kept depends on Ntype.
        If Ntype = 1 Then
            n = 3
        Else
            n = 4
        End If
        For i = 1 To n
            aa = fl.ReadLine
            Res = Res + Cr + aa
        Next
        '
        fl.Close()
        '
    End Sub
    '
    Private Sub ResMaxData2U()
        '
        Dim aa As String
        Dim i As Integer
        ' Builds Res from the stress maximum/minimum section: two lines after the marker, then for
        ' Ntype 1 it keeps 2, skips 4 and keeps 1 (five lines in all), otherwise keeps 2, skips 6
        ' and keeps 5 (nine lines in all).
        Dim fl As New StreamReader(Fy)
        '
        Do
            aa = fl.ReadLine
        Loop Until aa = "＜応力・軸力等の最大・最小値データ＞"
        aa = fl.ReadLine
        Res = aa
        aa = fl.ReadLine
        Res = Res + Cr + aa
        '
        If Ntype = 1 Then
            For i = 1 To 2
                aa = fl.ReadLine
                Res = Res + Cr + aa
            Next
            For i = 1 To 4
                aa = fl.ReadLine
            Next
            aa = fl.ReadLine
            Res = Res + Cr + aa
        Else
            For i = 1 To 2
                aa = fl.ReadLine
                Res = Res + Cr + aa
            Next
            For i = 1 To 6
                aa = fl.ReadLine
            Next
            For i = 1 To 5
                aa = fl.ReadLine
                Res = Res + Cr + aa
            Next
        End If
        '
        fl.Close()
        '
    End Sub
    '
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        Kstep = Val(TextBox1.Text)
        ' In time mode Kstep must lie in 0..Kmax and, unless it is Kmax, be a multiple of Nstep
        ' when Nstep exceeds 1: with Kmax 200 and Nstep 30, 90 and 200 pass but 100 fails. In
        ' cycle mode any number from 0 to NdivCyc passes.
        Dim iok As Integer = 0
        If KAnal = 0 Then
            If Kstep < 0 Or Kstep > Kmax Then
                iok = 1
            ElseIf Kstep <> Kmax And Nstep > 1 Then
                If Kstep Mod Nstep <> 0 Then
                    iok = 1
                End If
            End If
            If iok = 1 Then
                MsgBox("時間メッシュ番号の入力が間違っています！", , "データエラー")
                Exit Sub
            End If
        Else
            If Kstep < 0 Or Kstep > NdivCyc Then
                iok = 1
            End If
            If iok = 1 Then
                MsgBox("周期内メッシュ番号の入力が間違っています！", , "データエラー")
                Exit Sub
            End If
        End If
        '
        CfileInput1U(Fy)
        '
        If KindPost = 1 Then
            Dim owin As New BarsVRPos6
            owin.Show()
            '
        Else
            Kvalue = 0
            ' Values 1, 2 and 7 are always offered, while 3 to 6 are read only when Ntype exceeds
            ' 1, matching the buttons Load hides; with no choice Kvalue stays 0 and no window
            ' opens.
            If RadioButton1.Checked = True Then
                Kvalue = 1
            ElseIf RadioButton2.Checked = True Then
                Kvalue = 2
            ElseIf RadioButton7.Checked = True Then
                Kvalue = 7
            ElseIf Ntype > 1 Then
                If RadioButton3.Checked = True Then
                    Kvalue = 3
                ElseIf RadioButton4.Checked = True Then
                    Kvalue = 4
                ElseIf RadioButton5.Checked = True Then
                    Kvalue = 5
                ElseIf RadioButton6.Checked = True Then
                    Kvalue = 6
                End If
            End If
            '
            If Kvalue > 0 Then
                ' The stress values are written to a temporary file in DirOpen before BarsVRPos3
                ' is opened.
                Fy2 = DirOpen + "\BarsVRPos3.tmp"
                CfileInput2U(Fy, Fy2)
                Dim owin As New BarsVRPos3
                owin.Show()
            Else
                MsgBox("変数を選択してください。", , "変数選択エラー")
            End If
        End If
        '
    End Sub
    '
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Me.Close()
        '
    End Sub
    '
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '
        If Res = "" Then
            ' Reached only while Res is empty; Res starts as Nothing, which VB's = treats as equal
            ' to "", so the first click reads the file. DoEvents lets Label8 appear before the
            ' read begins.
            Label8.Visible = True
            Application.DoEvents()
            If KindPost = 1 Then
                ResMaxData1U()
            Else
                ResMaxData2U()
            End If
            Label8.Visible = False
        End If
        MsgBox(Res, , "最大値データ")
        '
    End Sub
    '
    Private Sub BarsVRPos5_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        '
        ProgressBar1.Visible = False
        '
        If KAnal = 0 Then
            ' Runs on every activation, including return from the plot windows, so the label
            ' follows the current Kstep; TimeMax 2.0, Kmax 200 and Kstep 50 give 0.5.
            TextBox1.Text = LTrim(Str(Kstep))
            Dim tm As Single = TimeMax * Kstep / Kmax
            Label6.Text = "左記指定時の時間は" + Str(tm)
        Else
            TextBox1.Text = LTrim(Str(Kstep))
            ' The angle is the fraction of the cycle times 360: NdivCyc 36 and Kstep 9 give 90,
            ' and AngleN is set as well as shown.
            AngleN = 360.0 * Kstep / NdivCyc
            Label6.Text = "左記指定の角度は" + Str(AngleN)
        End If
        '
    End Sub
    Private Sub BarsVRPos5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        Dim aa As String
        Label8.Visible = False
        If KAnal = 0 Then
            ' The added 0.001 keeps a quotient such as 199.9999 from truncating to 199 when
            ' TimeMax is 2.0 and DTime is 0.01.
            Kmax = Int(TimeMax / DTime + 0.001)
            aa = "時間メッシュ番号を指定してください。"
            Label4.Text = aa + "（計算打切り時間" + Str(TimeMax) + "）"
            Label5.Text = "時間メッシュ番号"
            aa = "(最大メッシュ番号" + Str(Kmax) + "    "
            Label7.Text = aa + Str(Nstep) + "飛び）"
            ' Time mode starts at the last step, so the first run shows the end of the
            ' calculation.
            Kstep = Kmax
        Else
            aa = "周期内メッシュ番号を指定してください。"
            Label4.Text = aa + "（角度は0～360°）"
            Label5.Text = "周期内メッシュ番号"
            aa = "(最大メッシュ番号" + Str(NdivCyc) + "    "
            Label7.Text = aa + "1飛び）"
            ' Cycle mode starts a quarter of the way round: NdivCyc 36 gives Kstep 9, which
            ' Activated shows as 90.
            Kstep = NdivCyc / 4
        End If
        '
        If KindPost = 1 Then
            ' Displacement plots need no variable choice, so every variable button and its labels
            ' are hidden.
            Label1.Text = "変位図の指定"
            Label2.Visible = False
            Label3.Visible = False
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton3.Visible = False
            RadioButton4.Visible = False
            RadioButton5.Visible = False
            RadioButton6.Visible = False
            RadioButton7.Visible = False
        Else
            Label1.Text = "応力図の指定"
            If Ntype = 1 Then
                RadioButton3.Visible = False
                RadioButton4.Visible = False
                RadioButton5.Visible = False
                RadioButton6.Visible = False
            End If
            ' A Kvalue kept from earlier use is reused, but values 3 to 6 are reset to 1 when
            ' Ntype is 1 because those buttons are hidden, so a visible button ends up checked.
            If Kvalue < 1 Then
                Kvalue = 1
            ElseIf Ntype = 1 Then
                If Kvalue > 2 And Kvalue < 7 Then
                    Kvalue = 1
                End If
            End If
            Select Case Kvalue
                Case 1
                    RadioButton1.Checked = True
                Case 2
                    RadioButton2.Checked = True
                Case 3
                    RadioButton3.Checked = True
                Case 4
                    RadioButton4.Checked = True
                Case 5
                    RadioButton5.Checked = True
                Case 6
                    RadioButton6.Checked = True
                Case 7
                    RadioButton7.Checked = True
            End Select
        End If
        '
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        '
        Dim aa As String = ""
        ' Enter only previews the time or angle for the typed number; only the upper limit is
        ' checked here, and Button1 applies the full check before any file is read.
        If e.KeyChar = Chr(13) Then
            Dim iok As Integer = 0
            Kstep = Val(TextBox1.Text)
            Dim tm As Single
            If KAnal = 0 Then
                If Kstep > Kmax Then
                    aa = "指定の時間メッシュ番号がオーバーです！"
                    iok = 1
                Else
                    tm = TimeMax * Kstep / Kmax
                    Label6.Text = "左記指定時の時間は" + Str(tm)
                End If
            Else
                If Kstep > NdivCyc Then
                    aa = "指定の周期内メッシュ番号がオーバーです！"
                    iok = 1
                Else
                    tm = 360.0 * Kstep / NdivCyc
                    Label6.Text = "左記指定の角度は" + Str(tm)
                End If
            End If
            '
            If iok > 0 Then MsgBox(aa, , "入力エラー")
        End If
        '
    End Sub
    '
End Class
