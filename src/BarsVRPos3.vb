' Plots each selected element as a line between its two end nodes and marks every node an element
' owns with a circle sized by that node's value read from a file, red when positive and blue
' otherwise. Load sizes the picture box and bitmap and calls InitDrawExe, which runs DrawExecute.
' When InitFlag is 0, DrawExecute first rereads the values and refits the axes; it then draws
' outlines, circles and labels and saves the view into a history of up to nine states. ParamInp
' reads the settings from the form controls before every draw. ParamDisp writes them back on undo.
' Left drag picks a region and redraws it. The wheel and middle drag only rescale and shift the
' cached bitmap through DrawRatio, Xmove and Ymove, which InitDrawExe resets.
Option Explicit On
Public Class BarsVRPos3
    ''' <summary>
    ''' Off-screen bitmap that holds the full drawing. Zoom, pan and print all reuse it without
    ''' recomputing it, and it is replaced whenever the picture box changes size.
    ''' </summary>
    Dim PicImage As Bitmap
    Dim LabBuf, Lab4Buf As String
    ''' <summary>
    ''' InitFlag 0 makes the next DrawExecute reread node values and refit the axes. KmouseDrag is 1
    ''' while a left drag has no frame on screen and 2 once a reversible frame has been drawn.
    ''' </summary>
    Dim InitFlag, KdispENum, KdispPNum, KmouseDrag As Integer
    Dim KstressDisp, Nstore As Integer
    ''' <summary>
    ''' DrawRatio is the bitmap zoom factor and Xmove/Ymove its screen offset. Xm0/Ym0 is where a
    ''' middle-button press started and Xm1/Ym1 the last point drawn.
    ''' </summary>
    Dim DispFactor, DrawRatio, Xm0, Ym0, Xm1, Ym1 As Single
    Dim Xmb, Ymb, Xms, Yms, Xmove, Ymove As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' History slots are indexed 0 to 8 by Nstore, so each array has nine entries, one per saved
    ''' view.
    ''' </summary>
    Dim KdispEStore(8), KdispPStore(8), KE1Store(8) As Integer
    Dim KE2Store(8), KsizeStore(8), KstdispStore(8) As Integer
    ''' <summary>
    ''' Per-slot copy of KdrawElem, sized (8, Nelem) on load to match the nine history slots.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    ''' <summary>
    ''' For each node, the element whose value won in CfileInput2. DispDraw marks a node only from
    ''' that element, so a shared node is drawn once.
    ''' </summary>
    Dim Kelem() As Integer, DispFStore(8) As Single

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim k As Integer

        ' Selects every element again and rereads values for all of them. The view is pushed as a
        ' new history entry.
        KE1 = 1
        KE2 = Nelem
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next k
        Nstore = Nstore + 1
        InitFlag = 0
        InitDrawExe()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Pushes a new history entry holding the current control settings. InitFlag is left as is,
        ' so values are not reread and the axes are not refit.
        Nstore = Nstore + 1
        InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim k As Integer

        ' Undo: Nstore points at the current view, so stepping back one slot restores the previous
        ' view. DrawExecute then saves the restored view into that same slot.
        If Nstore > 0 Then
            Nstore = Nstore - 1
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            KdispENum = KdispEStore(Nstore)
            KdispPNum = KdispPStore(Nstore)
            KnumSize = KsizeStore(Nstore)
            KstressDisp = KstdispStore(Nstore)
            DispFactor = DispFStore(Nstore)
            ' ParamDisp must run before InitDrawExe, because DrawExecute starts with ParamInp,
            ' which reads the controls back. Without it the restored settings would be overwritten
            ' by the current ones.
            ParamDisp()
            ' Only elements in the restored KE1..KE2 range take their saved flags. Elements
            ' outside it keep whatever KdrawElem holds now.
            For k = KE1 To KE2
                KdrawElem(k) = KdrawStore(Nstore, k)
            Next k
            InitFlag = 0
            InitDrawExe()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Toggles between full working-area mode (0) and the fixed 792x611 window (1).
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()
        If Kscreen = 0 Then 'スクリーンモード切換(標準と全画面)
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 176, ClientSize.Height - 120)
        Else
            SetDesktopBounds(0, 0, 792, 611)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        ' The margins and the bitmap follow the new box size. InitFlag is not cleared, so the
        ' cached values and axis limits are reused and only the scale is recomputed.
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub CfileInput2(ByVal fxx As String)
        Dim buf As String
        Dim kmd, ie, n, kf As Integer
        Dim ip() As Integer, tfa As Single, k, kcheck As Integer

        ' ip is rebuilt on each call, so the first record for a node always seeds Tf. Nodes that
        ' belong to no drawn element keep whatever Tf held before.
        ReDim ip(Npoint)
        buf = ""
        ie = FreeFile()
        FileOpen(ie, fxx, OpenMode.Input)
        ' The first two records are header values and are skipped.
        Input(ie, buf)
        Input(ie, buf)

        ' The file holds two records per element, one per end node. Every record is read even for
        ' undrawn elements so the read position stays in step with the element numbering.
        For k = 1 To Nelem
            For kcheck = 1 To 2
                Input(ie, kmd)
                Input(ie, n)
                Input(ie, tfa)

                ' Among drawn elements sharing a node, Kvalue 2, 4 or 6 keeps the smallest value
                ' and any other Kvalue keeps the largest. Kelem records the element that supplied
                ' it. Example: node 5 reads 2.0 from element 3, then 3.5 from element 4; with
                ' Kvalue 1, Tf(5)=3.5 and Kelem(5)=4.
                If KdrawElem(k) > 0 Then
                    If ip(n) = 0 Then
                        Tf(n) = tfa
                        Kelem(n) = k
                        ip(n) = 1
                    Else
                        kf = 0
                        Select Case Kvalue
                            Case 2, 4, 6
                                If tfa < Tf(n) Then
                                    kf = 1
                                End If
                            Case Else
                                If tfa > Tf(n) Then
                                    kf = 1
                                End If
                        End Select
                        If kf > 0 Then
                            Tf(n) = tfa
                            Kelem(n) = k
                        End If
                    End If
                End If
            Next kcheck
        Next k

        FileClose(ie)
    End Sub

    Private Sub Debug1()
        ' Writes debug.dat: each element's draw flag, then each node's Tf value and owning
        ' element.
        Dim buf As String
        Dim ie, k As Integer

        ie = FreeFile()
        FileOpen(ie, "debug.dat", OpenMode.Output)

        WriteLine(ie, "要素番号", "採否")
        For k = 1 To Nelem
            buf = Str(k) & ",  " & Str(KdrawElem(k))
            PrintLine(ie, buf)
        Next k

        WriteLine(ie, "節点番号", "応力値", "要素番号")
        For k = 1 To Npoint
            buf = Str(k) & ",  " & Str(Tf(k)) & ",  " & Str(Kelem(k))
            PrintLine(ie, buf)
        Next k

        FileClose(ie)
    End Sub

    ''' <summary>
    ''' Returns in ratio the pixels per unit value, so the largest magnitude among drawn elements'
    ''' end nodes gets radius dmax. Example: dmax 20 with a largest magnitude of 4 gives ratio 5. If
    ''' every value is zero, ratio is 0 and all circles shrink to points.
    ''' </summary>
    Private Sub DispScale(ByVal k1 As Integer, ByVal k2 As Integer, ByVal dmax As Single, ByRef ratio As Single)
        Dim k, ib, ipa As Integer
        Dim tf0, tfa As Single

        tf0 = 0.0#
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For ib = 1 To 2
                    ipa = NNelem(k, ib)
                    tfa = Math.Abs(Tf(ipa))
                    If tfa > tf0 Then
                        tf0 = tfa
                    End If
                Next ib
            End If
        Next k

        If tf0 > 0.0# Then
            ratio = dmax / tf0
        Else
            ratio = 0.0#
        End If

    End Sub

    ''' <summary>
    ''' Raises dxb and dyb to the absolute values of dxnew and dynew when those are larger, keeping
    ''' running maxima.
    ''' </summary>
    Private Sub DispCompare(ByRef dxb As Single, ByVal dxnew As Single, ByRef dyb As Single, ByVal dynew As Single)
        Dim da, db As Single
        da = Math.Abs(dxnew)
        If da > dxb Then
            dxb = da
        End If
        db = Math.Abs(dynew)
        If db > dyb Then
            dyb = db
        End If
    End Sub

    ''' <summary>
    ''' Draws each node once, from its owning element. It also returns in smax/smin the extreme
    ''' drawn values, with the element and node where each occurs. icheck is passed through to
    ''' XYCalc2 for every coordinate conversion.
    ''' </summary>
    Private Sub DispDraw(ByVal gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer, _
                        ByRef smax As Single, ByRef smin As Single, ByVal ratiodraw As Single)
        Dim buf As String
        Dim sw, k, ib, ipa, ipb As Integer
        Dim tfa, r0, sx, sy, r2, x0, y0, x1, y1 As Single
        Dim imodal(2), ielem(2) As Integer
        Dim myPen As New Pen(Color.Green, 3)

        ' A size below 1 falls back to 8 points so the font can be created. The fallback is
        ' written back to KnumSize.
        If KnumSize < 1 Then
            KnumSize = 8
        End If
        Dim myFont As New Font("ＭＳ ゴシック", KnumSize)
        Dim myBlush As Brush = New SolidBrush(Color.Red)
        Dim mybrush2 As Brush = New SolidBrush(Color.Blue)
        sw = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For ib = 1 To 2
                    ipa = NNelem(k, ib)
                    If k = Kelem(ipa) Then
                        tfa = Tf(ipa)
                        ' The first drawn value seeds both extremes. Because the branches use
                        ' ElseIf, a later value can update only one of them.
                        If sw = 0 Then
                            smax = tfa
                            smin = tfa
                            imodal(1) = k
                            imodal(2) = k
                            ielem(1) = ipa
                            ielem(2) = ipa
                            sw = 1
                        ElseIf tfa > smax Then
                            smax = tfa
                            imodal(1) = k
                            ielem(1) = ipa
                        ElseIf tfa < smin Then
                            smin = tfa
                            imodal(2) = k
                            ielem(2) = ipa
                        End If

                        r0 = Math.Abs(tfa) * ratiodraw
                        x0 = Xnew(ipa)
                        y0 = Ynew(ipa)
                        If ib = 1 Then
                            ipb = NNelem(k, 2)
                        Else
                            ipb = NNelem(k, 1)
                        End If
                        ' A short green tick runs from the node 8% of the way toward the element's
                        ' other end, showing which element the value was taken from.
                        x1 = CType(0.92 * x0 + 0.08 * Xnew(ipb), Single)
                        y1 = CType(0.92 * y0 + 0.08 * Ynew(ipb), Single)
                        Call XYCalc2(icheck, x0, y0)
                        Call XYCalc2(icheck, x1, y1)
                        gr.DrawLine(myPen, x0, y0, x1, y1)
                        ' The circle is centred on the node: its bounding box starts r0 left of
                        ' and above it and is 2*r0 wide.
                        sx = x0 - r0
                        sy = y0 - r0
                        r2 = 2 * r0
                        If tfa > 0.0# Then
                            gr.DrawEllipse(Drawing.Pens.Red, sx, sy, r2, r2)
                        Else
                            gr.DrawEllipse(Drawing.Pens.Blue, sx, sy, r2, r2)
                        End If
                        If KstressDisp > 0 Then
                            buf = Str(tfa)
                            ' The label is centred roughly 3 px per character and placed 15 px
                            ' above the circle's top.
                            x0 = x0 - 3 * Len(buf)
                            y0 = y0 - r0 - 15
                            If tfa > 0.0# Then
                                gr.DrawString(buf, myFont, myBlush, x0, y0)
                            Else
                                gr.DrawString(buf, myFont, mybrush2, x0, y0)
                            End If
                        End If
                    End If
                Next ib
            End If
        Next k

        ' When per-node labels are off, only the maximum and minimum get a label. White text is
        ' drawn first at the same spot, then the red or blue text over it.
        If KstressDisp = 0 Then
            For ib = 1 To 2
                k = imodal(ib)
                ipa = ielem(ib)
                Select Case ib
                    Case 1
                        tfa = smax
                    Case 2
                        tfa = smin
                End Select
                buf = Str(tfa)
                r0 = Math.Abs(tfa) * ratiodraw
                x0 = Xnew(ipa)
                y0 = Ynew(ipa)

                Call XYCalc2(icheck, x0, y0)
                x0 = x0 - 3 * Len(buf)
                y0 = y0 - r0 - 15
                gr.DrawString(buf, myFont, Drawing.Brushes.White, x0, y0)
                If tfa > 0.0# Then
                    gr.DrawString(buf, myFont, myBlush, x0, y0)
                Else
                    gr.DrawString(buf, myFont, mybrush2, x0, y0)
                End If

            Next ib
        End If
        myPen.Dispose() : myFont.Dispose() : myBlush.Dispose() : mybrush2.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub ParamDisp()
        ' Copies the view settings into the controls. This must happen before any redraw that
        ' should keep them, because ParamInp reads the controls back.
        TextBox1.Text = LTrim(Str(DispFactor))
        TextBox2.Text = Str(KnumSize)
        If KstressDisp = 0 Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        If KdispENum = 0 Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
        If KdispPNum = 0 Then
            CheckBox3.Checked = False
        Else
            CheckBox3.Checked = True
        End If
    End Sub

    Private Sub ParamInp()
        ' Val returns 0 for text that is not numeric, so a blank factor gives circles of radius 0.
        DispFactor = Val(TextBox1.Text)
        KnumSize = CInt(Val(TextBox2.Text))
        If CheckBox1.Checked = True Then
            KstressDisp = 1
        Else
            KstressDisp = 0
        End If
        If CheckBox2.Checked = True Then
            KdispENum = 1
        Else
            KdispENum = 0
        End If
        If CheckBox3.Checked = True Then
            KdispPNum = 1
        Else
            KdispPNum = 0
        End If
    End Sub

    Private Sub ReDrawExe()
        ' Redraws into the box's image, which InitDrawExe set to PicImage. It then paints a copy
        ' to screen with the current zoom and pan, which are kept rather than reset.
        Dim gr1 As Graphics = Graphics.FromImage(PictureBox1.Image)

        gr1.Clear(Color.White)
        Call DrawExecute(gr1)
        gr1.Dispose()

        Dim gr2 As Graphics = PictureBox1.CreateGraphics

        Dim w, h As Integer
        w = CInt(DrawRatio * PicImage.Width)
        h = CInt(DrawRatio * PicImage.Height)
        gr2.Clear(Color.White)
        gr2.DrawImage(PicImage, Xmove, Ymove, w, h)
        gr2.Dispose()

        Application.DoEvents()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim buf As String
        Dim gr As Graphics = e.Graphics
        Dim myFont As New Font("ＭＳ ゴシック", 12)
        Dim myFont2 As New Font("ＭＳ ゴシック", 10)
        Dim myBrush As Brush = New SolidBrush(Color.Black)

        ' Prints the title and the two label lines from the last DrawExecute. The image is printed
        ' at a fixed 600x450, without any wheel zoom or pan.
        gr.DrawString(Title, myFont, myBrush, 20, 20)
        gr.DrawString(LabBuf, myFont2, myBrush, 20, 40)
        gr.DrawString(Lab4Buf, myFont2, myBrush, 20, 60)
        If Kaxis > 0 Then
            buf = "    ＜右直角回転で表示＞"
            gr.DrawString(buf, myFont2, myBrush, 20, 80)
        End If

        buf = "変位作画の倍率" & Str(DispRatio)
        gr.DrawString(buf, myFont2, myBrush, 20, 100)

        gr.DrawImage(PictureBox1.Image, 20, 120, 600, 450)
    End Sub

    Private Sub DrawAreaSet()
        ' Leaves a 40 px margin on every side of the picture box for the plot area.
        Xlower = 40.0#
        Xupper = PictureBox1.Width - 40
        Ylower = 40.0#
        Yupper = PictureBox1.Height - 40
    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim buf, maxv As String
        Dim k, kf, kb, kn As Integer
        Dim ratio, smin, smax, fact As Single
        Dim LX, LY, vd As Single
        Dim myPen As New Pen(Color.Blue, 3)

        ' The controls drive the settings, so edits made on the form take effect on every redraw.
        Call ParamInp()
        Dim gxres As Single = gr.DpiX
        Dim gyres As Single = gr.DpiY

        LX = Xupper - Xlower
        LY = Yupper - Ylower
        ' A fresh start rereads node values for the elements now selected and refits the axis
        ' limits to KE1..KE2 with a 1.2 factor.
        If InitFlag = 0 Then
            Call CfileInput2(Fy2)

            fact = 1.2
            Call AxisCheck(kf, KE1, KE2, fact, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xnew, Ynew)
        End If
        Call DrawScale(Kaxis, gxres, gyres, LX, LY, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        Call InitialDraw(gr, Kaxis, KE1, KE2)

        ' DispFactor 1 makes the largest value's circle 20 px in radius. Doubling the factor
        ' doubles every circle.
        ratio = 20 * DispFactor
        Call DispScale(KE1, KE2, ratio, vd)
        Call DispDraw(gr, Kaxis, KE1, KE2, smax, smin, vd)

        ' A Kvalue outside 1 to 7 leaves buf with no text.
        Select Case Kvalue
            Case 1
                buf = "σf max"
            Case 2
                buf = "σf min"
            Case 3
                buf = "σb max"
            Case 4
                buf = "σb min"
            Case 5
                buf = "σA max"
            Case 6
                buf = "σA min"
            Case 7
                buf = "τmax"
        End Select
        maxv = "応力図  " & buf & "    作画範囲の値＝" & Str(smin)
        maxv = maxv & "～" & Str(smax)
        LabBuf = maxv

        If KAnal = 0 Then
            buf = "時間No." & Str(Kstep)
            Lab4Buf = buf & "    時間" & Str(TimeNew)
        Else
            buf = "角度No." & Str(Kstep)
            Lab4Buf = buf & "    角度" & Str(AngleN)
        End If
        Label1.Text = Title & vbCrLf & LabBuf & Space(7) & Lab4Buf

        ' When the history overflows, slots 1 to 8 move down to 0 to 7 and the oldest slot is
        ' dropped. Example: Nstore 9 becomes 8, and the current view is then written to slot 8.
        If Nstore > 8 Then
            Nstore = 8
            For kn = 1 To Nstore
                kb = kn - 1
                For k = 1 To Nelem
                    KdrawStore(kb, k) = KdrawStore(kn, k)
                Next k
                KE1Store(kb) = KE1Store(kn)
                KE2Store(kb) = KE2Store(kn)
                KdispEStore(kb) = KdispEStore(kn)
                KdispPStore(kb) = KdispPStore(kn)
                KsizeStore(kb) = KsizeStore(kn)
                KstdispStore(kb) = KstdispStore(kn)
                DispFStore(kb) = DispFStore(kn)
            Next kn
        End If
        ' Only the flags in KE1..KE2 are saved. Undo restores this same range.
        For k = KE1 To KE2
            KdrawStore(Nstore, k) = KdrawElem(k)
        Next k
        KE1Store(Nstore) = KE1
        KE2Store(Nstore) = KE2
        KdispEStore(Nstore) = KdispENum
        KdispPStore(Nstore) = KdispPNum
        KsizeStore(Nstore) = KnumSize
        KstdispStore(Nstore) = KstressDisp
        DispFStore(Nstore) = DispFactor

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Orders the two corners so the frame is never inverted, then converts them to screen
    ''' coordinates. The reversible frame is drawn in XOR style, so drawing the same rectangle again
    ''' erases it.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rcFocus As Rectangle
        Dim StartPoint, EndPoint As Point
        If Xmouse(1) <= Xmouse(2) Then
            StartPoint.X = CType(Xmouse(1), Integer)
            EndPoint.X = CType(Xmouse(2), Integer)
        Else
            StartPoint.X = CType(Xmouse(2), Integer)
            EndPoint.X = CType(Xmouse(1), Integer)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            StartPoint.Y = CType(Ymouse(1), Integer)
            EndPoint.Y = CType(Ymouse(2), Integer)
        Else
            StartPoint.Y = CType(Ymouse(2), Integer)
            EndPoint.Y = CType(Ymouse(1), Integer)
        End If
        StartPoint = PictureBox1.PointToScreen(StartPoint)
        EndPoint = PictureBox1.PointToScreen(EndPoint)
        rcFocus.X = StartPoint.X
        rcFocus.Y = StartPoint.Y
        rcFocus.Width = EndPoint.X - StartPoint.X
        rcFocus.Height = EndPoint.Y - StartPoint.Y
        ControlPaint.DrawReversibleFrame(rcFocus, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    Private Sub InitDrawExe()
        ' PicImage must be attached first so the graphics draw into the bitmap the box shows.
        ' InitFlag is set only after DrawExecute, so this draw still rereads values when it was 0.
        PictureBox1.Image = PicImage
        Dim gr1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr1.Clear(Color.White)
        Call DrawExecute(gr1)
        ' A full redraw fills the box, so zoom and pan return to 1 and (0,0).
        DrawRatio = 1.0#
        InitFlag = 1
        Xmove = 0.0#
        Ymove = 0.0#
        gr1.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub InitialDraw(ByVal gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer)
        Dim k, ib, ipa As Integer
        Dim xx(2), yy(2), xm, ym As Single

        If KnumSize < 1 Then
            KnumSize = 8
        End If
        ' Element numbers use a bold font about 1.2 times the node font, rounded. Example: 8 gives
        ' 10.1, which becomes 10.
        KnumSb = CType(KnumSize * 1.2 + 0.5, Integer)
        Dim fontp As New Font("ＭＳ ゴシック", KnumSize)
        Dim fontb As New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)

        Dim myBrush As Brush = New SolidBrush(Color.Black)

        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For ib = 1 To 2
                    ipa = NNelem(k, ib)
                    xx(ib) = Xnew(ipa)
                    yy(ib) = Ynew(ipa)
                    Call XYCalc2(icheck, xx(ib), yy(ib))
                    ' Node numbers are printed per element end, so a node shared by two drawn
                    ' elements is printed twice at the same spot.
                    If KdispPNum > 0 Then
                        gr.DrawString(LTrim(CType(ipa, String)), fontp, myBrush, xx(ib), yy(ib))
                    End If

                Next ib
                gr.DrawLine(Drawing.Pens.Black, xx(1), yy(1), xx(2), yy(2))

                If KdispENum > 0 Then
                    xm = CType(0.5 * (xx(1) + xx(2)), Single)
                    ym = CType(0.5 * (yy(1) + yy(2)), Single)
                    gr.DrawString(LTrim(CType(k, String)), fontb, myBrush, xm, ym)
                End If
            End If
        Next k
        fontp.Dispose() : fontb.Dispose() : myBrush.Dispose()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Left Then
            ' Only presses strictly inside the box start a selection.
            If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xmb = e.X
                Ymb = e.Y
                ' Xms and Yms keep the press point, the fixed corner of the frame. A click
                ' without a drag gives a frame of no size.
                Xms = Xmb
                Yms = Ymb
                Xmouse(1) = Xmb
                Ymouse(1) = Ymb
                Xmouse(2) = Xmb
                Ymouse(2) = Ymb
                KmouseDrag = 1

            End If
        ElseIf e.Button = MouseButtons.Middle Then
            If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xm0 = e.X
                Ym0 = e.Y
                ' A press without a move commits no pan on release.
                Xm1 = Xm0
                Ym1 = Ym0
            End If
        End If

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        ' Giving the box focus on hover lets it receive wheel events.
        PictureBox1.Select()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim idel As Integer

        If e.Button = MouseButtons.Left Then
            ' An event with no change from the last point is ignored, which avoids redrawing the
            ' frame needlessly.
            If e.X <> Xmb Or e.Y <> Ymb Then
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' KmouseDrag 2 means the previous frame is still on screen; it is erased by
                    ' drawing it again before the new one is drawn.
                    If KmouseDrag > 1 Then
                        Call DrawFocusRect2()
                        KmouseDrag = 1
                    End If
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(1) = Xms
                    Ymouse(1) = Yms
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    ' Sorts the corners so index 1 holds the smaller coordinates, whichever way
                    ' the drag went.
                    If Xmouse(1) > Xmouse(2) Then
                        idel = CType(Xmouse(1), Integer)
                        Xmouse(1) = Xmouse(2)
                        Xmouse(2) = idel
                    End If
                    If Ymouse(1) > Ymouse(2) Then
                        idel = CType(Ymouse(1), Integer)
                        Ymouse(1) = Ymouse(2)
                        Ymouse(2) = idel
                    End If
                    XYfocus.X = CType(Xmouse(1), Integer)
                    XYfocus.Y = CType(Ymouse(1), Integer)
                    XYfocus.Width = CType(Xmouse(2) - Xmouse(1), Integer)
                    XYfocus.Height = CType(Ymouse(2) - Ymouse(1), Integer)
                    Call DrawFocusRect2()
                    KmouseDrag = 2
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            idel = 5
            ' The view is repainted only after the pointer has moved more than 5 px from both the
            ' press point and the last repaint point, which limits repaints during a drag.
            If Math.Abs(e.X - Xm0) > idel Or Math.Abs(e.Y - Ym0) > idel Then
                If Math.Abs(e.X - Xm1) > idel Or Math.Abs(e.Y - Ym1) > idel Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X
                        Ym1 = e.Y
                        ' These locals shadow the shared Xnew/Ynew node arrays within this block.
                        ' Xmove/Ymove change only on release, so each preview is offset from the
                        ' position saved at the press.
                        Dim Xnew As Single = Xmove + Xm1 - Xm0
                        Dim Ynew As Single = Ymove + Ym1 - Ym0

                        Dim w, h As Integer
                        Dim gr As Graphics = PictureBox1.CreateGraphics
                        w = CInt(DrawRatio * PicImage.Width)
                        h = CInt(DrawRatio * PicImage.Height)
                        gr.Clear(Color.White)
                        gr.DrawImage(PicImage, Xnew, Ynew, w, h)
                        gr.Dispose()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim x1, xold1, xold2 As Integer
            Dim xm1, xm2, ym1, ym2 As Single
            Dim gr As Graphics

            gr = PictureBox1.CreateGraphics
            x1 = 0
            ' Removes the selection frame from the screen before the prompt appears.
            Call DrawFocusRect(gr)
            xm1 = Xmouse(1)
            ym1 = Ymouse(1)
            xm2 = Xmouse(2)
            ym2 = Ymouse(2)
            If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
                'スケール圧縮分を変換
                Xmouse(1) = (xm1 - Xmove) / DrawRatio
                Ymouse(1) = (ym1 - Ymove) / DrawRatio
                Xmouse(2) = (xm2 - Xmove) / DrawRatio
                Ymouse(2) = (ym2 - Ymove) / DrawRatio

                Call MouseCalc2()
                xold1 = KE1
                xold2 = KE2
                Dim kdel(), k As Integer
                ReDim kdel(Nelem)
                ' Backs up the current draw flags so a failed search can be undone.
                For k = xold1 To xold2
                    kdel(k) = KdrawElem(k)
                Next k
                Call ElemSearch(KE1, KE2, Xnew, Ynew)
                ' KE1 below 1 means no element was found in the region. The previous range and
                ' flags are restored and the view is left unchanged.
                If KE1 < 1 Then
                    MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                    KE1 = xold1
                    KE2 = xold2
                    For k = xold1 To xold2
                        KdrawElem(k) = kdel(k)
                    Next k
                Else
                    x1 = 1
                End If
            End If
            ' With no zoom, the old bitmap is repainted, which also clears any frame remains. A
            ' successful zoom starts a new history entry, rereads values and refits the axes on a
            ' fresh bitmap.
            If x1 = 0 Then
                Call ReDrawExe()
            Else
                Nstore = Nstore + 1
                KmouseDrag = 0
                InitFlag = 0
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                Call InitDrawExe()
            End If
            KmouseDrag = 0
            gr.Dispose()

        ElseIf e.Button = MouseButtons.Middle Then
            ' Commits the pan shown in the last preview. A press with no qualifying move adds
            ' nothing, because Xm1 equals Xm0.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If

    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        If e.Delta <> 0 Then

            ' xx,yy is the cursor's offset from the bitmap's on-screen origin.
            Dim xx As Integer = CInt(e.X - Xmove)
            Dim yy As Integer = CInt(e.Y - Ymove)

            Dim b, a As Integer

            Dim g As Graphics = PictureBox1.CreateGraphics

            Dim ratio As Single

            If e.Delta > 0 Then
                ratio = 1.1
            Else
                ratio = 0.9
            End If

            ' Zoom steps multiply, so they build on each other. Example: two steps up give 1.21,
            ' and one up then one down gives 0.99, not 1.
            DrawRatio = ratio * DrawRatio

            ' Scaling the offset by the same ratio keeps the bitmap point under the cursor fixed.
            ' Example: e.X 300 and Xmove 0 zoomed in by 1.1 gives Xmove = 300 - 330 = -30.
            Xmove = e.X - ratio * xx
            Ymove = e.Y - ratio * yy

            b = CType(DrawRatio * PicImage.Width, Integer)
            a = CType(DrawRatio * PicImage.Height, Integer)
            g.Clear(Color.White)
            g.DrawImage(PicImage, Xmove, Ymove, b, a)
            g.Dispose()
        End If
    End Sub

    Private Sub BarsVRPos3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Xmouse/Ymouse use indices 1 and 2 for the two frame corners. Kelem is indexed by node
        ' number up to Npoint.
        ReDim Xmouse(2), Ymouse(2), Kelem(Npoint)
        ' Mode 0 fills the working area and sizes the box to the client area less 176 by 120 px
        ' for the side and bottom controls. Mode 1 uses a fixed 792x611 window with a 600x450 box.
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 176, ClientSize.Height - 120)
        Else
            SetDesktopBounds(0, 0, 792, 611)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        Label1.Text = Title
        If Kaxis > 0 Then
            Label3.Visible = True
        Else
            Label3.Visible = False
        End If
        If Kvalue = 5 Then
            Label4.Visible = False
            Label5.Visible = False
            Label6.Visible = False
        Else
            Label4.Visible = True
            Label5.Visible = True
            Label6.Visible = True
        End If

        DispFactor = 1.0!
        ParamDisp()
        Call DispRateSet(DispRatio, Tdisp)
        TextBox3.Text = Str(DispRatio)

        ReDim Xnew(Npoint), Ynew(Npoint)
        Call AxisSet(Tdisp)
        ' Clears the history and marks the first draw as a fresh start that reads values and fits
        ' axes.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        KmouseDrag = 0
        InitFlag = 0
        Call DrawAreaSet()

        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub

    Private Sub BarsVRPos3_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        ' Skipped until the first draw is done. The window is held at least 792x611, the size of
        ' the fixed mode.
        If InitFlag > 0 Then
            If Me.Width < 792 Then
                Me.Width = 792
            End If
            If Me.Height < 611 Then
                Me.Height = 611
            End If
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 176, ClientSize.Height - 120)
            ' Clearing InitFlag before DrawExecute makes the draw reread values and refit the axes
            ' to the new box size. The margins are reset first so the new size is used.
            InitFlag = 0
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gr.Clear(Color.White)
            Call DrawExecute(gr)
            DrawRatio = 1.0#
            Xmove = 0.0#
            Ymove = 0.0#
            gr.Dispose()
            InitFlag = 1
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Val returns 0 for text that is not numeric. The redraw does not advance Nstore, so it
        ' overwrites the current history slot instead of adding one.
        DispRatio = CType(Val(TextBox3.Text), Single)

        Call AxisSet(Tdisp)
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        Call InitDrawExe()
    End Sub

End Class
