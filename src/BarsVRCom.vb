''' <summary>
''' Holds the shared state and helper routines of a bar-structure vibration response program.
''' Counts, node and element tables, load and damping data, display scaling and recent-file lists
''' live in public module fields that every routine reads and writes. Dfile2InputU loads the
''' structure, DfileInputU and DfileOutU read and write the vibration data file, and CfileInputU,
''' ResFileScanU and GraphDataIn walk a results file step by step. For display, Elem2DPrep or
''' AxisValueTreat first fixes the model box and orientation (XaxisMin, YaxisMin, Kaxis), DrawScale
''' then sets Cfix and XYscale, XYCalc2 maps model to screen, and MouseCalc and MouseCalc2 map back.
''' KdrawElem, with KE1 and KE2, marks the elements in view, and small text files in DirOpen keep
''' options, the last file names and two recent-file lists between runs.
''' </summary>
Module BarsVRCom
    '計算で使用するパラメータ
    '      mprop     最大材料特性数（＝2）
    Public Mprop As Integer
    Public Nall, Nvar As Integer
    Public NLvib, NPvib, Nbound, Nmat, Nelem As Integer
    Public Norder, Npoint, Nstep, NstepF As Integer
    Public Nspring, Ntype, Ndim, Nforce, Nsurf, Ndamp, NvibTime As Integer
    Public InitCond, InOut, Kvalue, KvalueG, NPgraph As Integer
    Public Kstep, NKmax, NdivCyc As Integer
    ''' <summary>
    ''' TimeNew, and AngleN for KAnal = 1, hold the values from the step header that CfileInputU
    ''' last matched.
    ''' </summary>
    Public AngleN, DTime, EpsCalc, FreqLVib, TimeMax, TimeNew As Single
    Public XaxisMax, XaxisMin, YaxisMax, YaxisMin As Single
    Public Xlower, Xupper, Ylower, Yupper, DispRatio As Single
    Public CoeffK, CoeffM, Cfix, XYscale As Single
    ''' <summary>
    ''' UFileA and UFileB have slots 0 to 6: slot 0 takes the file just opened, and slots 1 to 6
    ''' hold the recent list that UFileAddA and UFileAddB reorder and the UseFile routines save and
    ''' load.
    ''' </summary>
    Public UFileA(6), UFileB(6), CalcRes, Cr, DirOpen, Title As String
    Public Fbars, Fgraph, Fm, Fy, Fy2 As String
    ''' <summary>
    ''' KdataChange above 0 makes DataStoreCheck ask before unsaved data are dropped.
    ''' </summary>
    Public Kaxis, KAnal, Kboundfree, KdataBackup, KdataChange As Integer
    'KfileOK:データファイルを読込んだかのフラグ　0:未、1:済
    Public KE1, KE2, KfileOK, Kfinish, KindDamp As Integer
    ''' <summary>
    ''' KE1 and KE2 bound the element range that DispRateAnim and DispRateSet measure, and
    ''' Elem2DPrep resets them to the whole model.
    ''' </summary>
    Public KindBatch, KindGraph, KindLvib, KindPost, KindSLoad, KindVEqua As Integer
    Public KmouseDchange, KmouseElem, KmousePoint, KnewUFileA, KnewUFileB As Integer
    Public KnumSb, KnumSize, Kscreen, NPrefer() As Integer
    ''' <summary>
    ''' Xmouse and Ymouse hold the two corners of a mouse rectangle in slots 1 and 2. They start in
    ''' pixels, as DrawFocusRect draws them, and become model coordinates once MouseCalc2 converts
    ''' them in place for ElemSearch.
    ''' </summary>
    Public X(), Y(), Xmouse() As Single, Ymouse() As Single
    ''' <summary>
    ''' Deformed node positions, X and Y plus DispRatio times the displacement, filled by AxisSet.
    ''' </summary>
    Public Xnew(), Ynew() As Single
    Public NvarPD() As Integer
    '---------------------------------------------------------------------
    Public Cmatrix(), Pnorm(), Ptang(), RMmatrix(), RouMat() As Single
    ''' <summary>
    ''' Force(i, 1..Ndim) is the point load at node KPforce(i). Vdirect(b, 1..Ndim) is the value
    ''' paired with the flag Jdirect(b, ...) of boundary b. Dfile2InputU fills both.
    ''' </summary>
    Public Force(,), Tdisp(,), Tf(), Vdirect(,), XE(2), YE(2) As Single
    ''' <summary>
    ''' DataMat(m, 1..Mprop) holds the material properties. DataDamp(d, 1..3) holds the three values
    ''' of damper d, and DampErrorCheck requires the third to be positive. Cspring and Fspring hold
    ''' per-direction values for the node pair in KPspring.
    ''' </summary>
    Public Cspring(,), Fspring(,), DataMat(,), DataDamp(,) As Single
    ''' <summary>
    ''' With KAnal = 0, FLvibTime(t, k) is the k-th load value at time mesh t, for rows 0 to
    ''' NvibTime. With KAnal = 1, DataFreq(k, 1..2) is the amplitude and phase of the k-th load, one
    ''' row per positive JLoadVib flag.
    ''' </summary>
    Public DataFreq(,), FLvibTime(,) As Single
    '------------------------------------------------------------------------
    Public LrD(), Nodemb(), Kdispmb(), Nrest(), NumMat() As Integer
    ''' <summary>
    ''' KdrawElem(e) &gt; 0 marks element e as shown. The extent, displacement and picking routines
    ''' skip elements whose flag is 0.
    ''' </summary>
    Public KdrawElem(), KEsurf(), KindElem(), KPforce(), KPspring(,), KPvib() As Integer
    ''' <summary>
    ''' KPgraph has a fixed upper bound of 20, so GraphDataIn, which reads KPgraph(1..NPgraph),
    ''' needs NPgraph of at most 20. NodeMatR and KdispMatR map each matrix variable 1..Norder to a
    ''' node and a direction.
    ''' </summary>
    Public Jdirect(,), JLoadVib(,), KPdamp(,), KPgraph(20), NodeMatR(), KdispMatR() As Integer
    Public KPsurf(,) As Integer
    ''' <summary>
    ''' NNelem(e, 1) and NNelem(e, 2) are the two end nodes of element e; every element routine here
    ''' assumes exactly two nodes per element.
    ''' </summary>
    Public NNelem(,) As Integer
    '
    Public Timst As DateTime
    ''' <summary>
    ''' 2π and π, kept as Single.
    ''' </summary>
    Public Const Dpai As Single = 6.283185
    Public Const Pai As Single = 3.141593
    '
    Public Sub AccDataCheck(ByRef kh As Integer)
        Dim i, ia, ib, j, icheck As Integer
        'KAnal
        '  0:時間領域解析
        '  1:周波数領域解析
        kh = 0
        If KAnal = 1 Then
            kh = 2
            For i = 1 To Nelem
                icheck = 0
                For ia = 1 To 2
                    ib = NNelem(i, ia)
                    For j = 1 To NPvib
                        If ib = KPvib(j) Then
                            icheck = 1
                            ' This leaves only the j loop; icheck stays 1 while the other end is
                            ' looked at.
                            Exit For
                        End If
                    Next j
                Next ia
                If icheck = 0 Then
                    kh = 0
                    Exit Sub
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Replaces ratio, a length divided by the structure size, with a display magnification that
    ''' shows that length at about 5% of the size. A ratio of zero gives the magnification 1.
    ''' </summary>
    Public Sub AdjustRatio(ByRef ratio As Single)
        Dim itemp As Integer
        Dim ztemp, zz As Single
        ' zz is the factor that would bring the length to 5% of the size; for example, ratio 0.01
        ' gives 5.
        zz = 0.05! / ratio
        ' A length already above 5% of the size, or a length of zero, is shown at scale 1.
        If zz < 1.0# Or ratio = 0 Then
            ratio = 1.0#
            Exit Sub
        ElseIf zz < 10.0# Then
            ztemp = zz * 10.0!
            ratio = Int(ztemp) / 10.0#
            Exit Sub
        End If
        ' From 10 upward, zz is divided by 10 until it is below 10, with itemp counting the
        ' divisions, and two significant digits are kept, truncated. Ratio 0.004 gives zz 12.5,
        ' itemp 1 and a result of 12. Ratio 0.00004 gives zz 1250, itemp 3, Int(12.5) = 12 and 12
        ' × 100 = 1200.
        ztemp = zz
        itemp = 0
        Do
            ztemp = ztemp / 10.0!
            itemp = itemp + 1
        Loop Until ztemp < 10.0#
        ztemp = Int(ztemp * 10.0!)
        If itemp < 2 Then
            ratio = ztemp
        Else
            ratio = ztemp * 10.0# ^ (itemp - 1)
        End If
    End Sub
    ''' <summary>
    ''' Finds the bounding box of the end nodes, taken from xd and yd, of the shown elements k1..k2.
    ''' It sets icheck to 1 when the box is taller than ratio times its width or has zero width,
    ''' else to 0. Callers pass Kaxis as icheck, and Kaxis = 1 makes DrawScale, XYCalc2 and
    ''' MouseCalc lay the model's Y axis along the screen's X axis. Example: width 10 and height 15
    ''' with ratio 1.2 give 1.5 &gt; 1.2, so 1. If no element is shown, the bounds keep the values
    ''' passed in.
    ''' </summary>
    Public Sub AxisCheck(ByRef icheck As Integer, ByVal k1 As Integer,
                         ByVal k2 As Integer, ByVal ratio As Single,
                         ByRef xmin As Single, ByRef xmax As Single,
                         ByRef ymin As Single, ByRef ymax As Single,
                         ByRef xd() As Single, ByRef yd() As Single)
        Dim ie, ka, ibuf As Integer
        Dim ib As Integer = 0
        Dim za, zc, zd As Single
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For ka = 1 To 2
                    ibuf = NNelem(ie, ka)
                    ' The first node seen seeds all four bounds; after that each coordinate can
                    ' only widen them.
                    If ib = 0 Then
                        ib = 1
                        xmin = xd(ibuf)
                        xmax = xmin
                        ymin = yd(ibuf)
                        ymax = ymin
                    Else
                        If xd(ibuf) < xmin Then
                            xmin = xd(ibuf)
                        ElseIf xd(ibuf) > xmax Then
                            xmax = xd(ibuf)
                        End If
                        If yd(ibuf) < ymin Then
                            ymin = yd(ibuf)
                        ElseIf yd(ibuf) > ymax Then
                            ymax = yd(ibuf)
                        End If
                    End If
                Next ka
            End If
        Next ie
        za = xmax - xmin
        zc = ymax - ymin
        If za <> 0.0# Then
            zd = zc / za
            If zd > ratio Then
                icheck = 1
            Else
                icheck = 0
            End If
        Else
            icheck = 1
        End If
    End Sub
    ''' <summary>
    ''' Gives the same bounding box as AxisCheck, over xdb and ydb, without the orientation test. k2
    ''' is not changed, and the bounds keep the values passed in if no element in k1..k2 is shown.
    ''' </summary>
    Public Sub AxisCheckS(ByVal k1 As Integer, ByRef k2 As Integer,
                          ByRef xmin As Single, ByRef xmax As Single,
                          ByRef ymin As Single, ByRef ymax As Single,
                          ByRef xdb() As Single, ByRef ydb() As Single)
        Dim ie, ka, ibuf As Integer
        Dim ib As Integer = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For ka = 1 To 2
                    ibuf = NNelem(ie, ka)
                    If ib = 0 Then
                        ib = 1
                        xmin = xdb(ibuf)
                        xmax = xmin
                        ymin = ydb(ibuf)
                        ymax = ymin
                    Else
                        If xdb(ibuf) < xmin Then
                            xmin = xdb(ibuf)
                        ElseIf xdb(ibuf) > xmax Then
                            xmax = xdb(ibuf)
                        End If
                        If ydb(ibuf) < ymin Then
                            ymin = ydb(ibuf)
                        ElseIf ydb(ibuf) > ymax Then
                            ymax = ydb(ibuf)
                        End If
                    End If
                Next ka
            End If
        Next ie
    End Sub
    ''' <summary>
    ''' Builds deformed positions: node i moves by DispRatio times columns 1 and 2 of its tdb row.
    ''' So tdb needs rows 1..Npoint, and Xnew and Ynew must reach index Npoint.
    ''' </summary>
    Public Sub AxisSet(ByRef tdb(,) As Single)
        Dim i As Integer

        For i = 1 To Npoint
            Xnew(i) = X(i) + DispRatio * tdb(i, 1)
            Ynew(i) = Y(i) + DispRatio * tdb(i, 2)
        Next
    End Sub
    ''' <summary>
    ''' Shows every element and sets Kaxis, XaxisMin and YaxisMin from the whole model. It then
    ''' copies X and Y into xbuf and ybuf, rounded on a grid tied to 0.00002 of the larger extent.
    ''' Example: an extent of 100 gives zb 0.002, RoundPrep gives kind 1 and nb 3, and each
    ''' coordinate is rounded to three decimals.
    ''' </summary>
    Public Sub AxisValueTreat(ByRef xbuf() As Single, ByRef ybuf() As Single)
        Dim xlen, ylen, xmax, ymax, zb, ratio As Single
        Dim i, itemp, nb As Integer
        ' Reallocating discards any earlier selection.
        KdrawElem = New Integer(Nelem) {}
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i
        ratio = 1.2
        Kaxis = 0
        AxisCheck(Kaxis, 1, Nelem, ratio, XaxisMin, xmax, YaxisMin, ymax, X, Y)
        xlen = xmax - XaxisMin
        ylen = ymax - YaxisMin
        If ylen > xlen Then xlen = ylen
        zb = xlen * 0.00002
        RoundPrep(itemp, nb, zb)
        For i = 1 To Npoint
            xbuf(i) = X(i)
            ybuf(i) = Y(i)
        Next i
        For i = 1 To Npoint
            ' Zero coordinates are already exact and skip the rounding.
            If xbuf(i) <> 0.0# Then RoundTreat(itemp, nb, xbuf(i))
            If ybuf(i) <> 0.0# Then RoundTreat(itemp, nb, ybuf(i))
        Next i
    End Sub
    ''' <summary>
    ''' Reads a results file in one of two modes. With kstepx &lt; 0 it finds the parameter header
    ''' and reads the analysis parameters for the current KAnal, each from field 1 of its own line.
    ''' Otherwise it scans the step headers of the current analysis kind until the step number in
    ''' field 1 equals kstepx. kh becomes 1 on success, and the file is read from its start on every
    ''' call.
    ''' </summary>
    Public Sub CfileInputU(ByVal fxx As String, ByRef kh As Integer, ByVal kstepx As Integer)
        'kstepx: <0の場合、ヘッダー読込後処理
        Dim kstep As Integer
        Dim strDatas() As String
        Dim inputfile As System.IO.StreamReader '入力ファイルのオブジェクト変数
        kh = 0
        inputfile = New System.IO.StreamReader(fxx)
        If kstepx < 0 Then
            'KAnal = 0:時間領域問題
            ' Without the parameter header the end of the file is reached and kh stays 0.
            Dim rd As String
            Do
                rd = inputfile.ReadLine()
                If rd Is Nothing Then inputfile.Close() : Exit Sub
            Loop Until rd = "＜パラメーター条件＞"
            kh = 1
            ' Four lines for the time domain and three for the periodic case, in this fixed order.
            If KAnal = 0 Then
                'TimeMax:最大時刻, DTime:時間間隔, NstepF:周期内等分割数, Nstep:荷重評価時間点数
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                TimeMax = CType(strDatas(1), Single)
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                DTime = CType(strDatas(1), Single)
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                NstepF = CType(strDatas(1), Integer)
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                Nstep = CType(strDatas(1), Integer)
            Else
                'KAnal = 1:周期問題
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                NKmax = CType(strDatas(1), Integer)
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                NdivCyc = CType(strDatas(1), Integer)
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                EpsCalc = CType(strDatas(1), Single)
            End If
        Else
            If KAnal = 0 Then
                'KAnal = 0:時間領域問題
                Do
                    strDatas = inputfile.ReadLine().Split(New Char() {","c})
                    If strDatas(0) = "＜時間メッシュ番号、時間＞" Then
                        kstep = CType(strDatas(1), Integer)
                        TimeNew = CType(strDatas(2), Single)
                        If kstep = kstepx Then Exit Do
                    End If
                Loop
                kh = 1
            Else
                'KAnal = 1:周波数領域問題
                Do
                    strDatas = inputfile.ReadLine().Split(New Char() {","c})
                    If strDatas(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                        kstep = CType(strDatas(1), Integer)
                        AngleN = CType(strDatas(2), Single)
                        TimeNew = CType(strDatas(3), Single)
                        If kstep = kstepx Then Exit Do
                    End If
                Loop
                kh = 1
            End If
        End If
        inputfile.Close()
    End Sub
    '
    Public Sub DampErrorCheck(ByRef kh As Integer)
        Dim ik1, kd1 As Integer
        Dim ikp As Integer
        Dim z1 As Single
        '      kh=0  正常
        '      kh=1  節点番号がある時の誤り
        '      kh=2  減衰係数の誤り
        kh = 0
        For kd1 = 1 To Ndamp
            For ik1 = 1 To 2
                ikp = KPdamp(kd1, ik1)
                If ik1 = 1 Or ikp > 0 Then
                    If ikp <= 0 Or ikp > Npoint Then
                        kh = 1
                        Exit Sub
                    End If
                End If
            Next ik1
            z1 = DataDamp(kd1, 3)
            If z1 <= 0.0# Then
                kh = 2
                Exit For
            End If
        Next kd1
    End Sub
    '
    Public Sub DataStoreCheck(ByRef ix As Integer)
        '     ix: yes=6  no=7
        'ファイル変更時の警告
        Dim msg1 As String
        ' ix stays 0 when nothing has changed. Otherwise it holds the Yes/No answer (vbYes 6, vbNo
        ' 7), and Yes clears KdataChange so the question is not asked again until the data change
        ' once more.
        ix = 0
        If KdataChange > 0 Then
            msg1 = Fm & "ファイルが変更されていますが、保存なしでよいですか？"
            ix = MsgBox(msg1, vbYesNo, "データ変更の警告")
            If ix = vbYes Then KdataChange = 0
        End If
    End Sub
    '
    Public Sub Dfile2InputU(ByVal fxx As String)
        Dim ielem, ipvib, incc, idmb, irs, iki As Integer
        Dim ipoint, imat As Integer
        Dim strDatas() As String
        Dim inputfile As System.IO.StreamReader '入力ファイルのオブジェクト変数
        Dim problemName As String
        inputfile = New System.IO.StreamReader(fxx)

        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        problemName = strDatas(0)
        If problemName <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", , "データエラー")
            inputfile.Close()
            Exit Sub
        End If
        problemName = strDatas(1)
        If problemName <> "Bars2D" Then
            MsgBox("データファイルが違います！", , "データエラー")
            inputfile.Close()
            Exit Sub
        End If
        Title = inputfile.ReadLine()
        ' The counts come from field 1, in this fixed order, which the file must follow.
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Ntype = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Npoint = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nelem = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nbound = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nmat = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nforce = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nsurf = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nspring = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Ndim = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Mprop = CType(strDatas(1), Integer)
        '
        KindElem = New Integer(Nelem) {}
        NNelem = New Integer(Nelem, 2) {}
        NumMat = New Integer(Nelem) {}
        X = New Single(Npoint) {}
        Y = New Single(Npoint) {}
        Nrest = New Integer(Nbound) {}
        Jdirect = New Integer(Nbound, 3) {}
        Vdirect = New Single(Nbound, 3) {}
        DataMat = New Single(Nmat, 7) {}
        KPforce = New Integer(Nforce) {}
        Force = New Single(Nforce, 3) {}
        KEsurf = New Integer(Nsurf) {}
        Pnorm = New Single(Nsurf) {}
        Ptang = New Single(Nsurf) {}
        KPspring = New Integer(Nspring, 2) {}
        Cspring = New Single(Nspring, 2) {}
        Fspring = New Single(Nspring, 2) {}
        '
        '要素
        inputfile.ReadLine()
        ' For Ntype below 3, rows are number, material, node 1, node 2, and KindElem stays 0, so
        ' NvarPDSet later gives every node two unknowns. From Ntype 3 on, a kind field comes
        ' before the material.
        If Ntype < 3 Then
            For ielem = 1 To Nelem
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                NumMat(ielem) = CType(strDatas(1), Integer)
                For ipvib = 1 To 2
                    NNelem(ielem, ipvib) = CType(strDatas(ipvib + 1), Integer)
                Next ipvib
            Next ielem
        Else
            For ielem = 1 To Nelem
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                KindElem(ielem) = CType(strDatas(1), Integer)
                NumMat(ielem) = CType(strDatas(2), Integer)
                For ipvib = 1 To 2
                    NNelem(ielem, ipvib) = CType(strDatas(ipvib + 2), Integer)
                Next ipvib
            Next ielem
        End If
        '節点座標データ
        inputfile.ReadLine()
        For ipoint = 1 To Npoint
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            X(ipoint) = CType(strDatas(1), Single)
            Y(ipoint) = CType(strDatas(2), Single)
        Next ipoint
        '境界条件
        If Len(inputfile.ReadLine()) < 10 Then
            For idmb = 1 To Nbound
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                Nrest(idmb) = CType(strDatas(3), Integer)
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                For incc = 1 To Ndim
                    irs = 4 * (incc - 1)
                    Jdirect(idmb, incc) = CType(strDatas(irs + 1), Integer)
                    Vdirect(idmb, incc) = CType(strDatas(irs + 3), Single)
                Next incc
            Next idmb
        Else
            For idmb = 1 To Nbound
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                Nrest(idmb) = CType(strDatas(1), Integer)
                For incc = 1 To Ndim
                    irs = 2 * incc
                    Jdirect(idmb, incc) = CType(strDatas(irs), Integer)
                    Vdirect(idmb, incc) = CType(strDatas(irs + 1), Single)
                Next incc
            Next idmb
        End If
        '材料データ
        inputfile.ReadLine()
        For imat = 1 To Nmat
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            ' Mprop properties per material, from field 1 on.
            For incc = 1 To Mprop
                DataMat(imat, incc) = CType(strDatas(incc), Single)
            Next
        Next imat
        '集中荷重データ
        If Nforce > 0 Then
            inputfile.ReadLine()
            For ipvib = 1 To Nforce
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                KPforce(ipvib) = CType(strDatas(1), Integer)
                For incc = 1 To Ndim
                    Force(ipvib, incc) = CType(strDatas(incc + 1), Single)
                Next
            Next ipvib
        End If
        '分布荷重データ
        If Nsurf > 0 Then
            inputfile.ReadLine()
            For ipvib = 1 To Nsurf
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                KEsurf(ipvib) = CType(strDatas(1), Integer)
                Pnorm(ipvib) = CType(strDatas(2), Single)
                Ptang(ipvib) = CType(strDatas(3), Single)
            Next ipvib
        End If
        '節点間バネデ－タ
        If Nspring > 0 Then
            inputfile.ReadLine()
            For ipvib = 1 To Nspring
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                For incc = 1 To 2
                    KPspring(ipvib, incc) = CType(strDatas(incc), Integer)
                Next incc
                ' After the two node numbers in fields 1 and 2, each direction k takes Cspring
                ' then Fspring at fields 2k+1 and 2k+2, that is 3 and 4, then 5 and 6.
                For incc = 1 To 2
                    iki = 2 * incc
                    Cspring(ipvib, incc) = CType(strDatas(iki + 1), Single)
                    Fspring(ipvib, incc) = CType(strDatas(iki + 2), Single)
                Next incc
            Next ipvib
        End If
        inputfile.Close()
    End Sub
    '
    Public Sub DfileInputU(ByVal fxx As String)
        Dim ns, ia, incc, i, imat As Integer
        Dim strDatas() As String
        Dim inputfile As System.IO.StreamReader '入力ファイルのオブジェクト変数
        Dim problemName As String
        inputfile = New System.IO.StreamReader(fxx)

        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        problemName = strDatas(0)
        If problemName <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", , "データエラー")
            inputfile.Close()
            Exit Sub
        End If
        problemName = strDatas(1)
        If problemName <> "BarsVibRes" Then
            MsgBox("データファイルが違います！", , "データエラー")
            inputfile.Close()
            Exit Sub
        End If
        '構造データファイル名
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Fbars = strDatas(1)
        'Bars2D条件
        Title = inputfile.ReadLine()
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Ntype = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Npoint = CType(strDatas(1), Integer)
        '
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        KindVEqua = CType(strDatas(1), Integer)
        ' KindVEqua = 0 has no damping lines in the file, so the damping kind and damper count are
        ' set to 0 instead of read.
        If KindVEqua = 0 Then
            KindDamp = 0 : Ndamp = 0
        Else
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            KindDamp = CType(strDatas(1), Integer)
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            Ndamp = CType(strDatas(1), Integer)
        End If
        '
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        KAnal = CType(strDatas(1), Integer)
        '
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Kboundfree = CType(strDatas(1), Integer)
        '
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Norder = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        Nmat = CType(strDatas(1), Integer)
        '
        RouMat = New Single(Nmat) {}
        NodeMatR = New Integer(Norder) {}
        KdispMatR = New Integer(Norder) {}
        'ダンパーデータ
        If Ndamp > 0 Then
            KPdamp = New Integer(Ndamp, 2) {}
            DataDamp = New Single(Ndamp, 3) {}
            inputfile.ReadLine()
            For ns = 1 To Ndamp
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                KPdamp(ns, 1) = CType(strDatas(1), Integer)
                KPdamp(ns, 2) = CType(strDatas(2), Integer)
                For ia = 1 To 3
                    DataDamp(ns, ia) = CType(strDatas(ia + 2), Single)
                Next ia
            Next ns
        End If
        '材料の密度
        inputfile.ReadLine()
        For imat = 1 To Nmat
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            RouMat(imat) = CType(strDatas(1), Single)
        Next imat
        'M行列（質量マトリックス）
        inputfile.ReadLine()
        For incc = 1 To Norder
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            NodeMatR(incc) = CType(strDatas(1), Integer)
            KdispMatR(incc) = CType(strDatas(2), Integer)
        Next incc
        RMmatrix = New Single(Norder) {}
        inputfile.ReadLine()
        For incc = 1 To Norder
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            RMmatrix(incc) = CType(strDatas(1), Single)
        Next incc
        ' Damping data follow only with KindVEqua > 0. KindDamp 0 gives two coefficients on their
        ' own lines, and KindDamp 1 gives a header and one value per matrix row; any other
        ' KindDamp reads nothing.
        If KindVEqua > 0 Then
            Select Case KindDamp
                Case 0
                    strDatas = inputfile.ReadLine().Split(New Char() {","c})
                    CoeffM = CType(strDatas(1), Single)
                    strDatas = inputfile.ReadLine().Split(New Char() {","c})
                    CoeffK = CType(strDatas(1), Single)
                Case 1
                    Cmatrix = New Single(Norder) {}
                    inputfile.ReadLine()
                    For incc = 1 To Norder
                        strDatas = inputfile.ReadLine().Split(New Char() {","c})
                        Cmatrix(incc) = CType(strDatas(1), Single)
                    Next incc
            End Select
        End If
        ' Ndim counts the load directions per node: X and Y for Ntype 1, with θ added otherwise.
        ' It sets how many flags each vibration node row holds.
        If Ntype = 1 Then
            Ndim = 2
        Else
            Ndim = 3
        End If
        '
        inputfile.ReadLine()
        inputfile.ReadLine()
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        NPvib = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        NLvib = CType(strDatas(1), Integer)
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        ' The third count line holds the time mesh count for KAnal = 0 or the load frequency for
        ' KAnal = 1, and the table allocated here follows that choice.
        If KAnal = 0 Then
            NvibTime = CType(strDatas(1), Integer)
            FLvibTime = New Single(NvibTime, NLvib) {}
        Else
            FreqLVib = CType(strDatas(1), Single)
            DataFreq = New Single(NLvib, 2) {}
        End If
        strDatas = inputfile.ReadLine().Split(New Char() {","c})
        KindLvib = CType(strDatas(1), Integer)
        KPvib = New Integer(NPvib) {}
        JLoadVib = New Integer(NPvib, 3) {}
        inputfile.ReadLine()
        For i = 1 To NPvib
            strDatas = inputfile.ReadLine().Split(New Char() {","c})
            KPvib(i) = CType(strDatas(1), Integer)
            For incc = 1 To Ndim
                JLoadVib(i, incc) = CType(strDatas(incc + 1), Integer)
            Next incc
        Next i
        ' Time rows run from 0 to NvibTime, so there are NvibTime + 1 of them, each with NLvib
        ' values from field 1. The periodic case reads NLvib rows of amplitude and phase from
        ' fields 1 and 2, after a label in field 0.
        If KAnal = 0 Then
            inputfile.ReadLine()
            For i = 0 To NvibTime
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                For incc = 1 To NLvib
                    FLvibTime(i, incc) = CType(strDatas(incc), Single)
                Next incc
            Next i
        Else
            inputfile.ReadLine()
            For i = 1 To NLvib
                strDatas = inputfile.ReadLine().Split(New Char() {","c})
                DataFreq(i, 1) = CType(strDatas(1), Single)
                DataFreq(i, 2) = CType(strDatas(2), Single)
            Next i
        End If
        inputfile.Close()
    End Sub
    ''' <summary>
    ''' Writes the vibration data file that DfileInputU reads back, as label-and-value lines and
    ''' comma-separated tables, then reports the save in a message box. Numbers pass through Str,
    ''' which puts a leading space before non-negative values and always uses a period as the
    ''' decimal mark. The branches on KindVEqua, KindDamp and KAnal must stay in step with the
    ''' reader.
    ''' </summary>
    Public Sub DfileOutU(ByVal fxx As String)
        'データファイル出力_UTF-8
        Dim msg1, msg2, stra As String
        Dim ns, ia, incc, jj, mcc As Integer
        Dim i, j, nd, imat As Integer
        Dim outputfile As System.IO.StreamWriter '出力ファイルのオブジェクト変数
        stra = ""
        outputfile = New System.IO.StreamWriter(fxx)
        msg1 = "プログラム名,BarsVibRes"
        outputfile.WriteLine(msg1)
        '構造データファイル
        msg1 = "［Bars2D構造ﾌｧｲﾙ］," & Fbars
        outputfile.WriteLine(msg1)
        'Bars2D条件
        outputfile.WriteLine(Title)
        msg1 = "問題のタイプ," & Str(Ntype)
        outputfile.WriteLine(msg1)
        msg1 = "節点数," & Str(Npoint)
        outputfile.WriteLine(msg1)
        '
        msg1 = "方程式種類(0:MK型、1:MCK型)," & Str(KindVEqua)
        outputfile.WriteLine(msg1)
        ' Writing with KindVEqua = 0 also clears KindDamp and Ndamp in memory, so the damper
        ' section below is skipped.
        If KindVEqua = 0 Then
            KindDamp = 0 : Ndamp = 0
        Else
            msg1 = "減衰設定区分(0:比例減衰、1:個別設定)," & Str(KindDamp)
            outputfile.WriteLine(msg1)
            msg1 = "ダンパー数," & Str(Ndamp)
            outputfile.WriteLine(msg1)
        End If
        '
        msg1 = "解析の種類（0:一般応答、1:周波数応答）"
        msg1 = msg1 & "," & Str(KAnal)
        outputfile.WriteLine(msg1)
        '
        msg1 = "境界拘束の解除（0:なし、1:有り）"
        msg1 = msg1 & "," & Str(Kboundfree)
        outputfile.WriteLine(msg1)
        '
        msg1 = "行列の次数," & Str(Norder)
        outputfile.WriteLine(msg1)
        msg1 = "材料データ数," & Str(Nmat)
        outputfile.WriteLine(msg1)
        'ダンパーデータ
        If Ndamp > 0 Then
            msg1 = "＜ダンパーデータ＞No.、節点番号1、節点番号2、外部点X、Y、減衰係数"
            outputfile.WriteLine(msg1)
            For ns = 1 To Ndamp
                msg1 = Str(ns) & ",  " & Str(KPdamp(ns, 1)) & ",  " & Str(KPdamp(ns, 2))
                For ia = 1 To 3
                    msg1 = msg1 & ",  " & Str(DataDamp(ns, ia))
                Next ia
                outputfile.WriteLine(msg1)
            Next ns
        End If
        '材料の密度
        outputfile.WriteLine("＜材料の密度＞材料番号、密度")
        For imat = 1 To Nmat
            msg1 = Str(imat) & ",  " & Str(RouMat(imat))
            outputfile.WriteLine(msg1)
        Next imat
        'M行列（質量マトリックス）
        msg1 = "＜行列の変数番号対応＞変数番号、節点番号、変位方向"
        outputfile.WriteLine(msg1)
        For incc = 1 To Norder
            msg1 = Str(incc) & ",  " & Str(NodeMatR(incc))
            msg1 = msg1 & ",  " & Str(KdispMatR(incc))
            outputfile.WriteLine(msg1)
        Next incc
        outputfile.WriteLine("＜Ｍ行列（質量マトリックス）＞行番号、対角要素")
        For incc = 1 To Norder
            msg1 = Str(incc) & ",  "
            msg1 = msg1 & Str(RMmatrix(incc))
            outputfile.WriteLine(msg1)
        Next incc
        ' The damping block is written only for KindVEqua = 1, while DfileInputU reads it for any
        ' value above 0.
        If KindVEqua = 1 Then
            Select Case KindDamp
                Case 0 'KindDamp=0:比例減衰
                    msg1 = "質量比例の減衰係数," & Str(CoeffM)
                    outputfile.WriteLine(msg1)
                    msg1 = "剛性比例の減衰係数," & Str(CoeffK)
                    outputfile.WriteLine(msg1)
                Case 1 'KindDamp=1:任意設定
                    outputfile.WriteLine("＜Ｃ行列（減衰マトリックス）＞行番号、各要素")
                    For incc = 1 To Norder
                        msg1 = Str(incc) & ",  "
                        msg1 = msg1 & Str(Cmatrix(incc))
                        outputfile.WriteLine(msg1)
                    Next incc
            End Select
        End If
        msg2 = "-------------------------------------------------------"
        outputfile.WriteLine(msg2)
        outputfile.WriteLine("＜振動外力データ＞")
        msg1 = "振動外力の節点数," & Str(NPvib)
        outputfile.WriteLine(msg1)
        msg1 = "振動外力の荷重個数," & Str(NLvib)
        outputfile.WriteLine(msg1)
        If KAnal = 0 Then
            msg1 = "振動外力の時間メッシュ数," & Str(NvibTime)
            outputfile.WriteLine(msg1)
        Else
            msg1 = "振動外力の周波数," & Str(FreqLVib)
            outputfile.WriteLine(msg1)
        End If
        '
        msg1 = "振動外力の種類（0:力、1:加速度）," & Str(KindLvib)
        outputfile.WriteLine(msg1)
        '
        msg1 = "No.、節点番号、X方向有無、Y方向有無"
        If Ntype > 1 Then msg1 = msg1 & "、θ方向有無"
        '
        If Ntype = 1 Then
            Ndim = 2
        Else
            Ndim = 3
        End If
        outputfile.WriteLine(msg1)
        For i = 1 To NPvib
            msg1 = Str(i) & ",  " & Str(KPvib(i))
            For incc = 1 To Ndim
                msg1 = msg1 & ",   " & Str(JLoadVib(i, incc))
            Next incc
            outputfile.WriteLine(msg1)
        Next i
        ' For KAnal = 0 the title row names one column per positive JLoadVib flag, as u, v or θ
        ' plus the node number; node 3 loaded in X and Y, for example, gives u3 and v3. The rows
        ' then run from time 0 to NvibTime.
        If KAnal = 0 Then
            msg1 = "時間No."
            For j = 1 To NPvib
                nd = KPvib(j)
                For incc = 1 To Ndim
                    mcc = JLoadVib(j, incc)
                    If mcc > 0 Then
                        Select Case incc
                            Case 1
                                stra = "u"
                            Case 2
                                stra = "v"
                            Case 3
                                stra = "θ"
                        End Select
                        stra = stra & LTrim(Str(nd))
                        msg1 = msg1 & "、" & stra
                    End If
                Next incc
            Next j
            outputfile.WriteLine(msg1)
            For i = 0 To NvibTime
                msg1 = Str(i)
                For incc = 1 To NLvib
                    msg1 = msg1 & ",  " & Str(FLvibTime(i, incc))
                Next incc
                outputfile.WriteLine(msg1)
            Next i
        Else
            'KAnal = 1:周波数応答計算
            msg1 = "変位方向、振幅、位相差"
            outputfile.WriteLine(msg1)
            ' incc counts only positive flags, so DataFreq row k belongs to the k-th loaded
            ' direction in node order, and one row is written per such flag. DfileInputU reads
            ' NLvib rows back, so NLvib must equal that count for the file to reload.
            incc = 0 'DataFreq用カウンター
            For j = 1 To NPvib
                nd = KPvib(j)
                For jj = 1 To Ndim
                    mcc = JLoadVib(j, jj)
                    If mcc > 0 Then
                        incc = incc + 1
                        Select Case jj
                            Case 1
                                stra = "u"
                            Case 2
                                stra = "v"
                            Case 3
                                stra = "θ"
                        End Select
                        msg1 = stra & LTrim(Str(nd)) & ",  " & Str(DataFreq(incc, 1))
                        msg1 = msg1 & ",  " & Str(DataFreq(incc, 2))
                        outputfile.WriteLine(msg1)
                    End If
                Next jj
            Next j
        End If
        outputfile.Close()
        msg1 = "データをファイルへ保存しました。"
        MsgBox(msg1, , "ファイル保存完了")
    End Sub
    ''' <summary>
    ''' Returns the largest absolute X or Y displacement (tdb columns 1 and 2) at the end nodes of
    ''' the shown elements k1..k2. Column 3 is not looked at, and 0 is returned when no element is
    ''' shown.
    ''' </summary>
    Public Function DispMax(ByVal k1 As Integer, ByRef k2 As Integer, ByRef tdb(,) As Single) As Single
        Dim ie, ia, icc, ibuf As Integer
        Dim zb, zmx As Single
        zmx = 0.0#
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For ia = 1 To 2
                    ibuf = NNelem(ie, ia)
                    For icc = 1 To 2
                        zb = Math.Abs(tdb(ibuf, icc))
                        If zb > zmx Then zmx = zb
                    Next icc
                Next ia
            End If
        Next ie
        DispMax = zmx
    End Function
    ''' <summary>
    ''' Scales the given length rlen2 against the larger extent of the shown undeformed model, and
    ''' AdjustRatio then turns that fraction into a display factor.
    ''' </summary>
    Public Sub DispRateAnim(ByRef ratio As Single, ByVal rlen2 As Single)
        'アニメーションの際の表示比率
        Dim xlen, ylen, xmax, ymax, xmin, ymin As Single
        AxisCheckS(KE1, KE2, xmin, xmax, ymin, ymax, X, Y)
        xlen = xmax - xmin
        ylen = ymax - ymin
        If ylen > xlen Then xlen = ylen
        ratio = rlen2 / xlen
        AdjustRatio(ratio)
    End Sub
    ''' <summary>
    ''' Sets the displacement magnification so the largest displacement shows at about 5% of the
    ''' model size. Example: extent 10 and largest displacement 0.004 give 0.0004, and AdjustRatio
    ''' turns that into 120, so 0.004 is drawn as 0.48.
    ''' </summary>
    Public Sub DispRateSet(ByRef ratio As Single, ByVal tfdb(,) As Single)
        Dim xlen, ylen, dmax, xmin, ymin, xmax, ymax As Single
        AxisCheckS(KE1, KE2, xmin, xmax, ymin, ymax, X, Y)
        xlen = xmax - xmin
        ylen = ymax - ymin
        If ylen > xlen Then xlen = ylen
        dmax = DispMax(KE1, KE2, tfdb)
        ratio = dmax / xlen
        AdjustRatio(ratio)
    End Sub
    ''' <summary>
    ''' Draws the rubber-band rectangle from the two corners in Xmouse and Ymouse. The corners are
    ''' ordered first, so any drag direction gives a non-negative width and height. CInt rounds them
    ''' to whole pixels, so they must still be in screen units.
    ''' </summary>
    Public Sub DrawFocusRect(ByRef gr As System.Drawing.Graphics)
        Dim c, d As Point
        Dim r As Rectangle
        If Xmouse(1) <= Xmouse(2) Then
            c.X = CInt(Xmouse(1))
            d.X = CInt(Xmouse(2))
        Else
            c.X = CInt(Xmouse(2))
            d.X = CInt(Xmouse(1))
        End If
        If Ymouse(1) <= Ymouse(2) Then
            c.Y = CInt(Ymouse(1))
            d.Y = CInt(Ymouse(2))
        Else
            c.Y = CInt(Ymouse(2))
            d.Y = CInt(Ymouse(1))
        End If
        r.X = c.X
        r.Y = c.Y
        r.Width = d.X - c.X
        r.Height = d.Y - c.Y
        gr.DrawRectangle(Pens.DarkGray, r)
    End Sub
    ''' <summary>
    ''' Sets Cfix, the vertical-to-horizontal dpi ratio, and XYscale, the pixels per model unit that
    ''' make the model box fit a drawing area of xlen by ylen. Each axis gives its own scale,
    ''' corrected by Cfix on one side, and the smaller wins; an axis of zero extent is left out.
    ''' With icheck = 1 the model's Y extent is fitted across and its X extent down. Example: Cfix
    ''' 1, area 800 × 600, model 100 wide and 50 tall, icheck 0: 8 and 12, so XYscale is 8.
    ''' </summary>
    Public Sub DrawScale(ByRef icheck As Integer, ByVal dpixb As Single,
                         ByVal dpiyb As Single, ByVal xlen As Single,
                         ByVal ylen As Single, ByVal xmin As Single,
                         ByVal xmax As Single, ByVal ymin As Single,
                         ByVal ymax As Single)
        Dim xsize, ysize, xlen2, ylen2 As Single
        Cfix = dpiyb / dpixb
        xlen2 = xmax - xmin
        ylen2 = ymax - ymin
        Select Case icheck
            Case 0 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  操作に比較的素直な表示
                If Cfix < 1.0# Then
                    If xlen2 <> 0.0# Then xsize = xlen / xlen2
                    If ylen2 <> 0.0# Then ysize = ylen / ylen2 / Cfix
                Else
                    If xlen2 <> 0.0# Then xsize = Cfix * xlen / xlen2
                    If ylen2 <> 0.0# Then ysize = ylen / ylen2
                End If
                If xlen2 = 0.0# Then
                    XYscale = ysize
                ElseIf ylen2 = 0.0# Then
                    XYscale = xsize
                Else
                    If ysize < xsize Then
                        XYscale = ysize
                    Else
                        XYscale = xsize
                    End If
                End If
            Case 1 'Kaxis=1(X:Xマイナス符号なし、Y:Yマイナス符号なし)  感じ的に違和感がない表示
                If Cfix < 1.0# Then
                    If ylen2 <> 0.0# Then xsize = xlen / ylen2
                    If xlen2 <> 0.0# Then ysize = ylen / xlen2 / Cfix
                Else
                    If ylen2 <> 0.0# Then xsize = Cfix * xlen / ylen2
                    If xlen2 <> 0.0# Then ysize = ylen / xlen2
                End If
                If ylen2 = 0.0# Then
                    XYscale = ysize
                ElseIf xlen2 = 0.0# Then
                    XYscale = xsize
                Else
                    If ysize < xsize Then
                        XYscale = ysize
                    Else
                        XYscale = xsize
                    End If
                End If
        End Select
    End Sub
    '
    Public Sub Elem2DPrep()
        'トラス・はり・二次元要素図の準備　
        Dim itemp As Integer
        Dim ratio, xmax, ymax As Single
        ' Resets the view to the whole model: every element is shown, KE1..KE2 spans all of them,
        ' and the number size is 8. Kaxis, XaxisMin and YaxisMin come from AxisCheck with a
        ' height-to-width limit of 1.2, while the maxima are local and dropped.
        KdrawElem = New Integer(Nelem) {}
        KE1 = 1
        KE2 = Nelem
        KnumSize = 8
        For itemp = KE1 To KE2
            KdrawElem(itemp) = 1
        Next
        ratio = 1.2
        Kaxis = 0
        AxisCheck(Kaxis, 1, Nelem, ratio, XaxisMin, xmax, YaxisMin, ymax, X, Y)
    End Sub
    '
    Public Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer, ByRef xsb() As Single, ByRef ysb() As Single)
        ' Keeps shown only the elements with both end nodes inside the mouse rectangle, using xsb
        ' and ysb as coordinates and Xmouse and Ymouse in model units. A node must satisfy
        ' Xmouse(1) ≤ x ≤ Xmouse(2). In y it needs Ymouse(2) ≤ y ≤ Ymouse(1) for Kaxis = 0 but
        ' Ymouse(1) ≤ y ≤ Ymouse(2) for Kaxis = 1. Elements not already shown stay hidden. k1 and
        ' k2 become the first and last kept element; if none is kept, both are 0 and the previous
        ' flags are restored.
        Dim i, ipvib, ik, ic As Integer
        Dim za, zb As Single
        Dim iepe, ietl As Integer
        Dim kbuf() As Integer
        kbuf = New Integer(Nelem) {}
        ic = 0
        For i = 1 To Nelem
            kbuf(i) = KdrawElem(i)
            If KdrawElem(i) > 0 Then
                '節点をチェック
                For ipvib = 1 To 2
                    ik = NNelem(i, ipvib)
                    za = xsb(ik) - Xmouse(1)
                    zb = xsb(ik) - Xmouse(2)
                    If za >= 0.0# And zb <= 0.0# Then
                        If Kaxis = 0 Then
                            za = ysb(ik) - Ymouse(2)
                            zb = ysb(ik) - Ymouse(1)
                        Else
                            za = ysb(ik) - Ymouse(1)
                            zb = ysb(ik) - Ymouse(2)
                        End If
                        If za >= 0.0# And zb <= 0.0# Then
                            '選択できた時は、ipvib=2の時
                            If ipvib = 2 Then
                                KdrawElem(i) = 1
                                If ic = 0 Then
                                    ic = 1
                                    iepe = i
                                    ietl = i
                                ElseIf i < iepe Then
                                    iepe = i
                                ElseIf i > ietl Then
                                    ietl = i
                                End If
                            End If
                        Else
                            '選択できなかった時
                            KdrawElem(i) = 0
                            Exit For
                        End If
                    Else
                        '選択できなかった時
                        KdrawElem(i) = 0
                        Exit For
                    End If
                Next ipvib
            End If
        Next i
        k1 = iepe
        k2 = ietl
        If k1 = 0 Then
            For i = 1 To Nelem
                KdrawElem(i) = kbuf(i)
            Next i
        End If
    End Sub
    Public Sub FileName(ByVal fxx As String, ByRef fxb As String)
        Dim iexpoint As Integer
        'fxx:フルパスファイル名, fxb:拡張子を除いたファイル名
        ' The last dot counts, and only after the last folder separator, so "C:\v1.2\frame.dat"
        ' gives "C:\v1.2\frame".
        iexpoint = InStrRev(fxx, ".")
        ' A path with no dot comes back unchanged.
        If iexpoint > InStrRev(fxx, "\") And iexpoint > InStrRev(fxx, "/") Then
            fxb = Left(fxx, iexpoint - 1)
        Else
            fxb = fxx
        End If
    End Sub
    ''' <summary>
    ''' The stress variable kv (1 to 7, as chosen in BarsVRPos5) of one element end, from the
    ''' values pre(1..) of its row in the stress block.
    ''' </summary>
    Public Function StressValue(ByVal kv As Integer, ByVal pre() As Single) As Single
        Dim av As Single
        ' Cases 3 and 5 take the larger of a pair of columns, and cases 4 and 6 the smaller; any
        ' kv outside 1 to 7 returns 0.
        Select Case kv
            Case 1, 2
                av = pre(1)
            Case 3
                av = pre(5)
                If pre(6) > av Then av = pre(6)
            Case 4
                av = pre(5)
                If pre(6) < av Then av = pre(6)
            Case 5
                av = pre(7)
                If pre(8) > av Then av = pre(8)
            Case 6
                av = pre(7)
                If pre(8) < av Then av = pre(8)
            Case 7
                ' Case 7 reads column 4 for Ntype 1 and column 9 otherwise, matching the 4 or 9
                ' values per row that GraphDataIn puts into pre.
                If Ntype = 1 Then
                    av = Math.Abs(pre(4))
                Else
                    av = Math.Abs(pre(9))
                End If
        End Select
        StressValue = av
    End Function
    ''' <summary>
    ''' Reads every output step of Fy into tval(1..n), the time (the angle for KAnal = 1), and
    ''' gval(1..n, ...), the variable KvalueG of each node or element KPgraph(1..NPgraph), and
    ''' returns n. KindGraph 1 takes δX, δY, θ (KvalueG 1 to 3) from the displacement block; a
    ''' node without that column gives 0. KindGraph 2 takes the BarsVRPos5 stress variable
    ''' (KvalueG 1 to 7) of each of the element's two end rows, in columns 2j-1 and 2j.
    ''' </summary>
    Public Function GraphDataIn(ByRef tval() As Single, ByRef gval(,) As Single) As Integer
        Dim rd As String
        Dim cdata() As String
        Dim pre(9), av As Single
        Dim i, j, m, n, nc, kelem As Integer
        Dim tl As New System.Collections.Generic.List(Of Single)
        Dim gl As New System.Collections.Generic.List(Of Single())
        Dim sr As New System.IO.StreamReader(Fy)
        ' One column per picked node, or two per picked element, for the element's two end rows.
        nc = NPgraph
        If KindGraph = 2 Then nc = 2 * NPgraph
        kelem = 9
        If Ntype = 1 Then kelem = 4
        Do
            rd = sr.ReadLine()
            If rd Is Nothing Then Exit Do
            cdata = rd.Split(","c)
            ' Either kind of step header starts a new sample; field 2 is the time in the
            ' time-domain header and the angle in the periodic one.
            If cdata(0) = "＜時間メッシュ番号、時間＞" Or cdata(0) = "＜周期内メッシュ番号、角度、周期内時間＞" Then
                tl.Add(CSng(cdata(2)))
                ' Each step gets a fresh row, with columns 1..nc left at zero until a match is
                ' found; column 0 is unused.
                Dim row(nc) As Single
                If KindGraph = 1 Then
                    ' Skips to the displacement header and its column-title line; Npoint rows
                    ' follow, and row i is taken as node i.
                    Do
                    Loop Until sr.EndOfStream OrElse sr.ReadLine() = "＜変位データ＞"
                    sr.ReadLine()
                    For i = 1 To Npoint
                        cdata = sr.ReadLine().Split(","c)
                        For j = 1 To NPgraph
                            If KPgraph(j) = i And cdata.Length > KvalueG + 1 Then row(j) = CSng(cdata(KvalueG + 1))
                        Next j
                    Next i
                Else
                    Do
                    Loop Until sr.EndOfStream OrElse sr.ReadLine() = "＊＊ 応力・軸力等の出力 ＊＊"
                    sr.ReadLine()
                    ' Two rows per element, with the element number in field 1 and the values from
                    ' field 3. The first row of the pair goes to column 2j−1 and the second to 2j,
                    ' so KPgraph(2) fills columns 3 and 4. Each element's two rows must therefore
                    ' be adjacent, with the pair starting on an odd row.
                    For i = 1 To 2 * Nelem
                        cdata = sr.ReadLine().Split(","c)
                        For m = 1 To kelem
                            pre(m) = CSng(cdata(m + 2))
                        Next m
                        av = StressValue(KvalueG, pre)
                        For j = 1 To NPgraph
                            If KPgraph(j) = CInt(cdata(1)) Then row(2 * j - 1 + (i - 1) Mod 2) = av
                        Next j
                    Next i
                End If
                gl.Add(row)
            End If
        Loop
        sr.Close()
        n = tl.Count
        ' ReDim discards any previous contents; with no step headers n is 0 and nothing is copied.
        ReDim tval(n), gval(n, nc)
        For i = 1 To n
            tval(i) = tl(i - 1)
            For j = 1 To nc
                gval(i, j) = gl(i - 1)(j)
            Next j
        Next i
        GraphDataIn = n
    End Function
    Public Sub MatErrorCheck(ByRef kh As Integer)
        Dim i, j As Integer
        ' kh becomes −1 as soon as any material property is zero or negative, except in column 2,
        ' which may take any value; otherwise kh stays 0.
        kh = 0
        For i = 1 To Nmat
            For j = 1 To Mprop
                If j <> 2 Then
                    If DataMat(i, j) <= 0.0# Then
                        kh = -1
                        Exit Sub
                    End If
                End If
            Next j
        Next i
    End Sub
    Public Sub MouseCalc(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)
        '座標値（相対値）を絶対値換算
        '表示装置処理にて使用
        '                 in    out
        'xa,ya    : マウス座標  座標値（相対値）
        'xb,yb    : 座標値      絶対値
        'kaxis=0    X:Xマイナス符号なし、Y:Yマイナス符号なし
        'kaxis=1    X:Xマイナス符号なし、Y:Yマイナス符号なし
        If Cfix < 1.0# Then
            If Kaxis = 0 Then 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  操作に比較的素直な表示
                xb = (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
            Else 'Kaxis=1(X:Xマイナス符号なし、Y:Yマイナス符号なし)  感じ的に違和感がない表示
                xb = (ya - Ylower) / XYscale / Cfix + XaxisMin
                yb = (xa - Xlower) / XYscale + YaxisMin
            End If
        Else
            If Kaxis = 0 Then 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  操作に比較的素直な表示
                xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale + YaxisMin
            Else     '      Kaxis=1( X:Xマイナス符号なし、Y:Yマイナス符号なし)  感じ的に違和感がない表示
                xb = (ya - Ylower) / XYscale + XaxisMin
                yb = Cfix * (xa - Xlower) / XYscale + YaxisMin
            End If
        End If
    End Sub
    '
    Public Sub MouseCalc2()
        '座標値（相対値）を絶対値換算
        '表示装置処理にて使用
        '                 in    out
        'xa,ya    : マウス座標  座標値（相対値）
        'xb,yb    : 座標値      絶対値
        'kaxis=0    X:Xマイナス符号なし、Y:Yマイナス符号なし
        'kaxis=1    X:Xマイナス符号なし、Y:Yマイナス符号なし
        Dim i As Integer
        Dim xa, xb, ya, yb As Single
        ' Applies the MouseCalc formulas to both rectangle corners and overwrites Xmouse and
        ' Ymouse with the model values, so it is meant to run once per drag.
        For i = 1 To 2
            xa = Xmouse(i)
            ya = Ymouse(i)
            If Cfix < 1.0# Then
                If Kaxis = 0 Then 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  マウスに比較的素直な表示
                    xb = (xa - Xlower) / XYscale + XaxisMin
                    yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
                Else
                    xb = (ya - Ylower) / XYscale / Cfix + XaxisMin
                    yb = (xa - Xlower) / XYscale + YaxisMin
                End If
            Else
                If Kaxis = 0 Then 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  マウスに比較的素直な表示
                    xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
                    yb = (Yupper - ya) / XYscale + YaxisMin
                Else
                    xb = (ya - Ylower) / XYscale + XaxisMin
                    yb = Cfix * (xa - Xlower) / XYscale + YaxisMin
                End If
            End If
            Xmouse(i) = xb
            Ymouse(i) = yb
        Next i
    End Sub
    Public Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer,
                                ByRef kp As Integer, ByVal xb As Single,
                                ByVal yb As Single, ByRef xmb() As Single,
                                ByRef ymb() As Single)
        ' Returns in kp the node nearest to (xb, yb) by squared distance, among the end nodes of
        ' the shown elements k1..k2, using xmb and ymb as coordinates. kbuf makes each shared node
        ' count once, ties keep the first node found, and kp is 0 when no element is shown.
        Dim ie, ia, ib As Integer
        Dim zb, zxb, zyb, zzb As Single
        Dim kbuf() As Integer
        kbuf = New Integer(Npoint) {}
        kp = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                '節点のループ
                For ia = 1 To 2
                    ib = NNelem(ie, ia)
                    If kbuf(ib) = 0 Then
                        '点が節点のリストにない時
                        kbuf(ib) = 1
                        zb = xmb(ib) - xb
                        zyb = ymb(ib) - yb
                        zzb = zb * zb + zyb * zyb
                        If kp = 0 Or zzb < zxb Then
                            kp = ib
                            zxb = zzb
                        End If
                    End If
                Next ia
            End If
        Next ie
    End Sub
    Public Sub NvarPDSet()
        ' Gives every node two unknowns and any node on an element with KindElem above 1 a third,
        ' then numbers all unknowns node by node. Example: node 1 with two and node 2 with three
        ' give LrD 1 and 3, Nodemb 1, 1, 2, 2, 2 and Kdispmb 1, 2, 1, 2, 3. NvarPD, LrD, Nodemb
        ' and Kdispmb must already be sized for Npoint nodes and for the total count.
        Dim nd, np, nk, nn, nf, i As Integer
        For nd = 1 To Npoint
            NvarPD(nd) = 2
        Next nd
        '要素
        For nn = 1 To Nelem
            If KindElem(nn) > 1 Then 'KindElem(nn)>1:軸力・曲げ要素
                For i = 1 To 2
                    nf = NNelem(nn, i)
                    NvarPD(nf) = 3
                Next i
            End If
        Next nn
        nf = 0
        For np = 1 To Npoint
            nk = NvarPD(np)
            nn = 0
            LrD(np) = nf + 1
            For i = 1 To nk
                nf = nf + 1
                nn = nn + 1
                Nodemb(nf) = np
                Kdispmb(nf) = nn
            Next i
        Next np
    End Sub
    Public Sub OptFileIn()
        Dim fxx As String
        ' Reads the two option values, one per line, from the options file in DirOpen. Val turns a
        ' non-numeric line into 0, and a read error is ignored, keeping whatever values were
        ' already set.
        fxx = DirOpen & "\BarsVRMenu.tmp"
        Try
            Dim inputfile As New System.IO.StreamReader(fxx)
            KdataBackup = Val(inputfile.ReadLine())
            Kscreen = Val(inputfile.ReadLine())
            inputfile.Close()
        Catch 'ファイル読込エラーになった時は何もしない
        End Try
    End Sub
    Public Sub OptFileOut()
        Dim fxx As String
        ' Writes the same two lines that OptFileIn reads, replacing the file.
        fxx = DirOpen & "\BarsVRMenu.tmp"
        Dim outputfile As New System.IO.StreamWriter(fxx) 'ファイル書込
        outputfile.WriteLine(KdataBackup)
        outputfile.WriteLine(Kscreen)
        outputfile.Close()
    End Sub
    Public Sub ResFileScan(ByVal ii As Integer)
        Dim tmp As String
        Dim i As Integer
        ' Each Input call reads one comma- or line-delimited field, while LineInput reads a whole
        ' line, so the header must be a field of its own.
        tmp = ""
        Do While tmp <> "＜変位データ＞"
            Input(ii, tmp)
        Loop
        Input(ii, tmp)
        For i = 1 To Npoint
            tmp = LineInput(ii)
        Next
        Input(ii, tmp)
        Input(ii, tmp)
        Input(ii, tmp)
        For i = 1 To 2 * Nelem
            tmp = LineInput(ii)
        Next
        Input(ii, tmp)
        Input(ii, tmp)
        Input(ii, tmp)
        For i = 1 To Npoint
            tmp = LineInput(ii)
        Next
    End Sub
    ''' <summary>
    ''' Skips to the end of the displacement block: one line, Npoint lines, three lines, two lines
    ''' per element, three lines, then Npoint lines. Npoint and Nelem must match the file.
    ''' ResFileScan walks the same layout by file number. Without the displacement header it
    ''' stops at the end of the file, where the caller's next read fails.
    ''' </summary>
    Public Sub ResFileScanU(ByVal sr As System.IO.StreamReader)
        Do
        Loop Until sr.EndOfStream OrElse sr.ReadLine() = "＜変位データ＞"
        sr.ReadLine()
        Dim i As Integer
        For i = 1 To Npoint
            sr.ReadLine()
        Next
        sr.ReadLine()
        sr.ReadLine()
        sr.ReadLine()
        For i = 1 To 2 * Nelem
            sr.ReadLine()
        Next
        sr.ReadLine()
        sr.ReadLine()
        sr.ReadLine()
        For i = 1 To Npoint
            sr.ReadLine()
        Next
    End Sub
    Public Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)
        '表示四捨五入の前処理
        'kind=0  数値が１より大きい時
        '        nbは1の位の10logを除いた値
        'kind=1  数値が１より小さい時
        '        nbは-10logの値
        Dim zz As Single
        ' Finds the power of ten that RoundTreat uses. At 1 or above, nb counts divisions by 10
        ' until CInt of the value is under 10: 345 becomes 34.5 and then 3.45, so nb is 2. Below
        ' 1, nb counts multiplications by 10 until CInt is positive, so 0.002 gives nb 3. CInt
        ' rounds, so 0.6 already gives nb 0 and 9.7 gives nb 1.
        zz = zb
        nb = 0
        If CInt(Int(zz)) > 0 Then
            kind = 0
            Do
                If CInt(zz) < 10 Then Exit Do
                nb = nb + 1
                zz = zz * 0.1
            Loop
        Else
            kind = 1
            Do
                If CInt(zz) > 0 Then Exit Do
                nb = nb + 1
                zz = zz * 10.0!
            Loop
        End If
    End Sub
    Public Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer, ByRef zb As Single)
        '表示四捨五入の実行
        'kind=0  数値が１より大きい時
        'kind=1  数値が１より小さい時
        Dim ima As Integer
        ' Rounds zb through an Integer to a multiple of 10^nb (kind 0) or 10^−nb (kind 1), with
        ' halves going to the even neighbour. Kind 0 with nb 2 turns 12345 into 12300, and kind 1
        ' with nb 3 turns 1.23456 into 1.235.
        If kind = 0 Then
            ima = CSng(zb * 10.0 ^ (-nb))
            zb = ima * 10.0 ^ nb
        Else
            ima = CSng(zb * 10.0 ^ nb)
            zb = ima * 10.0 ^ (-nb)
        End If
    End Sub
    '
    Public Sub TimCal(ByVal ktim As Integer, ByRef timn As String)
        '------------------------------------------------------------------
        'Ktim=0:タイマー始動、=1:時刻表示
        Dim ihou, imin As Single
        Dim secn, sec_n As Single
        Dim Timn_n As DateTime = Now
        ' ktim = 0 only stores the start time. A positive ktim formats the whole seconds since
        ' then as hours, minutes and seconds, with Str's leading spaces, so 3725 seconds reads "
        ' 1h 2min 5s".
        If ktim > 0 Then
            sec_n = DateDiff(DateInterval.Second, Timst, Timn_n)
            ihou = Int(sec_n / 3600)
            sec_n = sec_n - ihou * 3600
            imin = Int(sec_n / 60)
            secn = Int(sec_n - imin * 60)
            timn = Str(ihou) & "h" & Str(imin) & "min" & Str(secn) & "s"
        Else
            Timst = Timn_n
        End If
    End Sub
    Public Sub TmpFileIn()
        Dim fxx As String
        ' Restores the structure, data and results file names from the temp file in DirOpen, in
        ' the order TmpFileOut writes them; a missing file leaves them unchanged.
        fxx = DirOpen & "\BarsVibRes.tmp"
        Try
            Dim inputfile As New System.IO.StreamReader(fxx)
            Fbars = inputfile.ReadLine()
            Fm = inputfile.ReadLine()
            Fy = inputfile.ReadLine()
            inputfile.Close()
        Catch 'ファイル読込エラーになった時は何もしない
        End Try
    End Sub
    Public Sub TmpFileOut()
        Dim fxx As String
        ' Writes Fbars, Fm and Fy one per line, the order TmpFileIn expects.
        fxx = DirOpen & "\BarsVibRes.tmp"
        Dim outputfile As New System.IO.StreamWriter(fxx) 'ファイル書込
        outputfile.WriteLine(Fbars)
        outputfile.WriteLine(Fm)
        outputfile.WriteLine(Fy)
        outputfile.Close()
    End Sub
    '
    Public Sub UFileAddA()
        '最近使った構造データファイルの整理
        Dim i, idel As Integer
        ' UFileA(0) holds the file just used, and slots 1..6 are the recent list, newest first. A
        ' match in slots 1..6 is removed by shifting the slots above it down by one; otherwise
        ' every slot shifts and slot 6 drops. Example: [A,B,C,D,E,F] with D gives [D,A,B,C,E,F].
        idel = 0 : i = 1
        Do
            If UFileA(i) = UFileA(0) Then
                Dim kk As Integer
                For kk = i - 1 To 0 Step -1
                    UFileA(kk + 1) = UFileA(kk)
                Next
                idel = 1 : Exit Do
            End If
            i = i + 1
        Loop Until i > 6
        If idel = 0 Then
            For i = 5 To 0 Step -1
                UFileA(i + 1) = UFileA(i)
            Next
        End If
        ' After the shift, slot 1 holds the new file, and the list is saved at once.
        UseFileAOut()
    End Sub
    Public Sub UFileAddB()
        '最近使ったデータファイルの整理
        Dim i, idel As Integer
        ' Applies the same reordering as UFileAddA to the data-file list UFileB, saved through
        ' UseFileBOut.
        idel = 0 : i = 1
        Do
            If UFileB(i) = UFileB(0) Then
                Dim kk As Integer
                For kk = i - 1 To 0 Step -1
                    UFileB(kk + 1) = UFileB(kk)
                Next
                idel = 1 : Exit Do
            End If
            i = i + 1
        Loop Until i > 6
        If idel = 0 Then
            For i = 5 To 0 Step -1
                UFileB(i + 1) = UFileB(i)
            Next
        End If
        UseFileBOut()
    End Sub
    Public Sub UseFileAIn()
        Dim i As Integer
        Dim fxx As String
        ' Fills UFileA from slot 1, one line per slot, and leaves slots past the last line as they
        ' were. The file must hold at most six lines, as UseFileAOut writes it, and read errors
        ' are ignored.
        fxx = DirOpen & "\BarsVRUFileA.tmp"
        Try
            Dim inputfile As New System.IO.StreamReader(fxx) '入力ファイル
            i = 0
            Do While inputfile.Peek() <> -1 '読込ファイルのEof（ファイル終了）関数
                i = i + 1
                UFileA(i) = inputfile.ReadLine()
            Loop
            inputfile.Close()
        Catch 'ファイル読込エラーになった時は何もしない
        End Try
    End Sub
    '
    Public Sub UseFileAOut()
        Dim i As Integer
        Dim fxx As String
        fxx = DirOpen & "\BarsVRUFileA.tmp"
        Dim outputfile As New System.IO.StreamWriter(fxx) 'ファイル出力
        ' Writes slots 1..6 up to the first empty one, so any entry after an empty slot is not
        ' saved.
        For i = 1 To 6
            If UFileA(i) = "" Then Exit For
            outputfile.WriteLine(UFileA(i))
        Next i
        outputfile.Close()
    End Sub
    '
    Public Sub UseFileBIn()
        Dim i As Integer
        Dim fxx As String
        ' Same reading as UseFileAIn, for the data-file list.
        fxx = DirOpen & "\BarsVRUFileB.tmp"
        Try
            Dim inputfile As New System.IO.StreamReader(fxx) '入力ファイル
            i = 0
            Do While inputfile.Peek() <> -1 '読込ファイルのEof（ファイル終了）関数
                i = i + 1
                UFileB(i) = inputfile.ReadLine()
            Loop
            inputfile.Close()
        Catch 'ファイル読込エラーになった時は何もしない
        End Try
    End Sub
    '
    Public Sub UseFileBOut()
        Dim i As Integer
        Dim fxx As String
        fxx = DirOpen & "\BarsVRUFileB.tmp"
        Dim outputfile As New System.IO.StreamWriter(fxx) 'ファイル出力
        ' Same writing as UseFileAOut, stopping at the first empty slot.
        For i = 1 To 6
            If UFileB(i) = "" Then Exit For
            outputfile.WriteLine(UFileB(i))
        Next i
        outputfile.Close()
    End Sub
    Public Sub XYCalc2(ByRef icheck As Integer, ByRef xb As Single, ByRef yb As Single)
        'X、Y座標の計算
        'icheck:
        'xb,yb: 入力:座標値, 出力：マウス座標
        Dim ztempa, ztempb As Single
        ' Maps one model point to the screen, in place. It subtracts the minima, scales by XYscale
        ' with Cfix applied to one axis, and offsets from the drawing-area edges. With icheck 0, Y
        ' is flipped down from Yupper; with icheck 1, model Y runs across and model X down.
        ' Example: Cfix 1, XYscale 8, Xlower 50, Yupper 550, minima 0, icheck 0: (10, 5) goes to
        ' (130, 510), and MouseCalc maps it back.
        ztempa = xb - XaxisMin
        ztempb = yb - YaxisMin
        If Cfix < 1.0# Then
            If icheck = 0 Then 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  操作に比較的素直な表示
                xb = ztempa * XYscale + Xlower
                yb = Yupper - ztempb * XYscale * Cfix
            Else 'kaxis=1(X:Xマイナス符号なし、Y:Yマイナス符号なし)  感じ的に違和感がない表示
                xb = ztempb * XYscale + Xlower
                yb = ztempa * XYscale * Cfix + Ylower
            End If
        Else
            If icheck = 0 Then 'Kaxis=0(X:Xマイナス符号なし、Y:Yマイナス符号なし)  操作に比較的素直な表示
                xb = ztempa * XYscale / Cfix + Xlower
                yb = Yupper - ztempb * XYscale
            Else     '      Kaxis=1( X:Xマイナス符号なし、Y:Yマイナス符号なし)  感じ的に違和感がない表示
                xb = ztempb * XYscale / Cfix + Xlower
                yb = ztempa * XYscale + Ylower
            End If
        End If
    End Sub
End Module
