' Draws the displaced shape of two-node elements, step by step, from the comma-separated result
' file Fy. The form first scans the whole file to size the scale and draws the undisplaced
' elements. On request it replays each selected time or in-cycle step on screen, or saves each one
' as a numbered JPEG. Every reader walks the file forward: it finds a step by its header line,
' then the displacement marker, then Npoint rows whose third and fourth fields fill Tdisp.
' Time-history runs (KAnal = 0) take every Nstep-th step plus the last one up to Kmax, while
' frequency-response runs take every step up to NdivCyc. PicImage, the picture box image and
' KmouseDrag are shared, and KmouseDrag decides whether DrawExecute rebuilds the scale or keeps
' it.
Imports System.IO     '---ファイル処理時に必要---

Public Class BarsVRPos9

    ''' <summary>
    ''' Backing bitmap for the picture box; it is replaced when the box size changes or a zoom is
    ''' accepted, and InitDrawExe attaches it as the shown image.
    ''' </summary>
    Private PicImage As Bitmap   'ビットマップ変数
    ''' <summary>
    ''' Target JPEG path chosen in Button4_Click; Button5_Click will not run while it is empty, and
    ''' it resets the path to the base name plus ".jpg" after saving.
    ''' </summary>
    Private Fx As String   '１回選択時に設定されたファイル名

    ''' <summary>
    ''' Set to 0 before and to 1 after a full redraw; it is written only inside this class.
    ''' </summary>
    Private InitFlag As Integer '初期描画済フラグ（0:未実行、1:実行）
    ''' <summary>
    ''' 0 means no drag, so DrawExecute rebuilds the scale; 1 means the left button is pressed but
    ''' no frame is on screen; 2 means a reversible frame is drawn and must be drawn once more to
    ''' erase it.
    ''' </summary>
    Private KmouseDrag As Integer   'マウス左ドラッグモード
    ''' <summary>
    ''' Last step index; in time-history mode it is Int(TimeMax / DTime + 0.001), set in Load and
    ''' again before saving frames.
    ''' </summary>
    Private Kmax As Integer   '時間あるいは角度の最大ステップ
    ''' <summary>
    ''' Pen width in pixels, kept between 1 and 3 by TextInputAll.
    ''' </summary>
    Private LineWidth As Integer   '線幅（画面表示用）
    ''' <summary>
    ''' Seconds between animation frames; a value of zero or less turns the wait off.
    ''' </summary>
    Private TimeWait As Single    'データ表示時間間隔（秒）
    ''' <summary>
    ''' Last accepted mouse position; a move to the same pixel is ignored.
    ''' </summary>
    Private Xmb, Ymb As Single   '前マウス座標
    Private Xms, Yms As Single   'ドラッグ開始のマウス座標
    ''' <summary>
    ''' Ordered drag rectangle in picture-box pixels, with non-negative width and height.
    ''' </summary>
    Private XYfocus As Rectangle  'マウスドラッグで選択される画面位置

    '***結果ファイルの前計算1
    Private Sub CfileCheckU(ByVal fxx As String, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single)
        ' Reads the whole result file once and returns the bounding box of Xnew/Ynew, as they
        ' stand after AxisSet, over both end nodes of every flagged element in KE1..KE2 across all
        ' selected steps. If no element is flagged, the ByRef outputs keep the caller's values.
        ' Example: with Kmax = 10 and Nstep = 4, steps 0, 4, 8 and 10 are read.
        Dim sr As New System.IO.StreamReader(fxx)
        Dim i, j, ndiv, nct, nentry, k, ke, kp, knum As Integer
        Dim st() As String
        Dim xc As Single

        If KAnal = 0 Then
            ndiv = Kmax
        Else
            ndiv = NdivCyc
        End If
        '***結果ファイルをオープン
        nentry = 0
        nct = 0
        ' nct stays 0 in frequency-response mode, so every step 0..NdivCyc passes the test below;
        ' in time-history mode only multiples of Nstep and the final step pass.
        For i = 0 To ndiv
            If KAnal = 0 Then nct = i Mod Nstep  '時刻歴解析時のみ
            '***ステップ毎判別
            If nct = 0 Or i = ndiv Then
                If KAnal = 0 Then  '***時刻歴解析の場合
                    Do
                        ' ReadLine returns Nothing at end of file, so a missing header ends in an
                        ' exception from Split rather than an endless loop; Load catches this only
                        ' around CfileInput2U.
                        st = sr.ReadLine.Split(",")
                    Loop Until st(0) = "＜時間メッシュ番号、時間＞"
                    knum = CInt(st(1))
                    TimeNew = CSng(st(2))
                Else '***周波数応答解析の場合
                    Do
                        st = sr.ReadLine.Split(",")
                    Loop Until st(0) = "＜周期内メッシュ番号、角度、周期内時間＞"
                    knum = CInt(st(1))   '＜周期内メッシュ番号＞
                    AngleN = CSng(st(2))   '＜周期内メッシュ番号に対応した周期内角度（度）＞
                    TimeNew = CSng(st(3))   '＜周期内メッシュ番号に対応した周期内時間＞
                End If

                '***変位データ
                Do
                Loop Until sr.EndOfStream OrElse sr.ReadLine = "＜変位データ＞"
                '○(注)----項目名----
                Call sr.ReadLine()
                ' The loop above consumes lines up to and including the displacement marker,
                ' checking EndOfStream first so it stops at end of file. The next ReadLine drops
                ' the column-title row.
                For j = 1 To Npoint
                    If Ntype < 3 Then
                        ke = Ndim
                    Else
                        ke = NvarPD(j)
                    End If
                    st = sr.ReadLine.Split(",")
                    ' Rows are taken in file order as nodes 1..Npoint; the node number written in
                    ' the row is not checked.
                    Tdisp(j, 1) = CSng(st(2))
                    Tdisp(j, 2) = CSng(st(3))
                Next j

                '*****軸座標系の設定
                Call AxisSet(Tdisp)

                '*** 要素番号の検索･･････前節点座標を要素の指定順に従って検索

                For k = KE1 To KE2
                    If KdrawElem(k) > 0 Then
                        For ke = 1 To 2
                            ' The two end nodes are NNelem(k, 1) and NNelem(k, 2); a node shared
                            ' by several elements is visited more than once, which does not change
                            ' the bounds.
                            kp = NNelem(k, ke)
                            For j = 1 To 2
                                '変位図上の作画
                                If j = 1 Then
                                    xc = Xnew(kp)
                                Else
                                    xc = Ynew(kp)
                                End If
                                ' nentry is 0 until the first node is seen, so that node's X and Y
                                ' seed all four bounds.
                                If nentry = 0 Then
                                    If j = 1 Then
                                        xmin = xc : xmax = xc
                                    Else
                                        ymin = xc : ymax = xc
                                    End If
                                Else
                                    If j = 1 Then '****（Ｘ座標用)
                                        ' ElseIf is enough here: because min <= max, a value below
                                        ' the minimum cannot also exceed the maximum.
                                        If xc < xmin Then
                                            xmin = xc
                                        ElseIf xc > xmax Then
                                            xmax = xc
                                        End If
                                    Else '****（Ｙ座標用)
                                        If xc < ymin Then
                                            ymin = xc
                                        ElseIf xc > ymax Then
                                            ymax = xc
                                        End If
                                    End If
                                End If
                            Next j
                            ' Set only after both coordinates of the first node are stored, so
                            ' every later node is compared against real bounds.
                            nentry = 1
                        Next ke
                    End If
                Next k
            End If
        Next i
        '***結果ファイルをクローズ
        sr.Close()
    End Sub

    '***結果ファイルの作画
    Private Sub CfileInput1U(ByVal sr As System.IO.StreamReader)
        ' Advances the shared reader to the step whose header number equals Kstep and fills Tdisp
        ' for that step. Headers with other numbers are passed over, so the reader must not
        ' already be past the wanted header. It leaves the reader just after the last displacement
        ' row.
        Dim j, ke, knum As Integer
        Dim st() As String

        '***時刻データ
        If KAnal = 0 Then  '***時刻歴解析の場合
            Do
                st = sr.ReadLine.Split(",")
                If st(0) = "＜時間メッシュ番号、時間＞" Then
                    knum = CInt(st(1))
                    TimeNew = CSng(st(2))
                    ' The loop exits only on a match, so TimeNew (and AngleN) hold the matched
                    ' step's values for the caption.
                    If knum = Kstep Then Exit Do
                End If
            Loop
        Else   '***周波数応答解析の場合
            Do
                st = sr.ReadLine.Split(",")
                If st(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                    knum = CInt(st(1))   '＜周期内メッシュ番号＞
                    AngleN = CSng(st(2))   '＜周期内メッシュ番号に対応した周期内角度（度）＞
                    TimeNew = CSng(st(3))   '＜周期内メッシュ番号に対応した周期内時間＞
                    If knum = Kstep Then Exit Do
                End If
            Loop
        End If

        '***変位データ
        Do
        Loop Until sr.EndOfStream OrElse sr.ReadLine = "＜変位データ＞"
        '○(注)----項目名----
        Call sr.ReadLine()
        For j = 1 To Npoint
            If Ntype < 3 Then
                ke = Ndim
            Else
                ke = NvarPD(j)
            End If
            st = sr.ReadLine.Split(",")
            Tdisp(j, 1) = CSng(st(2))
            Tdisp(j, 2) = CSng(st(3))
        Next j

    End Sub

    '***結果ファイルの前計算
    Private Sub CfileInput2U(ByVal fxx As String, ByRef delta As Single)
        ' Walks the same steps as CfileCheckU and returns in delta the largest absolute X or Y
        ' displacement among the end nodes of flagged elements in KE1..KE2. delta starts at 0 and
        ' stays 0 if nothing is flagged. Example: rows giving (0.2, -0.7) and (0.5, 0.1) yield
        ' delta = 0.7.
        Dim sr As New System.IO.StreamReader(fxx)
        Dim i, j, ndiv, nct, k, ke, kp, knum As Integer
        Dim ds As Single
        Dim st() As String

        delta = 0
        If KAnal = 0 Then
            ndiv = Kmax
        Else
            ndiv = NdivCyc
        End If
        '***結果ファイルをオープン
        nct = 0
        For i = 0 To ndiv
            If KAnal = 0 Then nct = i Mod Nstep  '時刻歴解析時のみ
            '***ステップ毎判別
            If nct = 0 Or i = ndiv Then
                If KAnal = 0 Then  '***時刻歴解析の場合
                    Do
                        st = sr.ReadLine.Split(",")
                    Loop Until st(0) = "＜時間メッシュ番号、時間＞"
                    knum = CInt(st(1))
                    TimeNew = CSng(st(2))
                Else '***周波数応答解析の場合
                    Do
                        st = sr.ReadLine.Split(",")
                    Loop Until st(0) = "＜周期内メッシュ番号、角度、周期内時間＞"
                    knum = CInt(st(1))   '＜周期内メッシュ番号＞
                    AngleN = CSng(st(2))   '＜周期内メッシュ番号に対応した周期内角度（度）＞
                    TimeNew = CSng(st(3))   '＜周期内メッシュ番号に対応した周期内時間＞
                End If

                '***変位データ
                Do
                Loop Until sr.EndOfStream OrElse sr.ReadLine = "＜変位データ＞"
                '○(注)----項目名----
                Call sr.ReadLine()
                For j = 1 To Npoint
                    If Ntype < 3 Then
                        ke = Ndim
                    Else
                        ke = NvarPD(j)
                    End If
                    st = sr.ReadLine.Split(",")
                    Tdisp(j, 1) = CSng(st(2))
                    Tdisp(j, 2) = CSng(st(3))
                Next j

                '*** 要素番号の検索･･････前節点座標を要素の指定順に従って検索

                For k = KE1 To KE2
                    If KdrawElem(k) > 0 Then
                        For ke = 1 To 2
                            kp = NNelem(k, ke)
                            For j = 1 To 2
                                ' Tdisp is indexed by node number kp, with j = 1 for X and j = 2
                                ' for Y.
                                ds = Math.Abs(Tdisp(kp, j))
                                If ds > delta Then delta = ds
                            Next j
                        Next ke
                    End If
                Next k
            End If
        Next i
        '***結果ファイルをクローズ
        sr.Close()
    End Sub

    '***各節点変位の大きさを比較して最大版の大きい方を残す
    Private Sub DispCompare(ByRef dxb As Single, ByVal dxnew As Single, ByRef dyb As Single, ByVal dynew As Single)
        ' Keeps in dxb and dyb the largest magnitudes seen so far, so both must start at 0.
        ' Example: dxb = 0.3 with dxnew = -0.5 leaves dxb = 0.5, while dxnew = 0.2 leaves it at
        ' 0.3.
        Dim dd As Single

        dd = Math.Abs(dxnew)
        If dd > dxb Then dxb = dd
        dd = Math.Abs(dynew)
        If dd > dyb Then dyb = dd

    End Sub

    '***図の描画
    Private Sub DispDraw(ByVal gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer, ByRef dxb As Single, ByRef dyb As Single)
        ' Draws each flagged element in k1..k2 as one blue line between its displaced end nodes,
        ' mapped to pixels by XYCalc2 with axis mode icheck, and returns the largest displacement
        ' magnitudes for the caption. px and py use indices 1 and 2; index 0 is not used.
        Dim k, ke, kp As Integer
        Dim xd, yd, x, y As Single
        Dim px(2) As Single
        Dim py(2) As Single
        Dim Pbf As New Pen(Color.Blue)

        Pbf.Width = LineWidth
        ' Reset here because DispCompare can only raise these values.
        dxb = 0
        dyb = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For ke = 1 To 2
                    kp = NNelem(k, ke)
                    xd = Tdisp(kp, 1)
                    yd = Tdisp(kp, 2)
                    Call DispCompare(dxb, xd, dyb, yd) '最大変位の比較
                    x = Xnew(kp)   '変位後の座標
                    y = Ynew(kp)   '変位後の座標
                    Call XYCalc2(icheck, x, y)  '座標計算
                    px(ke) = x
                    py(ke) = y
                Next ke
                gr.DrawLine(Pbf, px(1), py(1), px(2), py(2))
            End If
        Next k
        Pbf.Dispose()
    End Sub

    '***変位図描画
    Private Sub DrawExecute(ByRef gr As Graphics)
        ' Sets the scale and draws the undisplaced shape. The scale is rebuilt only when
        ' KmouseDrag is 0: AxisCheck gives a range with xfactor 1.2, and CfileCheckU reads the
        ' whole file for the displaced extents. While a drag is active, the old scale is kept and
        ' the file is not read.
        Dim kerr As Integer
        Dim rx, ry As Single 'X方向とY方向の印刷解像度 
        Dim xb, yb, xfull, yfull, xfactor As Single  'デバイス座標
        Dim xmin, ymin, xmax, ymax As Single

        rx = gr.DpiX
        ry = gr.DpiY
        ' 用紙全体のサイズ
        xfull = Xupper - Xlower
        yfull = Yupper - Ylower

        If KmouseDrag = 0 Then
            '************テキスト入力（タイトル等）
            Call TextInputAll()
            '***描画範囲の最大化
            xfactor = 1.2
            Call AxisCheck(kerr, KE1, KE2, xfactor, XaxisMin, xb, YaxisMin, yb, X, Y)
            Call CfileCheckU(Fy, xmin, xmax, ymin, ymax)  '結果ファイルと重ねの場合の最大最小
            ' Bounds only grow outward: with XaxisMin = -1 and xmin = -1.4 the left edge becomes
            ' -1.4, while xmin = -0.8 leaves it at -1, so both shapes fit.
            If xmin < XaxisMin Then XaxisMin = xmin
            If xmax > xb Then xb = xmax
            If ymin < YaxisMin Then YaxisMin = ymin
            If ymax > yb Then yb = ymax
            '描画範囲データをスケール用配列に格納
            Call DrawScale(Kaxis, rx, ry, xfull, yfull, XaxisMin, xb, YaxisMin, yb)
        End If


        ' InitialDraw runs in both branches, so a redraw during a drag still shows the undisplaced
        ' shape at the old scale.
        Call InitialDraw(gr, Kaxis, KE1, KE2)

        Application.DoEvents()
    End Sub


    '***描画エリアの設定
    Private Sub DrawAreaSet()
        ' Leaves a 40-pixel margin on every side; a 600 x 450 box gives an area of 40..560 by
        ' 40..410. Call it after resizing the box and before DrawExecute reads these bounds.
        Xlower = 40  '左側の余白
        Xupper = PictureBox1.Width - 40 '右側の余白
        Ylower = 40  '上側の余白
        Yupper = PictureBox1.Height - 40 '下側の余白
    End Sub

    '***変位図描画2
    Private Sub DrawExecute2(ByRef gr As Graphics)
        ' Draws one animation frame: the displaced shape, then a caption at (10, 10) with the
        ' largest X and Y displacements and the step number with its time, or its angle in
        ' frequency-response mode. It neither clears the surface nor draws the undisplaced shape,
        ' so callers clear to white first.
        Dim dxbm, dybm As Single
        Dim strx, stry, st As String
        Dim bfont As New Font("ＭＳ ゴシック", 9)
        Dim sbrush As Brush = New SolidBrush(Color.Black)

        '************テキスト入力（タイトル等）
        Call TextInputAll()
        '***描画範囲の最大化
        Call DispDraw(gr, Kaxis, KE1, KE2, dxbm, dybm)
        strx = "δXmax＝"
        stry = "δYmax＝"
        ' Str puts a leading space before a non-negative number, so the text reads like "δXmax＝
        ' 0.5".
        st = "変位図" & "    " & strx & Str(dxbm)
        st = st & "    " & stry & Str(dybm)
        If KAnal = 0 Then '時間歴データ入力の場合
            '時間
            st = st & "   " & "時間No." & Str(Kstep)
            st = st & "    " & "時間" & Str(TimeNew)
        Else
            '周期内メッシュ番号
            st = st & "   " & "角度No." & Str(Kstep)
            '周期内角度
            st = st & "    " & "角度" & Str(AngleN)
        End If

        'テキストの表示
        gr.DrawString(st, bfont, sbrush, 10, 10)
        bfont.Dispose()
        sbrush.Dispose()

        Application.DoEvents()
    End Sub

    '***実行
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Plays the animation by reading the result file once, front to back, and drawing each
        ' selected step into a fresh bitmap. The loop runs on the UI thread, so the form responds
        ' only during the DoEvents inside DrawExecute2, and the stop button stays hidden until the
        ' end.
        Dim j, i, ndiv, nct As Integer
        Dim kct, kct2 As Date  '計算経過時間

        TimeWait = Val(TextBox1.Text)
        Button2.Enabled = False '中止ボタン禁止
        Button2.Visible = False '中止ボタン不可視

        '***結果ファイルのオープン
        Dim sr As New System.IO.StreamReader(Fy)
        If KAnal = 0 Then
            ndiv = Kmax
        Else
            ndiv = NdivCyc
        End If
        '***結果ファイルをオープン
        nct = 0
        For i = 0 To ndiv
            If KAnal = 0 Then nct = i Mod Nstep  '時刻歴解析時のみ
            '***ステップ毎判別
            If nct = 0 Or i = ndiv Then
                '***時間計測開始
                If TimeWait > 0 Then
                    ' The start time is taken before the step is read, so reading time and AxisSet
                    ' time count toward the wait.
                    kct = Now
                End If

                Kstep = i '参照ステップ

                '***ステップデータの読み込み
                Call CfileInput1U(sr)

                '*****軸座標系の設定
                Call AxisSet(Tdisp)

                '***待ち時間設定の場合
                If TimeWait > 0 Then
                    ' Busy wait until TimeLap reports more than TimeWait seconds since kct; with
                    ' 0.1, a frame is drawn no sooner than 0.1 s after its read began.
                    Do
                        kct2 = Now
                        If TimeLap(kct, kct2) > TimeWait Then Exit Do
                    Loop
                End If

                '時間との軸表示のためのPicImageの設定

                ' The previous step's bitmap is released once the picture box shows the new one.
                Dim oldImage As Image = PictureBox1.Image
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                PictureBox1.Image = PicImage
                If oldImage IsNot Nothing Then oldImage.Dispose()


                '***１ステップデータの作画
                Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
                gr.Clear(Color.White)

                '***変位図
                Call DrawExecute2(gr)
                gr.Dispose()

                '***次のステップに向けて読み取り部がシフトされる。
                If i < ndiv Then
                    '***各節点番号の読み飛ばし
                    sr.ReadLine() : sr.ReadLine() : sr.ReadLine()
                    ' After the displacement rows, the node block (three lines plus two per
                    ' element) and the reaction block (three lines plus one per node) are skipped,
                    ' so the next header search starts close by. This is skipped after the last
                    ' step.
                    For j = 1 To 2 * Nelem
                        sr.ReadLine()
                    Next j
                    '***反力データの読み飛ばし
                    sr.ReadLine() : sr.ReadLine() : sr.ReadLine()
                    For j = 1 To Npoint
                        sr.ReadLine()
                    Next j
                End If

            End If
        Next i
        '***結果ファイルのクローズ
        sr.Close()

        Button2.Enabled = True '中止ボタン可能
        Button2.Visible = True '中止ボタン動作
        MsgBox("アニメーションが終了しました！", MsgBoxStyle.OkOnly, "動作終了")

        ' PicImage now holds the last frame's bitmap; InitDrawExe clears it and draws the
        ' undisplaced view again.
        Call InitDrawExe()

    End Sub

    '***中止
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '終了
        Close()
    End Sub

    '***全要素描画
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Flags every element 1..Nelem and widens KE1..KE2 to the full range, which undoes a zoom
        ' before the redraw.
        Dim j As Integer

        '全要素番号の最大範囲設定
        KE1 = 1
        KE2 = Nelem
        For j = 1 To Nelem
            KdrawElem(j) = 1
        Next j

        '再描画
        Call InitDrawExe()

    End Sub


    '***ビットマップファイルの設定
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Proposes a JPEG name built from Fm through FileName. KfileOK is cleared first and is set
        ' to 1 only by SaveFileDialog1_FileOk, so after a cancel Fx keeps the proposed name and a
        ' message is shown.
        Dim Fb As String = ""
        Call FileName(Fm, Fb)
        Fx = Fb & ".jpg"
        KfileOK = 0 'OKでない状態に設定
        SaveFileDialog1.Filter = "Jpegファイル(*.jpg)|*.jpg"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fx
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True

        'ダイアログを表示する
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then  'ファイル選択が指定された場合
            Fx = SaveFileDialog1.FileName
        Else
            MsgBox("保存ファイル設定が未実施です！", MsgBoxStyle.OkOnly, "ファイル設定エラー")
        End If

    End Sub

    '***ビットマップファイルの実行
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Saves each selected step as a JPEG from an off-screen bitmap the size of the picture
        ' box, reading the file once in step order. Unlike Button1_Click, it does not skip the
        ' node and reaction blocks; the header search in CfileInput1U passes over them.
        Dim Fb, Fxb As String
        Dim Fentry As Integer 'ファイル変更ステップ数カウント用
        Dim nct, ndiv, kh As Integer

        Fb = "" : Fxb = ""
        Dim Pic As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gpic As Graphics = Graphics.FromImage(Pic)

        If Fx = "" Then
            MsgBox("保存ファイルが設定されていません！", MsgBoxStyle.OkOnly, "保存ファイルエラー")
            Exit Sub
        End If

        '---連続ファイル設定のため及び連続したファイルの選択かを判定
        Call FileName(Fx, Fb)
        Fx = Fb & ".jpg"

        '---連続したファイル選択の場合 更新ステップ数を初期化
        Fentry = 0
        '***繰り返し実行
        If KAnal = 0 Then Kmax = Int(TimeMax / DTime + 0.001)
        Button2.Enabled = False '中止ボタン禁止
        Button2.Visible = False '中止ボタン不可視
        Label4.Visible = True  '実行レベル表示

        ' Repaints the form so Label4 appears before the loop ties up the UI thread.
        Call Refresh()


        'PictureBoxの内容を描画（複数の図を同一画面で表示するときに必要)
        gpic.DrawImage(Pic, 0, 0, Pic.Width, Pic.Height)
        Dim sr As New System.IO.StreamReader(Fy)

        If KAnal = 0 Then
            ndiv = Kmax
        Else
            ndiv = NdivCyc
        End If
        '時刻ステップループ
        nct = 0
        For i = 0 To ndiv
            '***配列設定
            If KAnal = 0 Then nct = i Mod Nstep  '時刻歴解析時のみ
            '***ステップ毎判別
            If nct = 0 Or i = ndiv Then
                Kstep = i '参照ステップ
                '節点番号の読み飛ばし
                Call CfileInput1U(sr)

                '*****軸座標系の設定
                Call AxisSet(Tdisp)

                '*** (1)--- 画面表示
                gpic.Clear(Color.White)
                ' Frames are drawn into Pic only; the picture box is not updated inside this loop.
                Call DrawExecute2(gpic)
                ' Fentry counts the frames already saved, so the first frame gets the plain name
                ' and later ones get numbered suffixes. Saving stops as soon as SfileName reports
                ' too many frames, and the file and the stop button are set back as at the end.
                Call SfileName(Fb, Fxb, kh, Fentry)
                If kh < 0 Then
                    Exit For
                Else
                    Fx = Fxb
                    Pic.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg) 'ビットマップファイル出力
                    Fentry = Fentry + 1
                End If
            End If
        Next i
        sr.Close()


        Fx = Fb & ".jpg"
        Label4.Visible = False  '実行レベル不可視
        Button2.Enabled = True '中止ボタン可能
        Button2.Visible = True '中止ボタン動作
        MsgBox("スライドのファイル保存が終了しました！", MsgBoxStyle.OkOnly, "動作終了")
        gpic.Dispose()

    End Sub

    '***標準・全画面切換
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 192, _
                               Me.ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 808, 595)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        '******枠組みの初期設定
        Call DrawAreaSet() '描画エリアの設定
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        Call InitDrawExe()
    End Sub


    '***部分拡大の際のドラッグ領域の作画
    Private Sub DrawFocusRect2()
        Dim XYS As Rectangle
        Dim spnt0, spnt1 As Point

        'Xmouse,Ymouseの値はMouseカーソル位置のピクセル値であり
        '左上が0,0で右と下の座標値が次第に大きくなる。

        If Xmouse(1) <= Xmouse(2) Then
            spnt0.X = Xmouse(1) : spnt1.X = Xmouse(2)
        Else
            spnt0.X = Xmouse(2) : spnt1.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            spnt0.Y = Ymouse(1) : spnt1.Y = Ymouse(2)
        Else
            spnt0.Y = Ymouse(2) : spnt1.Y = Ymouse(1)
        End If

        ' DrawReversibleFrame works in screen coordinates, so the ordered picture-box corners are
        ' converted first.
        spnt0 = PictureBox1.PointToScreen(spnt0)
        spnt1 = PictureBox1.PointToScreen(spnt1)

        '*** ドラッグ中の座標をインターフェイスに渡しておく
        ' ディスプレイのピクセル座標をインターフェイスにセット
        XYS.X = spnt0.X
        XYS.Y = spnt0.Y
        ' ディスプレイのピクセル座標をインターフェイスにセット
        XYS.Width = spnt1.X - spnt0.X
        XYS.Height = spnt1.Y - spnt0.Y

        '--- キャプチャ中のフォームのクライアント領域にドラッグ中のフレームを描画
        '**** ここが要 ****
        'Control 上に描画する場合は DrawReversibleFrame を使用する
        'Graphics 上に描画する場合は DrawReversibleLine を使用する
        ControlPaint.DrawReversibleFrame(XYS, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    '***再描画のための内部初期設定
    Private Sub InitDrawExe()
        'ビットマップファイルを使う場合（画面表示の高速化を図る）
        PictureBox1.Image = PicImage
        ' PicImage is attached first so the drawing below goes into it; callers that replace
        ' PicImage rely on this to show the new bitmap.
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)

        gr.Clear(Color.White)
        Call DrawExecute(gr)
        InitFlag = 1
        gr.Dispose()
        Application.DoEvents()
    End Sub

    '***初期画像の作画
    Private Sub InitialDraw(ByVal gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer)
        ' Draws each flagged element in k1..k2 as a black line between its undisplaced nodes X and
        ' Y, mapped by XYCalc2 with Kaxis.
        Dim k, ke, kp As Integer
        Dim xp, yp As Single
        Dim px(2) As Single
        Dim py(2) As Single
        Dim Pbf As New Pen(Color.Black)

        Pbf.Width = LineWidth

        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For ke = 1 To 2
                    kp = NNelem(k, ke)
                    xp = X(kp)    '変位前の座標
                    yp = Y(kp)    '変位前の座標
                    Call XYCalc2(Kaxis, xp, yp)  '座標計算
                    px(ke) = xp
                    py(ke) = yp
                Next ke
                gr.DrawLine(Pbf, px(1), py(1), px(2), py(2))
            End If
        Next k
        Pbf.Dispose()
    End Sub

    '***再描画
    Private Sub ReDrawExe()
        ' MouseUp calls this while KmouseDrag is still non-zero, so DrawExecute keeps the current
        ' scale and skips the file scan. PicImage is then painted straight onto the control.
        Dim l, w As Integer

        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)

        gr.Clear(Color.White)
        Call DrawExecute(gr)
        gr.Dispose()

        '保存されていたBitmapファイルを表示（描画の必要なし）
        Dim g As Graphics
        g = PictureBox1.CreateGraphics()
        'キャプチャ画面をイメージ型変数に複写
        l = PicImage.Width
        w = PicImage.Height

        g.Clear(Color.White)
        g.DrawImage(PicImage, 0, 0, l, w)
        g.Dispose()
        Application.DoEvents()
    End Sub

    '***画像ファイル名の修正
    Private Sub SfileName(ByVal fb As String, ByRef fxb As String, ByRef kh As Integer, ByVal knum As Integer)
        ' Builds fxb from fb and the frame count knum: 0 gives fb.jpg, 7 gives fb_0007.jpg, 42
        ' gives fb_0042.jpg and 1234 gives fb_1234.jpg. From 10000 on it sets kh = -1, shows a
        ' message, hides Label4 and leaves fxb unchanged.
        Dim st As String

        'khは正常終了で0、画像枚数オーバーで-1とする。

        kh = 0
        If knum = 0 Then
            fxb = fb & ".jpg"
        Else
            If knum < 10 Then
                ' LTrim removes the space Str puts before a positive number.
                st = "_000" & LTrim(Str(knum))
            ElseIf knum < 100 Then
                st = "_00" & LTrim(Str(knum))
            ElseIf knum < 1000 Then
                st = "_0" & LTrim(Str(knum))
            ElseIf knum < 10000 Then
                st = "_" & LTrim(Str(knum))
            Else
                kh = -1
                st = "画像枚数オーバーのため、出力終了！"
                MsgBox(st, MsgBoxStyle.OkOnly, "画像数エラー")
                Label4.Visible = 0
                Exit Sub
            End If
            fxb = fb & st & ".jpg"
        End If

    End Sub

    ''' <summary>
    ''' Writes TimeWait and LineWidth into the text boxes, so later TextInputAll calls read the same
    ''' values back.
    ''' </summary>
    Private Sub TextDispAll()
        'タイトル表示
        TextBox1.Text = Str(TimeWait)
        TextBox2.Text = LTrim(Str(LineWidth))
    End Sub

    Private Sub TextInputAll()
        'タイトル表示
        TimeWait = Val(TextBox1.Text)
        ' Val gives 0 for text that is not a number, so the width then becomes 1; values above 3
        ' are cut to 3, so 5 becomes 3.
        LineWidth = Val(TextBox2.Text)
        If LineWidth < 1 Then LineWidth = 1
        If LineWidth > 3 Then LineWidth = 3

    End Sub

    '時刻計測ルーチン（秒として返す）
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        ' Returns the gap in seconds between the two times of day, adding one day when the
        ' calendar dates differ. Example: 23:59:59.900 to 00:00:00.100 the next day gives 86400.1
        ' - 86399.9 = 0.2.
        Dim time1, time2 As Single  'タイム
        Dim kday As Single   '日数 

        kday = 0
        If date1.Date <> date2.Date Then kday = 86400
        time1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        time1 += 0.001 * date1.Millisecond

        time2 = kday + 3600 * date2.Hour + 60 * date2.Minute
        time2 += date2.Second
        time2 += 0.001 * date2.Millisecond

        TimeLap = time2 - time1
    End Function


    ''ビットマップファイルの作成（マウスボタンを押した時）
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' Only a left press strictly inside the picture box starts a drag; both corners start at
        ' the press point and no frame is drawn yet.
        If e.Button <> MouseButtons.Left Then Exit Sub
        If e.X <= 0 Or e.Y <= 0 Or e.X >= PictureBox1.Width Or e.Y >= PictureBox1.Height Then Exit Sub

        Xmb = e.X
        Ymb = e.Y
        ' Xms and Yms keep the press point, the fixed corner of the frame. A click without a drag
        ' gives a frame of no size.
        Xms = Xmb
        Yms = Ymb
        Xmouse(1) = Xmb
        Ymouse(1) = Ymb
        Xmouse(2) = Xmb
        Ymouse(2) = Ymb
        KmouseDrag = 1  'マウスモードが"1"のときマウスのドラッグによる
        '新しい枠で描画されるべき範囲を設定する。
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' On each left-button move inside the box, the old frame is erased by drawing it again
        ' (only when KmouseDrag is 2). The corners are then set from Xms/Yms and the current
        ' point, ordered so corner 1 is top-left, and the new frame is drawn.
        Dim k As Integer

        If e.Button <> MouseButtons.Left Then Exit Sub
        If e.X = Xmb And e.Y = Ymb Then Exit Sub
        If e.X <= 0 Or e.Y <= 0 Or e.X >= PictureBox1.Width Or e.Y >= PictureBox1.Height Then Exit Sub

        If KmouseDrag > 1 Then
            'FrameはAddEcecの中で描かれている場合はここでの再描画は不要で、kmouse=1のセットだけ
            '初期フレームの描画
            Call DrawFocusRect2()
            KmouseDrag = 1
        End If
        Xmb = e.X
        Ymb = e.Y
        Xmouse(1) = Xms
        Ymouse(1) = Yms
        Xmouse(2) = Xmb
        Ymouse(2) = Ymb
        ' start point の座標よりも小さくならないように調整
        '***四角の図形の大きさもマウスの位置に応じて変更するが、
        '****投影上は、スケール調整に伴い実際と多少異なる場合がある。
        If Xmouse(1) > Xmouse(2) Then
            k = Xmouse(1)
            Xmouse(1) = Xmouse(2)
            Xmouse(2) = k
        End If
        If Ymouse(1) > Ymouse(2) Then
            k = Ymouse(1)
            Ymouse(1) = Ymouse(2)
            Ymouse(2) = k
        End If

        ' Example: a press at (200, 150) with the pointer at (120, 180) gives X 120, Y 150, width
        ' 80 and height 30.
        XYfocus.X = Xmouse(1)
        XYfocus.Y = Ymouse(1)
        XYfocus.Width = Xmouse(2) - Xmouse(1)
        XYfocus.Height = Ymouse(2) - Ymouse(1)
        Call DrawFocusRect2()
        KmouseDrag = 2  ' kmouse=2は前フレームが描かれているとき
    End Sub


    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseUp
        ' Runs on every left release, a plain click included. On yes, MouseCalc2 and ElemSearch
        ' pick the elements inside the box, and the old KE1..KE2 range and flags are restored when
        ' KE1 < 1. A successful zoom gets a new bitmap and a full redraw; any other outcome
        ' redraws at the current scale.
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim k, ke1b, ke2b As Integer
        Dim msgf As Integer
        Dim gr As Graphics = PictureBox1.CreateGraphics()
        Dim kfocus() As Integer
        Dim xa1, xa2, ya1, ya2 As Single

        'キャプチャ中にマウスが動いた時の処理
        '最後に描かれた枠の消去

        msgf = 0
        Call DrawFocusRect(gr)
        xa1 = Xmouse(1) : ya1 = Ymouse(1)
        xa2 = Xmouse(2) : ya2 = Ymouse(2)
        If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
            '拡大してよい場合
            Xmouse(1) = xa1 : Ymouse(1) = ya1
            Xmouse(2) = xa2 : Ymouse(2) = ya2
            Call MouseCalc2() ' XminとXmaxは与えられた座標値の範囲
            ke1b = KE1 : ke2b = KE2
            ' ReDim gives indices 0..Nelem, so saved flags 1..Nelem fit.
            ReDim kfocus(Nelem)
            For k = ke1b To ke2b
                kfocus(k) = KdrawElem(k)
            Next k

            Call ElemSearch(KE1, KE2, X, Y)
            If KE1 < 1 Then
                MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                KE1 = ke1b
                KE2 = ke2b
                For k = ke1b To ke2b
                    KdrawElem(k) = kfocus(k)
                Next k
            Else
                msgf = 1
            End If
        End If

        'msgf = 1の場合、拡大領域の再設定
        If msgf = 0 Then  '拡大を行うことなく終了する場合
            Call ReDrawExe()
        Else
            ' Cleared before InitDrawExe so DrawExecute rebuilds the scale for the new element
            ' range.
            KmouseDrag = 0
            'Bitmap枠の作成
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            Call InitDrawExe() 'InitialDrawだとreDrawされるだけ
        End If

        '------------------------
        ' マウスドラッグ禁止
        KmouseDrag = 0
        ' Graphicsオブジェクトの破棄
        gr.Dispose()
        'InitFLAGは初期化済の目印である。

    End Sub

    '座標計算、軸ラベルの設定
    Private Sub BarsVRPos9_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Xmouse,Ymouseの初期設定
        ReDim Xmouse(2)
        ' Index 0 is not used; elements 1 and 2 hold the drag corners.
        ReDim Ymouse(2)
        '---PictureBox1の大きさを設定
        'init_win()の後に確認する
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 192, _
                               Me.ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 808, 595)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        Label4.Visible = False

        'タイトル表示
        Label1.Text = Title
        If Kaxis > 0 Then '座標軸を描く場合には90度回転がありうるためこの案内が必要
            Label3.Visible = True
        Else
            Label3.Visible = False
        End If

        If KAnal = 0 Then '動解析の場合
            Label5.Text = "時間ステップの待ち時間（秒）"

        Else    '周波数応答解析の場合
            Label5.Text = "角度ステップの待ち時間（秒）"
        End If
        TimeWait = 0.1  '設定待ち時間（客観時間を100分の1秒として見ると、1/30の0.03秒）
        LineWidth = 1   ' 描画線幅（１が最小幅）
        Call TextDispAll()

        '補助データの設定
        If KAnal = 0 Then Kmax = Int(TimeMax / DTime + 0.001)

        '***最大値の設定
        Dim kerr As Integer
        Dim delta As Single
        ' Kmax must be set before this call because CfileInput2U reads up to it. Any exception
        ' while reading, such as a missing file, a missing header or a bad number, shows a message
        ' and closes the form.
        kerr = 0
        Try '結果ファイルに問題があった場合のエラー対応
            Call CfileInput2U(Fy, delta)
        Catch ex As Exception
            kerr = -1
        End Try
        If kerr < 0 Then
            MsgBox("結果ファイルの読み込みでエラーになりました！", MsgBoxStyle.OkOnly, "データエラー")
            Me.Close()
            Exit Sub
        End If
        Call DispRateAnim(DispRatio, delta)

        '***データ倍率
        TextBox3.Text = Str(DispRatio)

        '***書き換え可能な座標値の配列
        ReDim Xnew(Npoint)
        ' Sized after the file check and before the first InitDrawExe, whose DrawExecute reads
        ' them through CfileCheckU.
        ReDim Ynew(Npoint)


        ' Starting at 0 makes the first InitDrawExe build the scale.
        KmouseDrag = 0
        InitFlag = 0

        '******枠組みの初期設定
        Call DrawAreaSet() '描画エリアの設定

        'ビットマップファイルを設定し、
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        '１回目の描画（InitFlag=0)
        Call InitDrawExe()

    End Sub

    '***再配置
    Private Sub BarsVRPos9_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        '最小サイズの指定
        If Me.Width < 808 Then Me.Width = 808
        ' Enforces an 808 x 595 minimum; the picture box then stays 192 x 104 pixels smaller than
        ' the client area.
        If Me.Height < 595 Then Me.Height = 595

        '描画エリアを再設定する
        PictureBox1.Size = New System.Drawing.Size(Me.ClientSize.Width - 192, _
                           Me.ClientSize.Height - 104)

        If Kaxis > 0 Then '座標軸を描く場合には90度回転がありうるためこの案内が必要
            Label3.Visible = True
        Else
            Label3.Visible = False
        End If

        '再描画
        InitFlag = 0
        ' The bitmap follows the resized box, and DrawAreaSet runs before DrawExecute so the
        ' margins match the new size.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)

        '******枠組みの初期設定
        Call DrawAreaSet() '描画エリアの設定
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()
        InitFlag = 1

    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' Runs only when the user confirms the dialog, which is how Button4_Click tells a chosen
        ' file from a cancel.
        KfileOK = 1
    End Sub

    '***変位作画の倍率の更新
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' Val gives 0 for text that is not a number. The drag state is cleared so the following
        ' redraw rebuilds the scale.
        DispRatio = Val(TextBox3.Text)
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        MsgBox("変位作画の倍率を更新しました。", MsgBoxStyle.OkOnly, "変更実施")
        Call InitDrawExe()

    End Sub

End Class
