' Draws a window showing the deformed shape of a two-node element structure for one time or angle
' step, optionally over the undeformed structure, with node and element numbers. The window also
' lets the user print, zoom, pan and pick a node. Every full draw goes through DrawExecute. It
' reads the option controls, refits the axis bounds with AxisCheckDouble when InitFlag is 0, draws
' into the PicImage bitmap and records the view in a nine-slot history. Mouse handlers either
' paint a scaled, shifted copy of PicImage straight onto the picture box, or change the element
' selection and start a fresh draw. InitFlag, Nstore, DrawRatio, Xmove and Ymove are shared state
' that handlers reset before calling InitDrawExe or ReDrawExe.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Public Class BarsVRPos6
    '
    '　描画関連
    Dim PicImage As Bitmap  'ピクチャーボックスの画像用
    ''' <summary>
    ''' Lab4Buf holds the step line and Lab7Buf the maximum-displacement line; DrawExecute builds
    ''' both, and PrintDocument1_PrintPage prints them again, so a printout shows the values of the
    ''' last draw.
    ''' </summary>
    Dim Lab4Buf As String   '時間・角度ラベル
    Dim Lab7Buf As String   '最大変位
    ''' <summary>
    ''' 0 makes the next DrawExecute refit the axis bounds to the drawn elements; InitDrawExe and
    ''' ResizeEnd set it to 1 after drawing, so later redraws keep the current zoom window.
    ''' </summary>
    Dim InitFlag As Integer
    ''' <summary>
    ''' KdispENum and KdispPNum are 1 when element or node numbers are drawn and 0 otherwise;
    ''' ParamInp sets them from the two check boxes.
    ''' </summary>
    Dim KdispENum As Integer
    Dim KdispPNum As Integer
    ''' <summary>
    ''' 0 means no left drag, 1 means pressed with no frame on screen, and 2 means a reversible
    ''' frame is visible and must be drawn once more to erase it.
    ''' </summary>
    Dim KmouseDrag As Integer
    ''' <summary>
    ''' Nonzero draws the undeformed structure under the deformed lines; Button8 toggles it.
    ''' </summary>
    Dim Kstruct As Integer
    ''' <summary>
    ''' Pen width of the deformed lines, kept in 1..3 by ParamInp.
    ''' </summary>
    Dim LineWidth As Integer
    ''' <summary>
    ''' Index of the current history slot, 0 to 8; each Store array below keeps one value per slot.
    ''' </summary>
    Dim Nstore As Integer
    ''' <summary>
    ''' Screen scale of PicImage; it is 1.0 after every full draw, and each wheel notch multiplies
    ''' it.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Xm0,Ym0 is where the middle button went down and Xm1,Ym1 the last accepted move point; their
    ''' difference is added to Xmove,Ymove on release.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1 As Single   'ドラッグ用（中ボタン）
    ''' <summary>
    ''' Xms,Yms is the fixed corner of the zoom frame and Xmb,Ymb its moving corner; Xmove,Ymove is
    ''' the screen offset of the bitmap's top-left corner.
    ''' </summary>
    Dim Xmb, Ymb, Xms, Yms, Xmove, Ymove As Single   'ドラッグ用（左ボタン）
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Upper bound 8 gives slots 0..8, matching the range Nstore is kept in.
    ''' </summary>
    Dim KdispEStore(8) As Integer
    Dim KdispPStore(8) As Integer
    ''' <summary>
    ''' KdrawStore(slot, element) keeps KdrawElem flags per history slot; it is sized (8, Nelem) in
    ''' Load.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    Dim KE1Store(8) As Integer
    Dim KE2Store(8) As Integer
    Dim KsizeStore(8) As Integer
    Dim LineWStore(8) As Integer
    '
    Private Sub AxisCheckDouble(ByRef icheck As Integer, ByRef k1 As Integer,
                    ByRef k2 As Integer, ByRef ratio As Single,
                    ByRef xmin As Single, ByRef xmax As Single,
                    ByRef ymin As Single, ByRef ymax As Single)
        '
        'ピクチャーボックス及び印刷用紙への変形描画のためのＸ・Ｙの最大・最小値を求める
        '
        Dim k, kcheck, node, klast As Integer
        Dim mrange, nrange As Single
        '
        kcheck = 0
        For k = k1 To k2
            If KdrawElem(k) <= 0 Then Continue For
            For klast = 1 To 2
                node = NNelem(k, klast)
                ' The first node met seeds all four bounds; later nodes can only widen them.
                If kcheck = 0 Then
                    kcheck = 1
                    xmin = X(node)
                    xmax = xmin
                    ymin = Y(node)
                    ymax = ymin
                Else
                    If X(node) < xmin Then
                        xmin = X(node)
                    ElseIf X(node) > xmax Then
                        xmax = X(node)
                    End If
                    If Y(node) < ymin Then
                        ymin = Y(node)
                    ElseIf Y(node) > ymax Then
                        ymax = Y(node)
                    End If
                End If
            Next klast
            '
            For klast = 1 To 2
                node = NNelem(k, klast)
                ' By the time deformed positions are checked, the first loop has already seeded
                ' the bounds for this element.
                If Xnew(node) < xmin Then
                    xmin = Xnew(node)
                ElseIf Xnew(node) > xmax Then
                    xmax = Xnew(node)
                End If
                If Ynew(node) < ymin Then
                    ymin = Ynew(node)
                ElseIf Ynew(node) > ymax Then
                    ymax = Ynew(node)
                End If
            Next klast
        Next k
        ' For Ntype 4 the x range is made to start at 0, unless the caller passes a negative
        ' icheck.
        If Ntype = 4 And icheck >= 0 Then
            xmin = 0 : End If
        ' icheck comes back 1 when height over width exceeds ratio and 0 otherwise; zero width
        ' gives 0 before any division. Example: width 10, height 15, ratio 1.2 gives 1.5 > 1.2, so
        ' icheck = 1.
        mrange = xmax - xmin
        nrange = ymax - ymin
        If mrange = 0 Then
            icheck = 0
        ElseIf nrange / mrange > ratio Then
            icheck = 1
        Else
            icheck = 0
        End If
        '
    End Sub
    '
    Private Sub DispCompare(ByRef dxb As Single, ByVal dxnew As Single,
                ByRef dyb As Single, ByVal dynew As Single)
        Dim dx, dy As Single
        ' Keeps running maxima of absolute values: with dxb = 0.3 and dxnew = -0.5, dxb becomes
        ' 0.5; dyb changes only when |dynew| is larger.
        dx = Abs(dxnew)
        If dx > dxb Then
            dxb = dx
        End If
        dy = Abs(dynew)
        If dy > dyb Then
            dyb = dy
        End If
        '
    End Sub
    '
    Private Sub DispDraw(ByVal gr As Graphics, ByVal icheck As Integer,
                  ByVal k1 As Integer, ByVal k2 As Integer,
                  ByRef dxb As Single, ByRef dyb As Single)
        'icheck=1,2用
        Dim k, node, klast As Integer
        Dim xa, ya As Single
        Dim xx(2), yy(2) As Single
        Dim px, qx As Single
        ' A size below 1, such as the 0 Val gives for empty text, falls back to 8. The bold
        ' element font is 1.2 times larger, rounded: 8 gives CInt(10.1) = 10.
        If KnumSize < 1 Then KnumSize = 8
        KnumSb = CInt(1.2 * KnumSize + 0.5)
        Dim p As New System.Drawing.Pen(Color.Blue)
        Dim fn12s As New Font("ＭＳ ゴシック", KnumSize)
        Dim fn12b As New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim sb As Brush = New SolidBrush(Color.Black)
        '
        p.Width = LineWidth
        ' Maxima restart at zero on every draw. Each node is checked once per element using it, so
        ' dxb and dyb end as the largest |Tdisp| over nodes of drawn elements.
        dxb = 0 : dyb = 0
        For k = k1 To k2
            If KdrawElem(k) <= 0 Then Continue For
            For klast = 1 To 2
                node = NNelem(k, klast)
                xa = Tdisp(node, 1)
                ya = Tdisp(node, 2)
                Call DispCompare(dxb, xa, dyb, ya)
                '
                px = Xnew(node)
                qx = Ynew(node)
                Call XYCalc2(icheck, px, qx)
                If KdispPNum > 0 Then
                    gr.DrawString(LTrim(node), fn12s, sb, px, qx)  '節点番号
                End If
                xx(klast) = px
                yy(klast) = qx
            Next klast
            ' The line is drawn only after both ends are converted; the element number is placed
            ' at the midpoint of the two converted ends.
            gr.DrawLine(p, xx(1), yy(1), xx(2), yy(2))
            If KdispENum > 0 Then
                px = 0.5 * (xx(1) + xx(2))
                qx = 0.5 * (yy(1) + yy(2))
                gr.DrawString(LTrim(k), fn12b, sb, px, qx)  '要素番号
            End If
        Next k
        ' The pen, fonts and brush are created on every call and released here.
        p.Dispose() : fn12s.Dispose() : fn12b.Dispose() : sb.Dispose()
        Application.DoEvents()
        '
    End Sub
    '
    Private Sub DrawAreaSet()
        'ピクチャーボックス
        Xlower = 40
        ' Keeps a 40-pixel margin on every side: a 600x450 box gives x 40..560 and y 40..410. It
        ' must run before DrawExecute, which takes the drawing size from these limits.
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub
    '
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim dxbuf As String = "δXmax＝"
        Dim dybuf As String = "δYmax＝"
        Dim sbuf As String
        Dim k As Integer
        Dim ix, iy As Integer
        Dim icheck As Integer
        Dim dpix, dpiy As Single
        Dim dxb, dyb As Single
        Dim ratio, mrange, nrange As Single
        '
        dpix = gr.DpiX
        dpiy = gr.DpiY
        mrange = Xupper - Xlower
        nrange = Yupper - Ylower
        ' Reads the controls first, so values ParamDisp has just restored take effect in this
        ' draw.
        Call ParamInp()
        ' Bounds are refitted only when InitFlag is 0; otherwise the bounds from the last full
        ' draw or zoom stay in force.
        If InitFlag = 0 Then
            ratio = 1.2
            icheck = 0
            Call AxisCheckDouble(icheck, KE1, KE2, ratio,
                   XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        End If
        Call DrawScale(Kaxis, dpix, dpiy, mrange, nrange,
               XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        ' The structure is drawn first so the blue deformed lines lie on top.
        If Kstruct > 0 Then Call InitialDraw(gr, Kaxis, KE1, KE2)   '構造図表示
        ' Passes Kaxis as icheck and gets back the largest displacement components for the label.
        Call DispDraw(gr, Kaxis, KE1, KE2, dxb, dyb)
        '
        '*** データのセット *********
        dxbuf = "δXmax＝"
        dybuf = "δYmax＝"
        ' Str puts a leading space before positive numbers, so the values sit one space after the
        ' equals sign.
        sbuf = "変位図" + "    " + dxbuf + Str(dxb)
        sbuf = sbuf + "    " + dybuf + Str(dyb)
        Lab7Buf = sbuf
        ' KAnal 0 labels the step by time; any other value labels it by angle.
        If KAnal = 0 Then
            sbuf = "時間No." + Str(Kstep)
            Lab4Buf = sbuf + "    時間" + Str(TimeNew)
        Else
            sbuf = "角度No." + Str(Kstep)
            Lab4Buf = sbuf + "    角度" + Str(AngleN)
        End If
        Label1.Text = Title + vbCrLf + Lab7Buf + Space(7) + Lab4Buf
        ' The node marker is drawn last so that it lies over the structure and the labels.
        If KmousePoint > 0 Then Call MousePointDisp(gr)
        '
        '********** データの保存 ******
        If KmousePoint = 0 Then         '節点移動装置からの呼び出し時は表示処理のみ
            ' When the slot index passes 8, slots 1..8 slide down to 0..7, dropping the oldest
            ' view, and the new view goes into slot 8. For example, Nstore 9 becomes 8 after the
            ' shift.
            If Nstore > 8 Then
                Nstore = 8
                For k = 1 To Nstore
                    ix = k - 1
                    For iy = 1 To Nelem
                        KdrawStore(ix, iy) = KdrawStore(k, iy)
                    Next iy
                    KE1Store(ix) = KE1Store(k)
                    KE2Store(ix) = KE2Store(k)
                    KdispEStore(ix) = KdispEStore(k)
                    KdispPStore(ix) = KdispPStore(k)
                    KsizeStore(ix) = KsizeStore(k)
                    LineWStore(ix) = LineWStore(k)
                Next k
            End If
            '
            For iy = KE1 To KE2
                ' Only flags in KE1..KE2 are stored, the same range Button6 restores.
                KdrawStore(Nstore, iy) = KdrawElem(iy)
            Next iy
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KdispEStore(Nstore) = KdispENum
            KdispPStore(Nstore) = KdispPNum
            KsizeStore(Nstore) = KnumSize
            LineWStore(Nstore) = LineWidth
        End If
        '
        Application.DoEvents()
    End Sub
    '
    Private Sub Button1_Click(ByVal sender As System.Object,
                 ByVal e As System.EventArgs) Handles Button1.Click
        ' Print raises PrintPage, which uses the picture box image and label buffers from the last
        ' draw.
        PrintDocument1.Print()
        Application.DoEvents()
        '
    End Sub
    '
    Private Sub Button2_Click(ByVal sender As System.Object,
                 ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
        '
    End Sub
    '
    Private Sub Button3_Click(ByVal sender As System.Object,
          ByVal e As System.EventArgs) Handles Button3.Click        '全要素描画
        Dim k As Integer
        '
        KE1 = 1
        ' Selecting every element over the full range, with InitFlag 0 below, makes the bounds fit
        ' the whole structure again.
        KE2 = Nelem
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next k
        ' Moves to a new history slot so the previous view can be recalled. The node label goes,
        ' because DrawExecute writes the slot only when KmousePoint is 0.
        Nstore = Nstore + 1
        InitFlag = 0
        KmousePoint = 0
        Call InitDrawExe()
        '
    End Sub

    '
    Private Sub Button4_Click(ByVal sender As System.Object,
                    ByVal e As System.EventArgs) Handles Button4.Click   '標準・全画面切換
        '
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        ' OptFileOut is called with the toggled Kscreen before the window is resized.
        Call OptFileOut()
        If Kscreen = 0 Then
            ' Kscreen 0 fills the working area and gives the picture box the client area less 176
            ' by 112 pixels; 1 uses a fixed 792x603 window and a 600x450 box.
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
        Else
            Me.SetDesktopBounds(0, 0, 792, 603)
            PictureBox1.Size = New Size(600, 450)
        End If
        Call DrawAreaSet()                                      'エリアの再設定
        ' A new bitmap is needed because the old one keeps the previous size; DrawAreaSet runs
        ' first so the margins match the new box.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)    '画像
        Call InitDrawExe()
    End Sub
    '
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '再描画
        Nstore = Nstore + 1
        ' Nstore was advanced above, so this view gets its own history slot. InitFlag is left
        ' unchanged, so the zoom window stays while size, width and number options are reread.
        KmousePoint = 0
        Call InitDrawExe()

    End Sub
    '
    Private Sub Button6_Click(ByVal sender As System.Object,
                    ByVal e As System.EventArgs) Handles Button6.Click   '前の描画
        Dim iy As Integer

        ' Slot 0 has no earlier view to return to.
        If Nstore <= 0 Then Exit Sub
        Nstore = Nstore - 1
        ' The current slot is not cleared; the next draw that saves history overwrites it.
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KdispENum = KdispEStore(Nstore)
        KdispPNum = KdispPStore(Nstore)
        KnumSize = KsizeStore(Nstore)
        LineWidth = LineWStore(Nstore)
        ' Puts the restored options into the controls; DrawExecute reads the controls back through
        ' ParamInp, so without this the current control values would replace the restored ones.
        Call ParamDisp()
        '
        '********* パラメータの呼び出し ******
        For iy = KE1 To KE2
            KdrawElem(iy) = KdrawStore(Nstore, iy)
        Next iy
        ' Bounds are refitted to the restored element selection.
        InitFlag = 0
        Call InitDrawExe()
    End Sub

    Private Sub DrawFocusRect2()
        Dim XYfocus As Rectangle
        Dim XY1, XY2 As Point

        ' The corners are ordered so that width and height are never negative.
        If Xmouse(1) <= Xmouse(2) Then
            XY1.X = Xmouse(1)
            XY2.X = Xmouse(2)
        Else
            XY1.X = Xmouse(2)
            XY2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            XY1.Y = Ymouse(1)
            XY2.Y = Ymouse(2)
        Else
            XY1.Y = Ymouse(2)
            XY2.Y = Ymouse(1)
        End If
        ' DrawReversibleFrame works in screen coordinates. Drawing the same frame a second time
        ' restores the pixels, which is how MouseMove erases the previous frame.
        XY1 = PictureBox1.PointToScreen(XY1)
        XY2 = PictureBox1.PointToScreen(XY2)
        XYfocus.X = XY1.X
        XYfocus.Y = XY1.Y
        XYfocus.Width = XY2.X - XY1.X
        XYfocus.Height = XY2.Y - XY1.Y
        ControlPaint.DrawReversibleFrame(XYfocus, Color.DarkGray, FrameStyle.Dashed)
        '
    End Sub
    '
    Private Sub MousePointDisp(ByRef gr As Graphics) 'マウス位置での変位表示
        Dim sbuf As String
        Dim k, i, j As Integer
        Dim xx, yy, r2, dx, dy As Single
        Dim dlab(2) As Single
        Dim p As New System.Drawing.Pen(Color.Purple)
        Dim font As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        '
        p.Width = 3
        ' KmousePoint is the picked node number; its two Tdisp components are shown.
        j = KmousePoint
        For i = 1 To 2
            dlab(i) = Tdisp(j, i)
        Next i
        xx = Xnew(j)
        yy = Ynew(j)
        Call XYCalc2(Kaxis, xx, yy)
        ' Circle of radius 8 centred on the node's converted deformed position.
        r2 = 8
        dx = 2 * r2
        p.DashStyle = Drawing2D.DashStyle.Solid
        gr.DrawEllipse(p, xx - r2, yy - r2, dx, dx)
        ' The label starts at the circle's left edge.
        xx = xx - r2
        ' Within 121 pixels of the right limit, the label moves left by 7 pixels per character of
        ' the longer number plus 3. For example, a longest Str length of 9 puts it at Xupper - 84,
        ' if that is further left.
        If Xupper - xx < 121 Then
            i = Len(Str(dlab(1)))
            k = Len(Str(dlab(2)))
            If k > i Then i = k
            dx = Xupper - 7 * (3 + i)
            If dx < xx Then
                xx = dx
            End If
        End If
        '
        dx = 0.5 * (XaxisMax + XaxisMin) : dy = 0.5 * (YaxisMax + YaxisMin)
        Call XYCalc2(Kaxis, dx, dy)
        dx = yy
        ' A node with smaller y than the centre gets the label 42 pixels above the circle, or
        ' below it if that would go under 10. Other nodes get it below, or above if 50 pixels
        ' would pass Yupper.
        If yy < dy Then
            yy = dx - r2 - 42
            If yy < 10 Then
                yy = dx + r2 + 5
            End If
        Else
            yy = dx + r2 + 5
            If yy + 50 > Yupper Then
                yy = dx - r2 - 42
            End If
        End If
        ' Total displacement is the vector length: components 3 and 4 give 5.
        r2 = Sqrt(dlab(1) ^ 2 + dlab(2) ^ 2)
        sbuf = "全δ" + Str(r2) + vbCrLf
        sbuf = sbuf + "δX " + Str(dlab(1)) + vbCrLf
        sbuf = sbuf + "δY " + Str(dlab(2)) + vbCrLf
        '
        dx = xx - 1 : dy = yy
        gr.DrawString(sbuf, font, Brushes.White, dx, dy)
        dx = xx + 1
        gr.DrawString(sbuf, font, Brushes.White, dx, dy)
        dx = xx : dy = yy - 1
        gr.DrawString(sbuf, font, Brushes.White, dx, dy)
        dy = yy + 1
        gr.DrawString(sbuf, font, Brushes.White, dx, dy)
        gr.DrawString(sbuf, font, Brushes.Purple, xx, yy)
    End Sub
    '
    Private Sub InitDrawExe()
        Dim g As Graphics '
        '
        PictureBox1.Image = PicImage  '描画保存用
        g = Graphics.FromImage(PictureBox1.Image)
        g.Clear(Color.White)
        DrawExecute(g)                               '指定要素の表示
        DrawRatio = 1.0
        InitFlag = 1
        Xmove = 0 : Ymove = 0
        g.Dispose()
        Application.DoEvents()
        '
    End Sub
    '
    Private Sub InitialDraw(ByVal gr As Graphics,
                  ByVal icheck As Integer,
                  ByVal k1 As Integer, ByVal k2 As Integer)
        '初期の要素図の描画
        Dim k, node, klast As Integer
        Dim xa, ya As Single
        Dim xx(2), yy(2) As Single

        For k = k1 To k2
            If KdrawElem(k) <= 0 Then Continue For
            For klast = 1 To 2
                node = NNelem(k, klast)
                ' Undeformed coordinates go through the same XYCalc2 as the deformed ones, so both
                ' shapes share one scale; they use the 1-pixel stock black pen.
                xa = X(node)
                ya = Y(node)
                Call XYCalc2(icheck, xa, ya)
                xx(klast) = xa
                yy(klast) = ya
            Next klast
            gr.DrawLine(Pens.Black, xx(1), yy(1), xx(2), yy(2))
        Next k

    End Sub
    '
    Private Sub ParamDisp()
        '
        TextBox1.Text = LTrim(Str(KnumSize))
        TextBox2.Text = LTrim(Str(LineWidth))
        If KdispENum = 0 Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If KdispPNum = 0 Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
    End Sub
    '
    Private Sub ParamInp()
        'パラメータ入力

        KnumSize = Val(TextBox1.Text)
        LineWidth = Val(TextBox2.Text)
        If LineWidth < 1 Then
            LineWidth = 1
        ElseIf LineWidth > 3 Then
            LineWidth = 3
        End If
        If CheckBox1.Checked = True Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If
        If CheckBox2.Checked = True Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If
        '
    End Sub
    '
    Private Sub ReDrawExe()
        Dim tbitmap, gr As Graphics
        Dim w, h As Integer
        '
        '*** 背景での描画
        tbitmap = Graphics.FromImage(PictureBox1.Image)
        tbitmap.Clear(Color.White)
        Call DrawExecute(tbitmap)    '指定要素の表示
        tbitmap.Dispose()
        '*** エリア表示
        gr = PictureBox1.CreateGraphics()
        w = CInt(DrawRatio * PicImage.Width)
        h = CInt(DrawRatio * PicImage.Height)
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, w, h)
        gr.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object,
             ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        Dim kbuf As Integer
        Dim x0, y0, x1, y1 As Single
        Select Case e.Button

            Case MouseButtons.Left
                '*** 画像拡大のためのフォーカスボックスの表示
                If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    ' Xms and Yms keep the press point, the fixed corner of the frame. A click
                    ' without a drag gives a frame of no size.
                    Xmb = e.X : Ymb = e.Y : Xms = Xmb : Yms = Ymb
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    ' Only a press strictly inside the box starts a drag; KmouseDrag 1 means no
                    ' frame is shown yet.
                    KmouseDrag = 1
                End If
                Exit Sub

            Case MouseButtons.Middle
                'マウス中ボタン
                If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    '*** マウス位置から描画領域基準への座標変換
                    ' A press without a move commits no pan on release.
                    Xm0 = e.X : Ym0 = e.Y : Xm1 = Xm0 : Ym1 = Ym0
                End If
                Exit Sub
            ' The right button falls through to the node pick below.
            Case MouseButtons.Right
                '
                '
            Case Else
                Exit Sub
        End Select
        '
        x1 = (e.X - Xmove) / DrawRatio
        y1 = (e.Y - Ymove) / DrawRatio
        Call MouseCalc(x1, x0, y1, y0)
        ' The converted point from MouseCalc is searched among elements KE1..KE2 against the
        ' deformed positions. The result becomes KmousePoint, and ReDrawExe draws the marker only
        ' when it is positive.
        Call MousePointSearch(KE1, KE2, kbuf, x0, y0, Xnew, Ynew)
        KmousePoint = kbuf
        Call ReDrawExe()
        '
    End Sub
    '
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object,
            ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        '中ボタンによる移動、拡大・縮小のためのマウスイベントを捉える準備
        PictureBox1.Select()
    End Sub
    '
    Private Sub PictureBox1_MouseMove(ByVal sender As Object,
              ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        Dim k, icheck As Integer
        Dim fx, fy As Single

        If e.Button = MouseButtons.Left Then
            '*** マウス左 ***
            If e.X <> Xmb Or e.Y <> Ymb Then   '最後の点はマウスアップの時に座標セット
                If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    ' A frame is already visible, so drawing it again erases it before the new one
                    ' is drawn.
                    If KmouseDrag > 1 Then
                        '描き直しの場合、最後のフォーカスを消去する
                        Call DrawFocusRect2()
                        KmouseDrag = 1
                    End If
                    Xmb = e.X : Ymb = e.Y
                    Xmouse(1) = Xms
                    Ymouse(1) = Yms
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    ' * 座標の逆順位置関係の修正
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
                    XYfocus.X = CInt(Xmouse(1))
                    XYfocus.Y = CInt(Ymouse(1))
                    XYfocus.Width = CInt(Xmouse(2) - Xmouse(1))      'フォーカス用のサイズセット
                    XYfocus.Height = CInt(Ymouse(2) - Ymouse(1))
                    Call DrawFocusRect2()             'フォーカスの表示
                    KmouseDrag = 2
                    Exit Sub
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            '*** マウス中ボタン（移動） ***
            icheck = 5
            ' The move must be more than 5 pixels from both the press point and the last accepted
            ' point, so small jitter causes no repaint.
            If (Abs(e.X - Xm0) > icheck Or Abs(e.Y - Ym0) > icheck) And (Abs(e.X - Xm1) > icheck Or Abs(e.Y - Ym1) > icheck) Then
                If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    Xm1 = e.X : Ym1 = e.Y
                    ' This is only a preview, and Xmove itself changes on release. With Xmove 20,
                    ' a press at 100 and the mouse at 130, the image is drawn at 50.
                    fx = Xmove + Xm1 - Xm0
                    fy = Ymove + Ym1 - Ym0
                    Dim w, h As Integer
                    Dim gr As Graphics = PictureBox1.CreateGraphics()
                    w = CInt(DrawRatio * PicImage.Width)
                    h = CInt(DrawRatio * PicImage.Height)
                    gr.Clear(Color.White)
                    gr.DrawImage(PicImage, fx, fy, w, h)
                    gr.Dispose()
                End If
            End If
        End If
        '
    End Sub
    '
    Private Sub PictureBox1_MouseUp(ByVal sender As Object,
            ByVal e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim k1 As Integer
        Dim bufkdraw As Integer()
        Dim kmb, kdA, kdE As Integer
        Dim xa, ya, xb, yb As Single
        Dim gr As Graphics

        If e.Button = MouseButtons.Left Then
            gr = PictureBox1.CreateGraphics()
            kmb = 0
            ' Erases the frame before the question box appears.
            DrawFocusRect(gr)   'フォーカスの消去
            xa = Xmouse(1) : ya = Ymouse(1)
            xb = Xmouse(2) : yb = Ymouse(2)
            If MsgBox("選択領域を拡大しますか？", vbYesNo, "画像の拡大") = vbYes Then
                '
                Xmouse(1) = (xa - Xmove) / DrawRatio
                Ymouse(1) = (ya - Ymove) / DrawRatio
                Xmouse(2) = (xb - Xmove) / DrawRatio
                Ymouse(2) = (yb - Ymove) / DrawRatio
                Call MouseCalc2()
                kdA = KE1 : kdE = KE2
                ' Backs up the flags for KE1..KE2 so a failed search can be undone.
                ReDim bufkdraw(Nelem)
                For k1 = kdA To kdE
                    bufkdraw(k1) = KdrawElem(k1)
                Next k1
                ' ElemSearch may change KE1, KE2 and the flags; KE1 below 1 means no element lies
                ' in the frame.
                Call ElemSearch(KE1, KE2, Xnew, Ynew) '選択要素の検索
                If KE1 < 1 Then
                    MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, _
                                       "操作エラー")
                    KE1 = kdA : KE2 = kdE
                    For k1 = kdA To kdE
                        KdrawElem(k1) = bufkdraw(k1)
                    Next k1
                Else
                    kmb = 1
                End If
            End If
            ' A declined or empty zoom repaints the current view. A successful zoom takes a new
            ' history slot, refits bounds to the selection, makes a fresh bitmap and resets the
            ' zoom.
            If kmb = 0 Then
                Call ReDrawExe()
            Else
                Nstore = Nstore + 1
                KmouseDrag = 0
                InitFlag = 0
                KmousePoint = 0
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)    '画像
                Call InitDrawExe()
            End If
            KmouseDrag = 0
            gr.Dispose()
        ElseIf e.Button = MouseButtons.Middle Then
            '*** マウス中ボタン（移動終了）
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0

        End If
        '
    End Sub
    '
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object,
               ByVal e As MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim w, h, m, n As Integer
        Dim ratio0, ratio1 As Single
        Dim gr As Graphics

        If e.Delta = 0 Then Exit Sub
        '*** マウス中ボタン（スクロール）
        m = CInt(e.X - Xmove) : n = CInt(e.Y - Ymove)
        gr = PictureBox1.CreateGraphics()
        If e.Delta > 0 Then
            ' The factors are not reciprocal: one notch in and one out leaves 1.1 × 0.9 = 0.99.
            ratio1 = 1.1
        Else
            ratio1 = 0.9
        End If
        ratio0 = DrawRatio
        DrawRatio = ratio1 * ratio0
        Xmove = e.X - ratio1 * m
        Ymove = e.Y - ratio1 * n
        w = CInt(DrawRatio * PicImage.Width)
        h = CInt(DrawRatio * PicImage.Height)
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, w, h)
        gr.Dispose()
        '
    End Sub
    '
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object,
               ByVal ev As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '描画の印刷
        Dim gr As Graphics = ev.Graphics
        Dim sbuf As String
        Dim fnt12 As New Font("ＭＳ ゴシック", 12)
        Dim fnt10 As New Font("ＭＳ ゴシック", 10)
        Dim sb As Brush = New SolidBrush(Color.Black)

        ' Text lines sit at y 20 to 100, and the image is scaled to 600x450 at (20,120) whatever
        ' the box size.
        gr.DrawString(Title, fnt12, sb, 20, 20)
        gr.DrawString(Lab7Buf, fnt10, sb, 20, 40)
        gr.DrawString(Lab4Buf, fnt10, sb, 20, 60)
        ' Kaxis > 0 adds the rotated-view note, the same condition that shows Label3.
        If Kaxis > 0 Then
            sbuf = "    ＜右直角回転で表示＞"
            gr.DrawString(sbuf, fnt10, sb, 20, 80)
        End If
        sbuf = "変位作画の倍率" + Str(DispRatio)
        gr.DrawString(sbuf, fnt10, sb, 20, 100)
        gr.DrawImage(PictureBox1.Image, 20, 120, 600, 450)
    End Sub
    '
    Private Sub BarsVRPos6_KeyPress(ByVal sender As Object,
                  ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Esc (character 27) acts only while a marker is shown. ReDrawExe keeps the zoom, and with
        ' KmousePoint 0 this draw also rewrites the current history slot.
        If e.KeyChar = Chr(27) And KmousePoint > 0 Then
            KmousePoint = 0
            Call ReDrawExe()
        End If
        '
    End Sub
    '
    Private Sub BarsVRPos6_Load(ByVal sender As Object,
                  ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ReDim Xmouse(2), Ymouse(2)
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
        Else
            Me.SetDesktopBounds(0, 0, 792, 603)
            PictureBox1.Size = New Size(600, 450)
        End If
        Label1.Text = Title
        If Kaxis > 0 Then
            Label3.Visible = True
        Else
            Label3.Visible = False
        End If
        '
        LineWidth = 1
        Call ParamDisp()
        '*** 描画比の設定 ***
        Call DispRateSet(DispRatio, Tdisp)
        ' The value DispRateSet gives is shown for editing; Button7 applies changes.
        TextBox3.Text = Str(DispRatio)
        ' Xnew and Ynew are sized to Npoint before AxisSet is called with Tdisp.
        ReDim Xnew(Npoint), Ynew(Npoint)
        Call AxisSet(Tdisp)
        Kstruct = 1
        Button8.Text = "構造図消去"
        ' Nine history slots, starting at slot 0.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        ' The margins must be set before the bitmap is made and the first draw runs.
        Call DrawAreaSet()  'ピクチャーボックス設定
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)    '画像
        Call InitDrawExe()
    End Sub
    '
    Private Sub BarsVRPos6_ResizeEnd(ByVal sender As Object,
      ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        '
        If InitFlag > 0 Then
            ' Acts only after the first draw, and enforces a minimum window size of 792x603.
            If Me.Width < 792 Then
                Me.Width = 792
            End If
            If Me.Height < 603 Then
                Me.Height = 603
            End If
            ' The box always takes the client area less the margins here, whatever Kscreen is.
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
            If Kaxis > 0 Then
                Label3.Visible = True
            Else
                Label3.Visible = False
            End If
            ' InitFlag 0 makes DrawExecute refit bounds to the new area; DrawAreaSet runs before
            ' it for the same reason.
            InitFlag = 0
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)    '画像
            PictureBox1.Image = PicImage
            Dim g As Graphics = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()  'ピクチャーボックス設定
            g.Clear(Color.White)
            DrawExecute(g)  '指定要素の表示
            ' Zoom and pan are reset because the new bitmap shows the whole view.
            DrawRatio = 1.0
            Xmove = 0 : Ymove = 0
            g.Dispose()
            InitFlag = 1
        End If
        '
    End Sub
    '
    Private Sub Button7_Click(ByVal sender As System.Object,
                 ByVal e As System.EventArgs) Handles Button7.Click
        '
        DispRatio = Val(TextBox3.Text)
        Call AxisSet(Tdisp)
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        Call InitDrawExe()
        '
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object,
                    ByVal e As System.EventArgs) Handles Button8.Click
        '
        If Kstruct = 0 Then
            Kstruct = 1
            Button8.Text = "構造図消去"
        Else
            Kstruct = 0
            Button8.Text = "構造図作画"
        End If
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        Call InitDrawExe()
        '
    End Sub

End Class
