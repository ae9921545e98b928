''' <summary>
''' Draws a bar model into an off-screen bitmap shown in PictureBox1: its elements, node, element
''' and material numbers, restraints, springs and loads. The user can zoom and pan the picture, pick
''' an element and step back through earlier views. Every redraw of the bitmap goes through
''' DrawExecute, which reads the check boxes through ParamInp and recomputes the axis limits only
''' while InitFlag is 0. It then saves the view settings in slot Nstore of nine history arrays.
''' Actions that make a new view raise Nstore before drawing, and Button5 lowers it and restores
''' that slot. Wheel zoom and middle-button pan only repaint the bitmap onto the control, scaled by
''' DrawRatio and shifted by Xmove and Ymove, so mouse positions are mapped back through these
''' before MouseCalc turns them into model coordinates.
''' </summary>
Public Class BarsDraw
    Private PicImage As Bitmap ' PictureBox上の描画イメージ（実体）
    ''' <summary>
    ''' InitFlag 0 makes the next DrawExecute recompute the axis limits, and the draw routines set
    ''' it back to 1. KmouseDrag is 0 when idle, 1 after a left press and 2 while a dashed frame is
    ''' on screen. Nstore is the current history slot, from 0 to 8.
    ''' </summary>
    Private InitFlag, KdispBound, KdispENum, KdispEP1, KdispLoad As Integer
    Private KdispMNum, KdispPNum, KdispSpring, KmouseDrag, Nstore As Integer
    ''' <summary>
    ''' DrawRatio, Xmove and Ymove give the scale and offset at which the bitmap is painted on the
    ''' control. Xm0, Ym0 and Xm1, Ym1 are the middle-button press point and the last preview point.
    ''' Xmb, Ymb and Xms, Yms track the left drag.
    ''' </summary>
    Private DrawRatio, Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xms, Yms, Xmove, Ymove As Single
    Private XYfocus As Rectangle
    ''' <summary>
    ''' Each history array has nine slots, indexed 0 to 8 by Nstore. KdrawStore is indexed by slot
    ''' and element number and is sized in BarsDraw_Load.
    ''' </summary>
    Private KdispBStore(8), KdispEP1Store(8), KdispEStore(8), KdispLStore(8) As Integer
    Private KdispMStore(8), KdispPStore(8), KdispSpStore(8), KdrawStore(,) As Integer
    Private KE1Store(8), KE2Store(8), KelemLoad(), KmouseEStore(8) As Integer
    ''' <summary>
    ''' KpointBound holds 1 for a restrained point and 2 for a spring point. KpointLoad and
    ''' KelemLoad mark loaded points and elements. CondSet fills them.
    ''' </summary>
    Private KpointBound(), KpointLoad(), KsizeStore(8) As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Printing goes through PrintDocument1_PrintPage, which prints the picture as it was last
        ' drawn into the bitmap, not the zoomed or panned screen view.
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim k As Integer
        ' Shows every element again and redraws with InitFlag 0, so the axis limits fit the whole
        ' model. The new view is stored in the next history slot.
        KE1 = 1 : KE2 = Nelem
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next
        Nstore = Nstore + 1
        InitFlag = 0 : InitDrawExe()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Applies the current check-box settings and number size in a new history slot. The axis
        ' limits are kept because InitFlag is left as the last draw set it.
        Nstore = Nstore + 1
        InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim k1 As Integer
        ' Undo goes back one slot and restores that slot's range, flags, highlighted element and
        ' font size. ParamDisp shows the restored flags in the check boxes so that ParamInp reads
        ' them back during the redraw, and the redraw stores them again in the same slot.
        If Nstore > 0 Then
            Nstore = Nstore - 1
            KE1 = KE1Store(Nstore) : KE2 = KE2Store(Nstore)
            KdispEP1 = KdispEP1Store(Nstore) : KdispENum = KdispEStore(Nstore)
            KdispPNum = KdispPStore(Nstore) : KdispMNum = KdispMStore(Nstore)
            KmouseElem = KmouseEStore(Nstore) : KnumSize = KsizeStore(Nstore)
            KdispBound = KdispBStore(Nstore) : KdispLoad = KdispLStore(Nstore)
            KdispSpring = KdispSpStore(Nstore) : ParamDisp()
            For k1 = KE1 To KE2 : KdrawElem(k1) = KdrawStore(Nstore, k1) : Next
            InitFlag = 0 : InitDrawExe()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Switches between filling the screen working area and a fixed 808 by 620 window. The
        ' bitmap is rebuilt at the new picture box size before redrawing.
        If Kscreen = 0 Then Kscreen = 1 Else Kscreen = 0
        OptFileOut()
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 192, Me.ClientSize.Height - 132)
        Else
            Me.SetDesktopBounds(0, 0, 808, 620)
            PictureBox1.Size = New Size(600, 450)
        End If
        DrawAreaSet() : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) : InitDrawExe()
    End Sub

    ''' <summary>
    ''' Builds the marker flags from the restraint, spring, force and surface-load lists. Springs
    ''' are handled after restraints, so a point in both lists ends up as 2 and is drawn only as a
    ''' spring.
    ''' </summary>
    Private Sub CondSet()
        Dim k, kp As Integer
        If Nbound > 0 Then
            For k = 1 To Nbound : kp = Nrest(k) : KpointBound(kp) = 1 : Next
        End If
        If Nspring > 0 Then
            For k = 1 To Nspring : kp = KPspring(k, 1) : KpointBound(kp) = 2 : Next
        End If
        If Nforce > 0 Then
            For k = 1 To Nforce : kp = KPforce(k) : KpointLoad(kp) = 1 : Next
        End If
        If Nsurf > 0 Then
            For k = 1 To Nsurf : kp = KEsurf(k) : KelemLoad(kp) = 1 : Next
        End If
    End Sub

    ''' <summary>
    ''' Sets kh to 1 when (xb, yb) lies within the extent of the bar from (x1, y1) to (x2, y2) and
    ''' closer to its line than a tenth of its length, and returns that distance in h. Example with
    ''' the bar from (0,0) to (10,0) and the point (5,0.5): a is 0 and eps is 1, so only the x test
    ''' applies; cx = -25 passes, h = 0.5 and 0.5/10 &lt; 0.1, so kh = 1. The point (5,2) gives h =
    ''' 2 and kh = 0.
    ''' </summary>
    Private Sub DistCalc(ByRef kh As Integer, ByRef h As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal xb As Single, ByVal yb As Single)
        Dim a, b, pa, eps, cx, cy, bz As Single
        pa = 0.1 : kh = 0 : h = 0
        ' cx or cy is positive only when both ends lie on the same side of xb or yb, that is, when
        ' the point is outside the bar's x or y span.
        cx = (x1 - xb) * (x2 - xb) : cy = (y1 - yb) * (y2 - yb)
        a = y2 - y1 : b = -(x2 - x1)
        ' For a nearly horizontal bar (small a) only the x span is tested, and for a nearly
        ' vertical bar only the y span, because the other span is almost zero wide. Otherwise the
        ' point must lie inside both spans. An early exit leaves kh and h at 0.
        bz = Math.Sqrt(a * a + b * b) : eps = pa * bz
        If Math.Abs(a) < eps Then
            If cx > 0 Then Exit Sub
        ElseIf Math.Abs(b) < eps Then
            If cy > 0 Then Exit Sub
        ElseIf (cx > 0) Or (cy > 0) Then
            Exit Sub
        End If
        ' The line is a*x + b*y + cx = 0, which holds at (x1, y1), so h is the perpendicular
        ' distance from the point to the line.
        cx = -b * y1 - a * x1 : h = Math.Abs(a * xb + b * yb + cx) / Math.Sqrt(a * a + b * b)
        If h / bz < pa Then kh = 1
    End Sub

    Private Sub DrawAreaSet()
        ' Leaves a 40-pixel margin on each side. A 600 by 450 box gives x from 40 to 560 and y
        ' from 40 to 410.
        Xlower = 40 : Xupper = PictureBox1.Width - 40
        Ylower = 40 : Yupper = PictureBox1.Height - 40
    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim ch As String
        Dim view, k, k1, kp, kx, kspr, kind, kdr, kv As Integer
        Dim vr(3) As Integer : Dim vp(), vq() As Single
        Dim ax, ay, azz, ar, bx, by, xl As Single, xs As Single
        ReDim vp(2), vq(2) : Dim br As Single
        ' The marker arrays are rebuilt only when KmouseDchange is set. KpointLoad and KelemLoad
        ' are allocated only when forces or surface loads exist, and the drawing tests below check
        ' Nforce or Nsurf with AndAlso before indexing them.
        If KmouseDchange > 0 Then
            ReDim KpointBound(Npoint) : If Nforce > 0 Then ReDim KpointLoad(Npoint)
            If Nsurf > 0 Then ReDim KelemLoad(Nelem)
            CondSet() : KmouseDchange = 0
        End If
        ParamInp()
        ' A number-size box that is empty or not positive falls back to 8. The bold labels use
        ' about 1.2 times that size, giving 10.1 for 8.
        If KnumSize < 1 Then KnumSize = 8
        KnumSb = KnumSize * 1.2 + 0.5
        Dim pt, pu As Point, kfn As Font = New Font("ＭＳ ゴシック", KnumSize)
        Dim kfm As Font = New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim kfg As Font = New Font("ＭＳ ゴシック", 10)
        Dim br1 As Brush = New SolidBrush(Color.Black)
        Dim br2 As Brush = New SolidBrush(Color.Violet)
        Dim pen1 As Pen = New Pen(Color.Black, 3)
        ax = gr.DpiX : ay = gr.DpiY : ar = Xupper - Xlower : br = Yupper - Ylower
        ' Axis limits are refitted to elements KE1 to KE2 only on a fresh draw. Otherwise the
        ' previous limits are kept, so redraws keep the same scale.
        If InitFlag = 0 Then
            azz = 1.2 : AxisCheck(view, KE1, KE2, azz, XaxisMin, XaxisMax, YaxisMin, YaxisMax, X, Y)
        End If
        DrawScale(Kaxis, ax, ay, ar, br, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        ch = "X座標 " & Str(XaxisMin) & "～" & Str(XaxisMax)
        ch = ch & "    Y座標 " & Str(YaxisMin) & "～" & Str(YaxisMax)
        If Kaxis > 0 Then
            ch = ch & "      ＜右直角回転で表示＞"
        End If
        gr.DrawString(ch, kfg, br1, 10, 10)
        For k = KE1 To KE2
            If KdrawElem(k) > 0 Then
                ' vr(1), vr(2) and vr(3) switch on node, element and material labels. The element
                ' picked with the right button always gets all three.
                If (KdispPNum > 0) Or (k = KmouseElem) Then
                    vr(1) = 1
                Else
                    vr(1) = 0
                End If
                If (KdispENum > 0) Or (k = KmouseElem) Then
                    vr(2) = 1
                Else
                    vr(2) = 0
                End If
                If (KdispMNum > 0) Or (k = KmouseElem) Then
                    vr(3) = 1
                Else
                    vr(3) = 0
                End If
                For k1 = 1 To 2
                    ' Each end point is moved to screen coordinates in place by XYCalc2, and vp
                    ' and vq keep both ends for the bar line drawn after the loop.
                    kp = NNelem(k, k1) : ax = X(kp) : ay = Y(kp)
                    XYCalc2(Kaxis, ax, ay)
                    vp(k1) = ax : vq(k1) = ay
                    If vr(1) > 0 Then
                        ch = LTrim(Str(kp)) : gr.DrawString(ch, kfn, br1, ax, ay)
                    End If
                    If (KdispBound > 0) AndAlso (KpointBound(kp) = 1) Then
                        xs = 4 : xl = 2 * xs : gr.DrawEllipse(Pens.Green, ax - xs, ay - xs, xl, xl)
                    End If
                    If (KdispLoad > 0) And (Nforce > 0) AndAlso (KpointLoad(kp) > 0) Then
                        xs = 6 : xl = 2 * xs : gr.DrawEllipse(Pens.Red, ax - xs, ay - xs, xl, xl)
                    End If
                    If (KdispSpring > 0) AndAlso (KpointBound(kp) = 2) Then
                        xs = 4 : xl = 2 * xs : gr.DrawEllipse(Pens.Blue, ax - xs, ay - xs, xl, xl)
                        xs = 8 : xl = 2 * xs : gr.DrawEllipse(Pens.Blue, ax - xs, ay - xs, xl, xl)
                        ' Only the first spring that starts at this point is drawn, because of the
                        ' Exit For. A second point of 0 draws only the double circle.
                        For kspr = 1 To Nspring
                            If KPspring(kspr, 1) = kp Then
                                kx = KPspring(kspr, 2)
                                If kx > 0 Then
                                    bx = X(kx) : by = Y(kx) : XYCalc2(Kaxis, bx, by)
                                    pt.X = bx : pt.Y = by : pu.X = ax : pu.Y = ay
                                    gr.DrawLine(Pens.Blue, pt, pu)
                                    gr.DrawEllipse(Pens.Blue, bx - xs, by - xs, xl, xl)
                                    xs = 4 : xl = 2 * xs : gr.DrawEllipse(Pens.Blue, bx - xs, by - xs, xl, xl)
                                End If
                                Exit For
                            End If
                        Next
                    End If
                Next
                gr.DrawLine(Pens.Black, vp(1), vq(1), vp(2), vq(2))
                ' KindElem 1 marks both ends with a cyan circle at 5 percent of the length from
                ' the end, 3 marks only the first end, 4 only the second, and other kinds mark
                ' neither.
                If Ntype = 3 Then
                    kind = KindElem(k)
                    If (kind = 1) Or (kind = 3) Then
                        ax = 0.95 * vp(1) + 0.05 * vp(2)
                        ay = 0.95 * vq(1) + 0.05 * vq(2)
                        xs = 3 : xl = 2 * xs
                        gr.DrawEllipse(Pens.Cyan, ax - xs, ay - xs, xl, xl)
                    End If
                    If (kind = 1) Or (kind = 4) Then
                        ax = 0.05 * vp(1) + 0.95 * vp(2)
                        ay = 0.05 * vq(1) + 0.95 * vq(2)
                        xs = 3 : xl = 2 * xs
                        gr.DrawEllipse(Pens.Cyan, ax - xs, ay - xs, xl, xl)
                    End If
                End If
                ' A small dot one tenth of the way from the first node shows which end the element
                ' starts at.
                If KdispEP1 > 0 Then
                    ax = 0.9 * vp(1) + 0.1 * vp(2)
                    ay = 0.9 * vq(1) + 0.1 * vq(2)
                    xs = 2 : xl = 2 * xs
                    gr.DrawEllipse(Pens.Black, ax - xs, ay - xs, xl, xl)
                End If
                ' A surface-loaded element is drawn again over its black line with the 3-pixel pen
                ' in red.
                If (KdispLoad > 0) And (Nsurf > 0) AndAlso (KelemLoad(k) > 0) Then
                    pen1.Color = Color.FromArgb(255, 0, 0)
                    gr.DrawLine(pen1, vp(1), vq(1), vp(2), vq(2))
                End If
                If vr(2) > 0 Then
                    ' Element numbers sit one third along the bar from the first end and material
                    ' numbers two thirds along, so the two labels do not overlap.
                    ax = 0.67 * vp(1) + 0.33 * vp(2)
                    ay = 0.67 * vq(1) + 0.33 * vq(2)
                    ch = Str(k)
                    gr.DrawString(LTrim(ch), kfm, br1, ax, ay)
                End If
                If vr(3) > 0 Then
                    ax = 0.33 * vp(1) + 0.67 * vp(2)
                    ay = 0.33 * vq(1) + 0.67 * vq(2)
                    ch = Str(NumMat(k))
                    gr.DrawString(LTrim(ch), kfm, br2, ax, ay)
                End If
            End If
        Next
        ' When more than nine views have been stored, slots 1 to 8 move down one place, the oldest
        ' view is dropped, and the current view goes into slot 8.
        If Nstore > 8 Then
            Nstore = 8
            For k = 1 To Nstore
                kv = k - 1
                For kdr = 1 To Nelem : KdrawStore(kv, kdr) = KdrawStore(k, kdr) : Next
                KE1Store(kv) = KE1Store(k) : KE2Store(kv) = KE2Store(k)
                KdispEP1Store(kv) = KdispEP1Store(k) : KdispEStore(kv) = KdispEStore(k)
                KdispPStore(kv) = KdispPStore(k) : KdispMStore(kv) = KdispMStore(k)
                KmouseEStore(kv) = KmouseEStore(k) : KsizeStore(kv) = KsizeStore(k)
                KdispBStore(kv) = KdispBStore(k) : KdispLStore(kv) = KdispLStore(k)
                KdispSpStore(kv) = KdispSpStore(k)
            Next
        End If
        ' Saves the view just drawn in slot Nstore. KdrawStore is written only for KE1 to KE2,
        ' which is also the range Button5 restores.
        For k = KE1 To KE2 : KdrawStore(Nstore, k) = KdrawElem(k) : Next
        KE1Store(Nstore) = KE1 : KE2Store(Nstore) = KE2 : KdispEP1Store(Nstore) = KdispEP1
        KdispEStore(Nstore) = KdispENum : KdispPStore(Nstore) = KdispPNum
        KdispMStore(Nstore) = KdispMNum : KmouseEStore(Nstore) = KmouseElem
        KsizeStore(Nstore) = KnumSize : KdispBStore(Nstore) = KdispBound
        KdispLStore(Nstore) = KdispLoad : KdispSpStore(Nstore) = KdispSpring
        kfn.Dispose() : kfm.Dispose() : kfg.Dispose() : br1.Dispose() : br2.Dispose() : pen1.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub DrawFocusRect2()
        Dim pa As Point, pc As Point, qx As Rectangle
        ' Sorts the corners so the rectangle has a positive width and height, then converts them
        ' to screen coordinates. DrawReversibleFrame works in screen coordinates, and drawing the
        ' same frame a second time removes it.
        If Xmouse(1) <= Xmouse(2) Then
            pa.X = Xmouse(1) : pc.X = Xmouse(2)
        Else
            pa.X = Xmouse(2) : pc.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            pa.Y = Ymouse(1) : pc.Y = Ymouse(2)
        Else
            pa.Y = Ymouse(2) : pc.Y = Ymouse(1)
        End If
        pa = PictureBox1.PointToScreen(pa) : pc = PictureBox1.PointToScreen(pc)
        qx.X = pa.X : qx.Y = pa.Y : qx.Width = pc.X - pa.X : qx.Height = pc.Y - pa.Y
        ControlPaint.DrawReversibleFrame(qx, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    ''' <summary>
    ''' Returns in kx the drawn element between k1 and k2 that DistCalc accepts and that has the
    ''' smallest distance to the model point (xb, yb), or 0 if none is accepted. kz marks that a
    ''' first candidate has been found, so e is valid before it is compared.
    ''' </summary>
    Private Sub MouseElemSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kx As Integer, ByVal xb As Single, ByVal yb As Single)
        Dim k, kp, k1x, kz, kx1 As Integer, h, e As Single
        Dim xx1, yy1, xx2, yy2 As Single
        kx = 0 : kz = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                k1x = 0
                kp = NNelem(k, 1) : xx1 = X(kp) : yy1 = Y(kp)
                kp = NNelem(k, 2) : xx2 = X(kp) : yy2 = Y(kp)
                Call DistCalc(kx1, h, xx1, yy1, xx2, yy2, xb, yb)
                If kx1 > 0 Then
                    If kz = 0 Then
                        k1x = 1
                    Else
                        If h < e Then k1x = 1
                    End If
                    If k1x > 0 Then kz = 1 : kx = k : e = h
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes the shared bitmap the picture box image, draws it from scratch and resets zoom and
    ''' pan. InitFlag then becomes 1, so later draws keep the axis limits.
    ''' </summary>
    Private Sub InitDrawExe()
        PictureBox1.Image = PicImage
        Dim kgr As Graphics = Graphics.FromImage(PictureBox1.Image)
        kgr.Clear(Color.White) : DrawExecute(kgr)
        DrawRatio = 1 : InitFlag = 1 : Xmove = 0 : Ymove = 0
        kgr.Dispose() : Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Turns a bitmap pixel position into model coordinates. Cfix below 1 scales the vertical term,
    ''' otherwise the horizontal one, and a nonzero Kaxis swaps the axes for the rotated display.
    ''' Example with Kaxis 0, Cfix 1, Xlower 40, XYscale 2, XaxisMin 0 and xa 140: xb = 100 / 2 =
    ''' 50.
    ''' </summary>
    Private Sub MouseCalc(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)
        If Cfix < 1 Then
            If Kaxis = 0 Then
                xb = (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
            Else
                xb = (ya - Ylower) / XYscale / Cfix + XaxisMin
                yb = (xa - Xlower) / XYscale + YaxisMin
            End If
        Else
            If Kaxis = 0 Then
                xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale + YaxisMin
            Else
                xb = (ya - Ylower) / XYscale + XaxisMin
                yb = Cfix * (xa - Xlower) / XYscale + YaxisMin
            End If
        End If
    End Sub

    Private Sub ParamDisp()
        TextBox1.Text = Str(KnumSize)
        If KdispENum = 0 Then CheckBox3.Checked = False Else CheckBox3.Checked = True
        If KdispPNum = 0 Then CheckBox4.Checked = False Else CheckBox4.Checked = True
        ' When the material flag is set, this line also clears KdispENum. CheckBox3 is left as it
        ' was, and ParamInp sets KdispENum from it again.
        If KdispMNum = 0 Then CheckBox5.Checked = False Else CheckBox5.Checked = True : KdispENum = 0
        If KdispBound = 0 Then CheckBox1.Checked = False Else CheckBox1.Checked = True
        If KdispLoad = 0 Then CheckBox2.Checked = False Else CheckBox2.Checked = True
        If KdispSpring = 0 Then CheckBox6.Checked = False Else CheckBox6.Checked = True
        If KdispEP1 = 0 Then CheckBox7.Checked = False Else CheckBox7.Checked = True
    End Sub

    Private Sub ParamInp()
        KnumSize = Val(TextBox1.Text)
        If CheckBox3.Checked Then KdispENum = 1 Else KdispENum = 0
        If CheckBox4.Checked Then KdispPNum = 1 Else KdispPNum = 0
        If CheckBox5.Checked Then KdispMNum = 1 Else KdispMNum = 0
        If CheckBox1.Checked Then KdispBound = 1 Else KdispBound = 0
        If CheckBox2.Checked Then KdispLoad = 1 Else KdispLoad = 0
        If CheckBox6.Checked Then KdispSpring = 1 Else KdispSpring = 0
        If CheckBox7.Checked Then KdispEP1 = 1 Else KdispEP1 = 0
    End Sub

    ''' <summary>
    ''' Redraws the bitmap with the current limits and then paints it directly onto the control at
    ''' the current zoom and pan. The painted view is not kept by the picture box and lasts until
    ''' the next repaint.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim kw, kh As Integer
        Dim kgr As Graphics = Graphics.FromImage(PictureBox1.Image)
        kgr.Clear(Color.White) : DrawExecute(kgr) : kgr.Dispose()
        Dim qgr As Graphics = PictureBox1.CreateGraphics
        kw = DrawRatio * PicImage.Width : kh = DrawRatio * PicImage.Height
        qgr.Clear(Color.White) : qgr.DrawImage(PicImage, Xmove, Ymove, kw, kh) : qgr.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim ax, ay, bx, by As Single, kx As Integer
        Select Case e.Button
            Case MouseButtons.Left
                If (e.X > 0) And (e.Y > 0) Then
                    If (e.X < PictureBox1.Width) And (e.Y < PictureBox1.Height) Then
                        ' Xms and Yms keep the press point, the fixed corner of the frame. A
                        ' click without a drag gives a frame of no size.
                        Xmb = e.X : Ymb = e.Y : Xms = Xmb : Yms = Ymb
                        Xmouse(1) = Xmb : Ymouse(1) = Ymb : Xmouse(2) = Xmb : Ymouse(2) = Ymb
                        KmouseDrag = 1
                    End If
                End If
            Case MouseButtons.Middle
                If (e.X > 0) And (e.Y > 0) Then
                    If (e.X < PictureBox1.Width) And (e.Y < PictureBox1.Height) Then
                        ' A press without a move commits no pan on release.
                        Xm0 = e.X : Ym0 = e.Y : Xm1 = Xm0 : Ym1 = Ym0
                    End If
                End If
            Case MouseButtons.Right
                ' Removes the pan and zoom to get a bitmap pixel, then maps it into the model so
                ' it can be compared with the node coordinates.
                ax = (e.X - Xmove) / DrawRatio : ay = (e.Y - Ymove) / DrawRatio
                Call MouseCalc(ax, bx, ay, by)
                MouseElemSearch(KE1, KE2, kx, bx, by)
                If kx <> 0 Then
                    KmouseElem = kx : Nstore = Nstore + 1 : ReDrawExe()
                End If
        End Select
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        ' Takes focus when the pointer enters, so that wheel events reach this control.
        PictureBox1.Select()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim k, kw As Integer
        If e.Button = MouseButtons.Left Then
            If (e.X <> Xmb) Or (e.Y <> Ymb) Then
                If (e.X > 0) And (e.Y > 0) Then
                    If (e.X < PictureBox1.Width) And (e.Y < PictureBox1.Height) Then
                        ' The old frame is drawn again to erase it before the new one is drawn.
                        ' Once a frame is on screen KmouseDrag is 2.
                        If KmouseDrag > 1 Then DrawFocusRect2() : KmouseDrag = 1
                        Xmb = e.X : Ymb = e.Y : Xmouse(2) = Xmb : Ymouse(2) = Ymb
                        Xmouse(1) = Xms : Ymouse(1) = Yms
                        ' The corners are kept ordered, with Xmouse(1) and Ymouse(1) as the
                        ' minimum, which MouseUp relies on.
                        If Xmouse(1) > Xmouse(2) Then k = Xmouse(1) : Xmouse(1) = Xmouse(2) : Xmouse(2) = k
                        If Ymouse(1) > Ymouse(2) Then k = Ymouse(1) : Ymouse(1) = Ymouse(2) : Ymouse(2) = k
                        XYfocus.X = Xmouse(1) : XYfocus.Y = Ymouse(1) : XYfocus.Width = Xmouse(2) - Xmouse(1) : XYfocus.Height = Ymouse(2) - Ymouse(1)
                        DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        Else
            If e.Button = MouseButtons.Middle Then
                kw = 5
                ' A preview is redrawn only after a move of more than 5 pixels from both the press
                ' point and the last preview point. The offset is not stored until the button is
                ' released.
                If (Math.Abs(e.X - Xm0) > kw) Or (Math.Abs(e.Y - Ym0) > kw) Then
                    If (Math.Abs(e.X - Xm1) > kw) Or (Math.Abs(e.Y - Ym1) > kw) Then
                        If (e.X > 0) And (e.Y > 0) Then
                            If (e.X < PictureBox1.Width) And (e.Y < PictureBox1.Height) Then
                                Dim kx As Integer, kh As Integer, xa1 As Single, ya1 As Single
                                Xm1 = e.X : Ym1 = e.Y : xa1 = Xmove + Xm1 - Xm0 : ya1 = Ymove + Ym1 - Ym0
                                Dim qgr As Graphics = PictureBox1.CreateGraphics
                                kx = DrawRatio * PicImage.Width : kh = DrawRatio * PicImage.Height
                                qgr.Clear(Color.White) : qgr.DrawImage(PicImage, xa1, ya1, kx, kh)
                                qgr.Dispose()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim qgr As Graphics, kv, k, k1, k2 As Integer, xa1, xb1, ya1, yb1 As Single
        If e.Button = MouseButtons.Left Then
            qgr = PictureBox1.CreateGraphics : kv = 0 : DrawFocusRect(qgr)
            xa1 = Xmouse(1) : ya1 = Ymouse(1) : xb1 = Xmouse(2) : yb1 = Ymouse(2)
            If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
                ' The frame corners are changed from control pixels to bitmap pixels before
                ' MouseCalc2 and ElemSearch choose the elements inside the frame.
                Xmouse(1) = (xa1 - Xmove) / DrawRatio : Ymouse(1) = (ya1 - Ymove) / DrawRatio
                Xmouse(2) = (xb1 - Xmove) / DrawRatio : Ymouse(2) = (yb1 - Ymove) / DrawRatio
                MouseCalc2() : k1 = KE1 : k2 = KE2 : Dim kty(Nelem) As Integer
                ' Keeps a copy of the draw flags, because ElemSearch changes KE1, KE2 and
                ' KdrawElem even when it finds nothing. KE1 below 1 means no element fell inside
                ' the frame, and the old range and flags are put back.
                For k = k1 To k2 : kty(k) = KdrawElem(k) : Next
                ElemSearch(KE1, KE2, X, Y)
                If KE1 < 1 Then
                    MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                    KE1 = k1 : KE2 = k2
                    For k = k1 To k2 : KdrawElem(k) = kty(k) : Next
                Else
                    kv = 1
                End If
            End If
            If kv = 0 Then
                ' Without a zoom-in this redraw paints over the frame at the current zoom and pan.
                Call ReDrawExe()
            Else
                ' A zoom-in goes into a new history slot, refits the axes because InitFlag is 0,
                ' and starts again with a new bitmap at scale 1.
                Nstore = Nstore + 1 : KmouseDrag = 0 : InitFlag = 0
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) : InitDrawExe()
            End If
            KmouseDrag = 0 : qgr.Dispose()
        Else
            If e.Button = MouseButtons.Middle Then
                ' Commits the pan shown by the last preview.
                Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim kw, kh, kx0, ky0 As Integer, ra As Single
        If e.Delta <> 0 Then
            ' Zooms around the cursor by keeping the bitmap point under it fixed. Example with
            ' Xmove 0, DrawRatio 1 and e.X 100, wheel up: kx0 = 100, Xmove = 100 - 110 = -10, and
            ' that bitmap point is drawn at -10 + 1.1 * 100 = 100. kx0 and ky0 are whole pixels.
            kx0 = e.X - Xmove : ky0 = e.Y - Ymove
            Dim qgr As Graphics = PictureBox1.CreateGraphics
            If e.Delta > 0 Then ra = 1.1 Else ra = 0.9
            DrawRatio = ra * DrawRatio : Xmove = e.X - ra * kx0 : Ymove = e.Y - ra * ky0
            kw = DrawRatio * PicImage.Width : kh = DrawRatio * PicImage.Height
            qgr.Clear(Color.White) : qgr.DrawImage(PicImage, Xmove, Ymove, kw, kh)
            qgr.Dispose()
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim kgr As Graphics = e.Graphics
        Dim kfa As Font = New Font("ＭＳ ゴシック", 12)
        Dim br1 As Brush = New SolidBrush(Color.Black)
        kgr.DrawString(Title, kfa, br1, 20, 20)
        ' The bitmap is printed at 600 by 450 below the title, whatever the size of the picture
        ' box.
        kgr.DrawImage(PictureBox1.Image, 20, 60, 600, 450)
    End Sub

    Private Sub BarsDraw_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape clears the highlighted element and redraws. It does nothing when no element is
        ' highlighted.
        If e.KeyChar = Chr(27) And KmouseElem > 0 Then
            KmouseElem = 0 : ReDrawExe()
        End If
    End Sub

    Private Sub BarsDraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Index 1 holds one frame corner and index 2 the other, and index 0 is not used.
        ReDim Xmouse(2) : ReDim Ymouse(2)
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 192, Me.ClientSize.Height - 132)
        Else
            Me.SetDesktopBounds(0, 0, 808, 620) : PictureBox1.Size = New Size(600, 450)
        End If
        Label1.Text = Title
        If Ntype = 3 Then
            Label11.Visible = True
        Else
            Label11.Visible = False
        End If
        ' The history starts at slot 0, and KmouseDchange 1 makes the first draw build the marker
        ' arrays.
        ParamDisp() : ReDim KdrawStore(8, Nelem) : Nstore = 0
        KmouseDchange = 1 : KmouseElem = 0 : KmouseDrag = 0 : InitFlag = 0
        DrawAreaSet() : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) : InitDrawExe()
    End Sub

    Private Sub BarsDraw_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Skipped until the first draw has finished. Keeps the window at least 808 by 620, then
        ' rebuilds the bitmap at the new size with refitted axes. Nstore is not raised, so this
        ' draw overwrites the current history slot.
        If InitFlag > 0 Then
            If Me.Width < 808 Then Me.Width = 808
            If Me.Height < 620 Then Me.Height = 620
            PictureBox1.Size = New Size(Me.ClientSize.Width - 192, Me.ClientSize.Height - 132)
            InitFlag = 0 : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage : Dim kgr As Graphics = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet() : kgr.Clear(Color.White) : Call DrawExecute(kgr)
            DrawRatio = 1 : Xmove = 0 : Ymove = 0 : kgr.Dispose() : InitFlag = 1
        End If
    End Sub
End Class
