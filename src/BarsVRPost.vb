' Collects an input data file and a result (.rep) file, checks that both open, loads them, and
' then, by KindPost, opens a viewer form or runs one of two tasks in this form: rewriting the
' result file with rounded numbers, or showing its key maxima. KfileOK is a shared flag: callers
' clear it, both FileOk handlers set it to 1, and it is read after ShowDialog to tell an accepted
' dialog from a cancelled one. In the rounding task, ResDataTreat must run before ResFileMakeU,
' because it sets Nout and fills the per-group rounding settings that ResFileMakeU reads.
' Button1_Click fixes the load order: input data, then structure file, then result file, then
' array setup, TmpFileOut and dispatch.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Public Class BarsVRPost
    ''' <summary>
    ''' Number of output time steps. ResDataTreat sets it, and ResFileMakeU then walks Nout+1 time
    ''' blocks (k = 0 to Nout).
    ''' </summary>
    Dim Nout As Integer
    ''' <summary>
    ''' Builds CalcRes from Fy: the title, the excitation/displacement maxima block and the stress
    ''' maxima block, each joined with Cr. It shows the result and copies it to the clipboard if the
    ''' user answers Yes.
    ''' </summary>
    Private Sub ResDataKeyDisp()
        Dim rd1 As String = ""
        Dim i, ndis As Integer
        Dim sr As StreamReader = New StreamReader(Fy)
        ' The first line is skipped and the second is taken as the title.
        rd1 = sr.ReadLine
        Title = sr.ReadLine
        CalcRes = Title
        Do
            rd1 = sr.ReadLine
        Loop Until rd1 = "＜振動外力と変位の最大値データ＞"
        CalcRes = CalcRes + Cr + rd1
        Select Case Ntype
            Case 1
                ndis = 7
            Case Else
                ndis = 8
        End Select
        ' The row count after each marker is fixed by Ntype: 7 or 8 here, and 9 or 15 in the
        ' second block. The first block stops early at the second marker, as it does when the
        ' result has fewer excitation rows than counted.
        For i = 1 To ndis
            rd1 = sr.ReadLine
            If rd1 = "＜応力・軸力等の最大・最小値データ＞" Then Exit For
            CalcRes = CalcRes + Cr + rd1
        Next i
        ' If the loop above exited at the marker, rd1 already equals it and this loop does
        ' nothing. Otherwise it skips any remaining rows up to the marker, so the marker is added
        ' exactly once below.
        Do Until rd1 = "＜応力・軸力等の最大・最小値データ＞"
            rd1 = sr.ReadLine
        Loop
        CalcRes = CalcRes + Cr + rd1
        Select Case Ntype
            Case 1
                ndis = 9
            Case Else
                ndis = 15
        End Select
        ' The second block is read without a marker check, so it must have at least ndis more
        ' lines.
        For i = 1 To ndis
            rd1 = sr.ReadLine
            CalcRes = CalcRes + Cr + rd1
        Next i
        CalcRes = CalcRes + Cr
        sr.Close()
        ' The Yes/No prompt is added only to the message text. The clipboard gets CalcRes alone.
        rd1 = CalcRes + Cr + Cr + "クリップボードにコピーしますか？"
        If MsgBox(rd1, MsgBoxStyle.YesNo, "解析結果の主要値表示") = MsgBoxResult.Yes Then
            Clipboard.SetData(DataFormats.Text, CalcRes)
        End If
    End Sub


    ''' <summary>
    ''' Reads the run parameters to derive Nout. It then finds the largest magnitude in up to five
    ''' value groups, turns each into rounding settings through RoundPrep, and lets the user choose
    ''' where ResFileMakeU's rounded copy of Fy is saved.
    ''' </summary>
    Private Sub ResDataTreat()
        Dim rd1, fy1 As String
        Dim i, neas As Integer
        Dim krd(5), nrd(5) As Integer
        Dim rval, eps1, vala, dval As Single
        Dim vmax(5) As Single
        Dim sr As StreamReader
        Dim sdat() As String
        ' Each group maximum is scaled by 1e-6 before it is passed to RoundPrep.
        eps1 = 10 ^ -6
        rd1 = ""
        sr = New StreamReader(Fy)
        Do
            rd1 = sr.ReadLine
        Loop Until rd1 = "＜パラメーター条件＞"
        ' For KAnal = 0 the parameter rows hold, in order: total time, time step, one skipped
        ' line, and the calculation interval. Field 1 of each row carries the value.
        If KAnal = 0 Then
            rd1 = sr.ReadLine
            sdat = rd1.Split(","c)
            rval = CSng(sdat(1))
            rd1 = sr.ReadLine
            sdat = rd1.Split(","c)
            dval = CSng(sdat(1))
            rd1 = sr.ReadLine
            rd1 = sr.ReadLine
            sdat = rd1.Split(","c)
            neas = CInt(sdat(1))  '計算間隔
Label_Prrint:
            ' Example: rval = 10, dval = 0.01, neas = 5 gives 10/0.01 ≈ 1000, plus 0.001,
            ' truncated to 1000, divided by 5 = 200. The 0.001 keeps a single-precision quotient
            ' such as 999.9999 from truncating to 999. A non-integer quotient after dividing by
            ' neas is rounded by CInt.
            Nout = CInt(Int(rval / dval + 0.001) / neas)  '時間刻み数
        Else
            ' Otherwise the step count is read directly from the second row after the marker.
            rd1 = sr.ReadLine
            rd1 = sr.ReadLine
            sdat = rd1.Split(","c)
            Nout = CInt(sdat(1))  '時間刻み数
        End If
        vmax(1) = 0
        vmax(2) = 0
Label_Delta:
        Do
            rd1 = sr.ReadLine
            sdat = rd1.Split(","c)
        Loop Until sdat(0) = "全δ"
        rval = CSng(sdat(1))
        ' vmax(1) takes the 全δ value as signed, with no Abs.
        vmax(1) = rval
        rd1 = sr.ReadLine
        ' The θ maximum exists only when Ntype > 1. For Ntype 1, vmax(2) stays 0.
        If Ntype > 1 Then
Label_Thetha:
            Do
                rd1 = sr.ReadLine
                sdat = rd1.Split(","c)
            Loop Until sdat(0) = "θ"
            rval = CSng(sdat(1))
            dval = Math.Abs(rval)
            vmax(2) = dval
            rd1 = sr.ReadLine
        End If
        Do
            rd1 = sr.ReadLine
        Loop Until rd1 = "注）正負の最大、最小。"
        ' Skips one line after the note, so the next read is the first data row.
        rd1 = sr.ReadLine
        vmax(3) = 0
        vmax(4) = 0
        vmax(5) = 0
        ' Ntype < 2 has 7 rows: rows 1, 2 and 7 go to group 3 and rows 3–6 to group 4. The same
        ' row split is used when ResFileMakeU rounds this block.
        If Ntype < 2 Then
            For i = 1 To 7
Label_Next1:
                rd1 = sr.ReadLine
                sdat = rd1.Split(","c)
                rval = CSng(sdat(1))
                dval = Math.Abs(rval)
                If i <= 2 Or i = 7 Then
                    If dval > vmax(3) Then
                        vmax(3) = dval
                    End If
                Else
                    If dval > vmax(4) Then
                        vmax(4) = dval
                    End If
                End If
            Next i
            ' Group 2 is skipped because no θ was read. Group 5 is also never prepared here, so
            ' krd/nrd for groups 2 and 5 keep their initial zeros.
            For i = 1 To 4
Label_Next2:
                If i <> 2 Then
                    vala = vmax(i) * eps1
                    Call RoundPrep(krd(i), nrd(i), vala)
                End If
            Next i
        Else
            ' Otherwise there are 13 rows: rows 1, 2 and 9–13 go to group 3, rows 3–6 to group 4,
            ' and rows 7–8 to group 5. This matches the split in ResFileMakeU's final block.
            For i = 1 To 13
Label_Next1M:
                rd1 = sr.ReadLine
                sdat = rd1.Split(","c)
                rval = CSng(sdat(1))
                dval = Math.Abs(rval)
                If i <= 2 Or i >= 9 Then
                    If dval > vmax(3) Then
                        vmax(3) = dval
                    End If
                ElseIf i >= 3 And i <= 6 Then
                    If dval > vmax(4) Then
                        vmax(4) = dval
                    End If
                Else
                    If dval > vmax(5) Then
                        vmax(5) = dval
                    End If
                End If
            Next i
            For i = 1 To 5
Label_Next2M:
                vala = vmax(i) * eps1
                Call RoundPrep(krd(i), nrd(i), vala)
            Next i
        End If
        sr.Close()
        ' Cleared so that only SaveFileDialog1_FileOk can set it. A cancelled save writes nothing.
        KfileOK = 0
        rd1 = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = rd1 + "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        ' The dialog proposes Fy itself, so replacing the source is the default choice.
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        fy1 = SaveFileDialog1.FileName
        If KfileOK > 0 Then
            ' The rounded copy goes to a buffer in DirOpen first. Only after Fy has been fully
            ' read and closed is the target deleted and the buffer copied over it, which lets fy1
            ' be the same path as Fy.
            rd1 = DirOpen + "ResFileBuf.dat"
            Call ResFileMakeU(Fy, rd1, krd, nrd)
            If File.Exists(fy1) Then
                File.Delete(fy1)
            End If
            File.Copy(rd1, fy1)
            File.Delete(rd1)
            rd1 = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(rd1, MsgBoxStyle.OkOnly, "ファイル出力理完了")
        End If
    End Sub

    ''' <summary>
    ''' Copies fyy to fxx line by line. Numeric rows are split on commas, their values are passed
    ''' through RoundTreat with the group settings kind(g)/nx(g), and the rows are rebuilt with Str.
    ''' Row counts come from NPvib, Npoint, Nelem, Nbound, Ndim, Ntype and KAnal, so the file must
    ''' match those exactly or every later read is misaligned.
    ''' </summary>
    Private Sub ResFileMakeU(ByVal fyy As String, ByVal fxx As String, ByVal kind() As Integer, ByVal nx() As Integer)
        '
        '   解析結果ファイルの読み取と端数処理
        '
        Dim rd As String = ""
        Dim i, k, j, ict, ir, ie, ib, ndm As Integer
        Dim r2 As Single
        Dim sr As StreamReader = New StreamReader(fyy)
        Dim sw As StreamWriter = New StreamWriter(fxx)
        Dim sdat() As String
        Do
            rd = sr.ReadLine
            sw.WriteLine(rd)
        Loop Until rd = "＜振動外力データ＞"
        ' Every time block after the first starts with two extra lines, which are copied as they
        ' are.
        For k = 0 To Nout
            If k > 0 Then
                For i = 1 To 2
                    rd = sr.ReadLine
                    sw.WriteLine(rd)
                Next i
            End If
            rd = sr.ReadLine
            sw.WriteLine(rd)
            ' A block marked "  なし" has no excitation rows, so the NPvib loop is skipped.
            If rd = "  なし" Then GoTo Label_Displate
label_Read1:
            For j = 1 To NPvib
label_Read1j:
                rd = sr.ReadLine
                sdat = rd.Split(","c)
                r2 = CSng(sdat(0))
                ict = CInt(sdat(1))
                ' Rebuilt rows use ",  " separators, and Str puts a leading space before
                ' non-negative numbers, so the spacing differs from the input even where values
                ' are unchanged.
                rd = Str(r2) & ",  " & Str(ict)
                For i = 1 To Ndim
                    r2 = CSng(sdat(i + 1))
                    ' Excitation values are rounded only when KAnal = 1. Otherwise they are only
                    ' passed through CSng and Str.
                    If KAnal = 1 Then
                        If i <= 2 Then
                            Call RoundTreat(kind(4), nx(4), r2)
                        Else
                            Call RoundTreat(kind(5), nx(5), r2)
                        End If
                    End If
                    rd = rd + ",  " & Str(r2)
                Next i
                sw.WriteLine(rd)
            Next j
Label_Displate:
            For i = 1 To 2
                rd = sr.ReadLine
                sw.WriteLine(rd)
            Next i
            For ir = 1 To Npoint
                rd = sr.ReadLine
                sdat = rd.Split(","c)
                r2 = CSng(sdat(0))
                ict = CInt(sdat(1))
                rd = Str(r2) & ",  " & Str(ict)
                ' For Ntype 3 each point has its own value count NvarPD(ir), which Button1_Click
                ' fills through NvarPDSet. Other types use Ndim per point.
                If Ntype < 3 Then
                    ndm = Ndim
                Else
                    ndm = NvarPD(ir)
                End If
                For i = 1 To ndm
label_Read2:
                    r2 = CSng(sdat(i + 1))
                    If i <= 2 Then
                        Call RoundTreat(kind(1), nx(1), r2)
                    Else
                        Call RoundTreat(kind(2), nx(2), r2)
                    End If
                    rd = rd + ",  " & Str(r2)
                Next i
                sw.WriteLine(rd)
            Next ir
            For i = 1 To 3
                rd = sr.ReadLine
                sw.WriteLine(rd)
            Next i
            For ie = 1 To Nelem
                ' Each element has two rows. The columns are: a value, an integer, a sub-member
                ' ID, the length (group 3), two stiffness values (group 4), and MoY. For Ntype > 1
                ' there are five more values in columns 7–11.
                For i = 1 To 2
                    rd = sr.ReadLine
                    sdat = rd.Split(","c)
                    r2 = CSng(sdat(0))
                    ict = CInt(sdat(1))
                    rd = Str(r2) & ",  " & Str(ict)
                    ict = CInt(sdat(2))
                    rd = rd + ",  " & Str(ict) '部分部材ID
                    r2 = CSng(sdat(3))
                    Call RoundTreat(kind(3), nx(3), r2) '長さ
                    rd = rd + ",  " & Str(r2)
                    For j = 1 To 2
                        r2 = CSng(sdat(j + 3))
                        Call RoundTreat(kind(4), nx(4), r2) '剛性
                        rd = rd + ",  " & Str(r2)
                    Next j
                    r2 = CSng(sdat(6)) 'MoY
                    If Ntype = 1 Then
                        Call RoundTreat(kind(3), nx(3), r2)
                        rd = rd + ",  " & Str(r2)
                    Else
                        Call RoundTreat(kind(5), nx(5), r2)
                        rd = rd + ",  " & Str(r2)
                        For j = 1 To 5
                            r2 = CSng(sdat(j + 6))
                            Call RoundTreat(kind(3), nx(3), r2)
                            rd = rd + ",  " & Str(r2)
                        Next j
                    End If
                    sw.WriteLine(rd)
                Next i
            Next ie
            For i = 1 To 3
                rd = sr.ReadLine
                sw.WriteLine(rd)
            Next i
            For ir = 1 To Npoint
                rd = sr.ReadLine
                sdat = rd.Split(","c)
                r2 = CSng(sdat(0))
                ict = CInt(sdat(1))
                rd = Str(r2) & ",  " & Str(ict)
                If Ntype < 3 Then
                    ndm = Ndim
                Else
                    ndm = NvarPD(ir)
                End If
                For i = 1 To ndm
label_Read3:
                    r2 = CSng(sdat(i + 1))
                    If i <= 2 Then
                        Call RoundTreat(kind(4), nx(4), r2)
                    Else
                        Call RoundTreat(kind(5), nx(5), r2)
                    End If
                    rd = rd + ",  " & Str(r2)
                Next i
                sw.WriteLine(rd)
            Next ir
            For i = 1 To 3
                rd = sr.ReadLine
                sw.WriteLine(rd)
            Next i
            If Ntype = 1 Then
                ndm = 2
            Else
                ndm = 3
            End If
            ' Boundary rows carry 2 components for Ntype 1 and 3 otherwise. The first two use
            ' group 4 and the third uses group 5.
            For ib = 1 To Nbound
                rd = sr.ReadLine
                sdat = rd.Split(","c)
                r2 = CSng(sdat(0))
                ict = CInt(sdat(1))
                rd = Str(r2) & ",  " & Str(ict)
                For i = 1 To ndm
                    r2 = CSng(sdat(i + 1))
                    If i <= 2 Then
                        Call RoundTreat(kind(4), nx(4), r2)
                    Else
                        Call RoundTreat(kind(5), nx(5), r2)
                    End If
                    rd = rd + ",  " & Str(r2)
                Next i
                sw.WriteLine(rd)
            Next ib
            ' One closing line per time block.
            rd = sr.ReadLine
            sw.WriteLine(rd)
        Next k
        ' A KAnal = 1 result has three extra lines before the summary section.
        If KAnal = 1 Then
            For i = 1 To 3
                rd = sr.ReadLine
                sw.WriteLine(rd)
            Next i
        End If
        For i = 1 To 3
            rd = sr.ReadLine
            sw.WriteLine(rd)
        Next i
Label_WidthM2:
        ' Up to four summary rows are read, stopping right after the 全δ row. Fields are padded out
        ' to columns 10, 30 and 42, and the text before each pad must stay shorter than that
        ' column, since Space rejects a negative count.
        For i = 1 To 4
            rd = sr.ReadLine
            sdat = rd.Split(","c)
            r2 = CSng(sdat(1))
            If sdat(0) = "Ｆvx" Or sdat(0) = "Ｆvy" Then
                Call RoundTreat(kind(4), nx(4), r2)
            ElseIf sdat(0) = "全δ" Then
                Call RoundTreat(kind(1), nx(1), r2)
            Else
                Call RoundTreat(kind(5), nx(5), r2)
            End If
            rd = sdat(0) & ",  "
            rd = rd + Space(10 - Len(rd)) & Str(r2) & ",  "
            ict = CInt(sdat(2))
            rd = rd + Space(30 - Len(rd)) & Str(ict) & ",  "
            r2 = CSng(sdat(3))
            rd = rd + Space(42 - Len(rd)) & Str(r2)
            sw.WriteLine(rd)
            If sdat(0) = "全δ" Then
                Exit For
            End If
        Next i
label_Round:
        ' One maximum row per component. The first two use group 1 and any further ones use group
        ' 2, as in the per-point displacement rows.
        For i = 1 To Ndim
            rd = sr.ReadLine
            sdat = rd.Split(","c)
            r2 = CSng(sdat(1))
            If i <= 2 Then
                Call RoundTreat(kind(1), nx(1), r2)
            Else
                Call RoundTreat(kind(2), nx(2), r2)
            End If
            rd = sdat(0) & ",  "
            rd = rd + Space(10 - Len(rd)) & Str(r2) & ",  "
            ict = CInt(sdat(2))
            rd = rd + Space(30 - Len(rd)) & Str(ict) & ",  "
            r2 = CSng(sdat(3))
            rd = rd + Space(42 - Len(rd)) & Str(r2)
            sw.WriteLine(rd)
        Next i
Label_RoundEnd:
        For i = 1 To 4
            rd = sr.ReadLine
            sw.WriteLine(rd)
        Next i
        ' The last block has 7 or 13 rows, padded to columns 12, 32, 44 and 56. Its groups match
        ' the vmax grouping in ResDataTreat.
        If Ntype = 1 Then
Label_WidthM2E:
            For i = 1 To 7
                rd = sr.ReadLine
                sdat = rd.Split(","c)
                r2 = CSng(sdat(1))
                If i <= 2 Or i = 7 Then
                    Call RoundTreat(kind(3), nx(3), r2)
                Else
                    Call RoundTreat(kind(4), nx(4), r2)
                End If
                rd = sdat(0) & ",  "
                rd = rd + Space(12 - Len(rd)) & Str(r2) & ",  "
                ict = CInt(sdat(2))
                rd = rd + Space(32 - Len(rd)) & Str(ict) & ",  "
                ict = CInt(sdat(3))
                rd = rd + Space(44 - Len(rd)) & Str(ict)
                r2 = CSng(sdat(4))
                rd = rd + Space(56 - Len(rd)) & Str(r2)
                sw.WriteLine(rd)
Label_RoundEndM2E:
            Next i
        Else
Label_Round2M:
            For i = 1 To 13
                rd = sr.ReadLine
                sdat = rd.Split(","c)
                r2 = CSng(sdat(1))
                If i <= 2 Or i >= 9 Then
                    Call RoundTreat(kind(3), nx(3), r2)
                ElseIf i > 2 And i < 7 Then
                    Call RoundTreat(kind(4), nx(4), r2)
                Else
                    Call RoundTreat(kind(5), nx(5), r2)
                End If
                rd = sdat(0) & ",  "
                rd = rd + Space(12 - Len(rd)) & Str(r2) & ",  "
                ict = CInt(sdat(2))
                rd = rd + Space(32 - Len(rd)) & Str(ict) & ",  "
                ict = CInt(sdat(3))
                rd = rd + Space(44 - Len(rd)) & Str(ict)
                r2 = CSng(sdat(4))
                rd = rd + Space(56 - Len(rd)) & Str(r2)
                sw.WriteLine(rd)
            Next i
        End If
        rd = sr.ReadLine
        sw.WriteLine(rd)
        sr.Close()
        sw.Close()
    End Sub
    ''' <summary>
    ''' Takes the two paths from the text boxes and checks that both open, then loads the input
    ''' data, structure and result files. It sizes the shared arrays, writes the temp file and hands
    ''' off by KindPost.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim rd1, fxx As String
        Dim nt As Integer
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        Dim i As Integer
        For i = 1 To 2
            If i = 1 Then
                fxx = Fm
            Else
                fxx = Fy
            End If
            Try
                ' Opening and closing at once is only an open test. The first failure clears
                ' KfileOK, names the file (input or result) and stops.
                Dim sr As StreamReader = New StreamReader(fxx)
                sr.Close()
            Catch
                If i = 1 Then
                    rd1 = "入力"
                Else
                    rd1 = "結果"
                End If
                KfileOK = 0
                rd1 = rd1 + "データファイルが開けません！"
                MsgBox(rd1, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
        Next
        nt = 0
        Try
            '     入力データファイルの読み取り
            Call DfileInputU(Fm)
        Catch e1 As Exception
            nt = -1
        End Try
        If nt < 0 Then
            KfileOK = 0
            rd1 = "入力データファイルを読み込めません！"
            MsgBox(rd1, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        Else
            ' The title from the input data file is kept in rd1 and restored once the structure
            ' file has been read, so that title is the one that remains.
            rd1 = Title
        End If
        '   構造データファイルの読み取り
        nt = 0
        Try
            Call Dfile2InputU(Fbars)
        Catch e1 As Exception
            nt = -1
        End Try
        If nt < 0 Then
            KfileOK = 0
            rd1 = "構造データファイルを読み込めません！"
            MsgBox(rd1, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        Title = rd1
        '   解析結果ファイルの読み取り
        Call CfileInputU(Fy, nt, -1)
        ' nt = 0 after CfileInputU means the result file held no data.
        If nt = 0 Then
            KfileOK = 0
            rd1 = "計算結果ファイルにデータがありません！"
            MsgBox(rd1, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        ReDim Tdisp(Npoint, 2)
        Call Elem2DPrep()
        ' Example: 10 points with Ndim = 3 give Nall = 30 entries in Tf.
        Nall = Ndim * Npoint
        ReDim Tf(Nall)
        ' Only Ntype 3 needs the per-point count arrays, and NvarPDSet must run before
        ' ResFileMakeU reads NvarPD.
        If Ntype = 3 Then
            ReDim Kdispmb(Nall), Nodemb(Nall), LrD(Nall)
            ReDim NvarPD(Npoint)
            Call NvarPDSet()
        End If
        Call TmpFileOut()
        Select Case KindPost
            Case 3
Label_GData:
                Dim bvps7 As BarsVRPos7 = New BarsVRPos7
                bvps7.Show()
            Case 4
Label_Animation:
                Dim bvps9 As BarsVRPos9 = New BarsVRPos9
                bvps9.Show()
            Case 5
                ' Fourier analysis is refused for frequency-response results (KAnal > 0), and the
                ' form stays open.
                If KAnal > 0 Then
                    rd1 = "周波数応答のフーリエ変換には対応していません！"
                    MsgBox(rd1, MsgBoxStyle.OkOnly, "ファイルエラー")
                    Exit Sub
                End If
Label_Fourier:
                Dim bvpsf As BarsVRPosF = New BarsVRPosF
                bvpsf.Show()
            Case 6
Label_RoundTreat:
                Call ResDataTreat()
            Case 7
Label_ResKeyDisp:
                Call ResDataKeyDisp()
            Case Else
Label_Displate:
                Dim bvps5 As BarsVRPos5 = New BarsVRPos5
                bvps5.Show()
        End Select
        ' Reached after every successful dispatch, including tasks 6 and 7, which finish inside
        ' this form. The viewer forms are shown modeless, so they stay open after this form
        ' closes.
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user choose the input data file. If accepted, the result path defaults to the base
    ''' name from FileName plus ".rep".
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim rd1, rd2 As String
        rd2 = ""
        KfileOK = 0
        rd1 = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.Filter = rd1
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                Call FileName(Fm, rd2)
                Fy = rd2 & ".rep"
                TextBox2.Text = Fy
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks only the result file, starting from whatever path is in TextBox2.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim rd1 As String
        KfileOK = 0
        rd1 = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        OpenFileDialog1.Filter = rd1
        OpenFileDialog1.FilterIndex = 2
        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = OpenFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    ''' <summary>
    ''' Sets the heading for KindPost and restores Fm through TmpFileIn when it is empty. If Fm is
    ''' set but Fy is not, it derives a default result path.
    ''' </summary>
    Private Sub BarsVRPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fxx As String = ""
        Select Case KindPost
            Case 1
                Label1.Text = "変位図の作成"
            Case 2
                Label1.Text = "応力図の作成"
            Case 3
                Label1.Text = "グラフデータの作成"
            Case 4
                Label1.Text = "アニメーションの設定"
            Case 5
                Label1.Text = "一般応答変位の周波数分析の設定"
            Case 6
                Label1.Text = "解析結果の端数処理"
            Case 7
                Label1.Text = "解析結果の主要値表示"
        End Select
        If Fm = "" Then
            Call TmpFileIn()
        End If
        TextBox1.Text = Fm
        If Fm <> "" And Fy = "" Then
            Call FileName(Fm, fxx)
            Fy = fxx & ".rep"
        End If
        TextBox2.Text = Fy
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Together with the save handler, this is the only place KfileOK becomes 1, so callers
        ' that cleared it first can detect a cancelled dialog.
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
