' Builds a diagonal mass vector for a model of two-node bar and beam elements, running once when
' the form loads. For each element, ElemMatrix finds its length, direction cosines and total mass,
' then fills the scratch matrix Em with a 4x4 or 6x6 element mass matrix in global axes, and Store
' adds only its diagonal into RMmatb at the element's global dof numbers. Em, Emb and Trans are
' shared scratch arrays sized by InitialSet1, so InitialSet1 must run before the element loop.
' Afterwards, restrained dofs get node 0 in Nodemb and MatrixReduct packs the remaining entries
' into RMmatrix. The user may then open AnalDat6 to save the result.
Option Strict Off
Option Explicit On
Public Class BarsVRCal3a

    ''' <summary>
    ''' Fw2 is the progress-bar total (100). Crate is the weight of the consistent matrix in
    ''' CoeffMatrix2's blend.
    ''' </summary>
    Private Fw1, Fw2, Crate As Single
    ''' <summary>
    ''' Em is the element matrix, overwritten for each element. Emb holds the intermediate product
    ''' Em*Trans. RMmatb accumulates diagonal masses over all Nall global dofs.
    ''' </summary>
    Private Em(,), Emb(,), RMmatb() As Single
    Private Trans(,) As Single
    ''' <summary>
    ''' Fills Em for Ntype 1 (truss, 4 dofs) or Ntype 2 (beam, 6 dofs), using total element mass
    ''' cmass and length rlen. Em must already be zeroed, because only nonzero entries are written.
    ''' </summary>
    Private Sub CoeffMatrix(ByVal cmass As Single, _
ByVal rlen As Single)

        'Consistent mass matrix
        '(Truss bar and Beam)
        'Em:Element mass matrix

        Dim i, ia, ib As Integer
        Dim cmass1, cmass2 As Single

        cmass1 = cmass / 3.0F
        cmass2 = cmass / 6.0F
        Select Case Ntype
            Case 1
                '       Truss bar
                For ia = 1 To 4
                    ' Truss pattern m/3 on the diagonal and m/6 between the same direction at the
                    ' two nodes. Example: m=6 gives 2 on the diagonal and 1 off it.
                    Em(ia, ia) = cmass1
                Next ia
                '           Element mass matrix
                Em(1, 3) = cmass2
                Em(2, 4) = cmass2
                Em(3, 1) = cmass2
                Em(4, 2) = cmass2
            Case 2
                '           Beam
                Dim cmass3, cmass4, cmass5 As Single
                Dim cmass6, cmass7 As Single

                ' Beam transverse and rotational terms. Dofs 2,3 and 5,6 are translation and
                ' rotation at each end, and dofs 1 and 4 are axial.
                cmass3 = cmass * 13.0F / 35.0F
                cmass4 = cmass * 9.0F / 70.0F
                cmass5 = cmass * rlen * rlen / 105.0F
                cmass6 = cmass * rlen * rlen / 140.0F
                cmass7 = cmass * rlen * 11.0F / 210.0F
                ' cmass is reused from here on to hold m*L*13/420, not the total mass.
                cmass = cmass * rlen * 13.0F / 420.0F
                '            Consistent mass matrix
                Em(1, 1) = cmass1
                Em(1, 4) = cmass2
                Em(2, 2) = cmass3
                Em(2, 3) = cmass7
                Em(2, 5) = cmass4
                Em(2, 6) = -cmass
                Em(3, 2) = cmass7
                Em(3, 3) = cmass5
                Em(3, 5) = cmass
                Em(3, 6) = -cmass6
                Em(4, 1) = cmass2
                Em(4, 4) = cmass1
                Em(5, 2) = cmass4
                Em(5, 3) = cmass
                Em(5, 5) = cmass3
                Em(5, 6) = -cmass7
                Em(6, 2) = -cmass
                Em(6, 3) = -cmass6
                Em(6, 5) = -cmass7
                Em(6, 6) = cmass5
        End Select

        ' Only the beam is rotated. The truss matrix couples each direction only with the same
        ' direction at the other node, with equal weights, so rotating both nodes' axes leaves it
        ' unchanged.
        If Ntype = 2 Then
            Dim val As Single
            For ia = 1 To Nvar
                For ib = 1 To Nvar
                    ' First pass: Emb = Em * Trans.
                    val = 0.0#
                    For i = 1 To Nvar
                        val = val + Em(ia, i) * Trans(i, ib)
                    Next i
                    Emb(ia, ib) = val
                Next ib
            Next ia

            '       To consider transformation
            '       Coefficient matrix after transformation

            For ia = 1 To Nvar
                For ib = 1 To Nvar
                    val = 0.0#
                    For i = 1 To Nvar
                        val = val + Trans(i, ia) * Emb(i, ib)
                    Next i
                    ' Second pass: Em = transpose(Trans) * Emb. Emb is needed because Em cannot be
                    ' overwritten while it is still being read.
                    Em(ia, ib) = val
                Next ib
            Next ia
        End If
    End Sub

    ''' <summary>
    ''' Beam mass matrix chosen by kc. The axial dofs 1 and 4 always get m/3 and m/6. kc=1 gives
    ''' dofs 2 and 5 the same bar pattern with no rotary terms, kc=2 gives the consistent matrix,
    ''' and kc=3 and kc=4 give one-sided matrices that are then blended.
    ''' </summary>
    Private Sub CoeffMatrix2(ByVal kc As Integer, _
   ByVal cmass As Single, ByVal rlen As Single)

        'Consistent mass matrix
        'Beam
        'Em:Element mass matrix
        '	0 <= cfa <=1

        Dim i, ia, ib As Integer
        Dim cmass1, cmass2 As Single
        Dim cmass3, cmass4, cmass5 As Single
        Dim cmass6, cmass7, val As Single
        Dim cfa1 As Single
        Dim cfa As Single

        ' cfa comes from the field Crate (0.001 as set in Load), so kc 3 and 4 keep 99.9% of their
        ' own matrix.
        cfa = Crate
        cfa1 = 1.0# - cfa
        cmass1 = cmass / 3.0F
        cmass2 = cmass / 6.0F
        Em(1, 1) = cmass1
        Em(1, 4) = cmass2
        Em(4, 1) = cmass2
        Em(4, 4) = cmass1
        '    Halfly lumped mass matrix

        Select Case kc

            Case 1
                Em(2, 2) = cmass1
                Em(2, 5) = cmass2
                Em(5, 2) = cmass2
                Em(5, 5) = cmass1

                '      Consistent mass matrix
            Case 2

                cmass3 = cmass * 13.0F / 35.0F
                cmass4 = cmass * 9.0F / 70.0F
                cmass5 = cmass * rlen * rlen / 105.0F
                cmass6 = cmass * rlen * rlen / 140.0F
                cmass7 = cmass * rlen * 11.0F / 210.0F
                cmass = cmass * rlen * 13.0F / 420.0F
                Em(2, 2) = cmass3
                Em(2, 3) = cmass7
                Em(2, 5) = cmass4
                Em(2, 6) = -cmass
                Em(3, 2) = cmass7
                Em(3, 3) = cmass5
                Em(3, 5) = cmass
                Em(3, 6) = -cmass6
                Em(5, 2) = cmass4
                Em(5, 3) = cmass
                Em(5, 5) = cmass3
                Em(5, 6) = -cmass7
                Em(6, 2) = -cmass
                Em(6, 3) = -cmass6
                Em(6, 5) = -cmass7
                Em(6, 6) = cmass5

                '      Lumped mass matrix (y direction)

            Case 3
                ' kc=3 fills only dofs 2, 5 and 6, so row and column 3 stay zero before the blend.
                Em(2, 2) = cmass / 5.0F
                Em(2, 5) = 2.0F * cmass / 15.0F
                Em(2, 6) = -cmass * rlen / 20.0F
                Em(5, 5) = 8.0F * cmass / 15.0F
                Em(5, 6) = -7.0F * cmass * rlen / 60.0F
                Em(6, 6) = cmass * rlen * rlen / 30.0F
                Em(5, 2) = Em(2, 5)
                Em(6, 2) = Em(2, 6)
                Em(6, 5) = Em(5, 6)

                '      Lumped mass matrix(z direction)

            Case 4
                ' kc=4 is the mirror case, filling only dofs 2, 3 and 5, with row and column 6
                ' left zero.
                Em(2, 2) = 8.0F * cmass / 15.0F
                Em(2, 3) = 7.0F * cmass * rlen / 60.0F
                Em(2, 5) = 2.0F * cmass / 15.0F
                Em(3, 3) = cmass * rlen * rlen / 30.0F
                Em(3, 5) = cmass * rlen / 20.0F
                Em(5, 5) = cmass / 5.0F
                Em(3, 2) = Em(2, 3)
                Em(5, 2) = Em(2, 5)
                Em(5, 3) = Em(3, 5)
                '       Halfly  lumped mass matrix
        End Select
        If kc > 2 Then
            '            Consistent mass matrix
            cmass3 = cmass * 13.0F / 35.0F
            cmass4 = cmass * 9.0F / 70.0F
            cmass5 = cmass * rlen * rlen / 105.0F
            cmass6 = cmass * rlen * rlen / 140.0F
            cmass7 = cmass * rlen * 11.0F / 210.0F
            cmass = cmass * rlen * 13.0F / 420.0F
            ' Blend Em = (1-cfa)*Em + cfa*consistent, with symmetry copied across. Example for
            ' kc=3: Em(2,2) = 0.999*m/5 + 0.001*13m/35 ≈ 0.200171m. cmass again holds m*L*13/420
            ' here.
            Em(2, 2) = cfa1 * Em(2, 2) + cfa * cmass3
            Em(2, 3) = cfa1 * Em(2, 3) + cfa * cmass7
            Em(3, 2) = Em(2, 3)
            Em(2, 5) = cfa1 * Em(2, 5) + cfa * cmass4
            Em(5, 2) = Em(2, 5)
            Em(2, 6) = cfa1 * Em(2, 6) - cfa * cmass
            Em(6, 2) = Em(2, 6)

            Em(3, 3) = cfa1 * Em(3, 3) + cfa * cmass5
            Em(3, 5) = cfa1 * Em(3, 5) + cfa * cmass
            Em(5, 3) = Em(3, 5)
            Em(3, 6) = cfa1 * Em(3, 6) - cfa * cmass6
            Em(6, 3) = Em(3, 6)

            Em(5, 5) = cfa1 * Em(5, 5) + cfa * cmass3
            Em(5, 6) = cfa1 * Em(5, 6) - cfa * cmass7
            Em(6, 5) = Em(5, 6)
            Em(6, 6) = cfa1 * Em(6, 6) + cfa * cmass5
        End If
        '      To consider transformation
        '      Coefficient matrix after transformation
        If kc > 1 Then
            ' kc=1 is skipped because its bar-like pattern on dofs 1,2,4,5 is unchanged by the
            ' rotation.
            For ia = 1 To Nvar
                For ib = 1 To Nvar
                    val = 0.0#
                    For i = 1 To Nvar
                        val = val + Em(ia, i) * Trans(i, ib)
                    Next i
                    Emb(ia, ib) = val
                Next ib
            Next ia

            '          Em = transp(Trans) * Emb
            For ia = 1 To Nvar
                For ib = 1 To Nvar
                    val = 0.0#
                    For i = 1 To Nvar
                        val = val + Trans(i, ia) * Emb(i, ib)
                    Next i
                    Em(ia, ib) = val
                Next ib
            Next ia
        End If
    End Sub
    ''' <summary>
    ''' Gathers element ie's end coordinates and global dof numbers (NPrefer), then builds Trans and
    ''' Em. kb, rou and area are ByRef caches: the material data is reloaded only when the element's
    ''' material number differs from kb.
    ''' </summary>
    Private Sub ElemMatrix(ByVal ie As Integer, _
ByRef kb As Integer, ByRef rou As Single, _
ByRef area As Single)


        '      Coefficient Matrix for individual elements
        '      Em:Coeffcient matrix
        '      ie:Element number
        '      NPrefer:Number of degree of freedom
        '      NNelem:Node number of individual elements
        '      rou:Density of element
        '      kb:Type of element
        '      kc:Kind of element
        '      Nvar:Number of variables
        '      NumMat:Number of material
        '      Em = transp(Trans) * Em * Trans ; Transformation
        Dim ia, ib As Integer
        Dim ic, k1, k2 As Integer
        Dim k3, kd As Integer
        Dim kp As Integer
        Dim temp, s As Single
        Dim c As Single
        Dim ls, vi As Single
        Dim mass As Single
        kd = NumMat(ie)
        If kd <> kb Then
            kb = kd
            rou = RouMat(kb)
            area = DataMat(kb, 3)
        End If

        ' k2 runs over local dofs 1..Nvar, listing node 1's dofs and then node 2's.
        k2 = 0
        For ia = 1 To 2
            ic = NNelem(ie, ia)
            XE(ia) = X(ic)
            YE(ia) = Y(ic)
            If Ntype < 3 Then
                ' Ntype 1 and 2 number each node's dofs consecutively in blocks of Ndim. Example:
                ' Ndim=3 and node 4 give global dofs 10, 11 and 12.
                k3 = Ndim * (ic - 1)
                For ib = 1 To Ndim
                    k2 = k2 + 1
                    k3 = k3 + 1
                    NPrefer(k2) = k3
                Next ib
            Else
                ' Other types start at LrD(ic), and local slots beyond the node's NvarPD count get
                ' 0. Example: LrD=5 and NvarPD=2 give 5, 6 and 0.
                k3 = LrD(ic) - 1
                k1 = NvarPD(ic)
                For ib = 1 To 3
                    k2 = k2 + 1
                    k3 = k3 + 1
                    NPrefer(k2) = k3
                    If ib > k1 Then
                        NPrefer(k2) = 0
                    Else
                        NPrefer(k2) = k3
                    End If
                Next ib
            End If
        Next ia

        ' Example: a segment from (0,0) to (3,4) gives ls=5, sin vi=0.8 and cos c=0.6, with mass =
        ' rou*area*5. Coincident end nodes would give ls=0.
        temp = XE(2) - XE(1)
        s = YE(2) - YE(1)
        ls = Math.Sqrt(temp * temp + s * s)
        vi = s / ls
        c = temp / ls
        mass = rou * area * ls
        'For consistent mass matrix
        For ia = 1 To Nvar
            For k1 = 1 To Nvar
                ' Both matrices are cleared, because TransMatrix and the coefficient routines
                ' write only nonzero entries.
                Em(ia, k1) = 0.0#
                Trans(ia, k1) = 0.0#
            Next k1
        Next ia

        '      To make transformation matrix
        TransMatrix(vi, c)


        '      Truss bar and Beam
        If Ntype < 3 Then
            CoeffMatrix(mass, ls)
        Else
            kp = KindElem(ie)
            '         kp: Kind of element
            '         Lumped mass matrix or Halfly lumped mass matrix
            CoeffMatrix2(kp, mass, ls)
        End If


    End Sub

    ''' <summary>
    ''' Sets the element size Nvar, allocates all work arrays, and builds the global dof map. In
    ''' that map, Nodemb gives the node owning each dof and Kdispmb gives its direction number at
    ''' the node. ReDim without Preserve zeroes the arrays, which RMmatb's accumulation relies on.
    ''' </summary>
    Private Sub InitialSet1()


        '      Element freedom
        If Ntype = 1 Then
            Nvar = 4
        Else
            Nvar = 6
        End If
        '      Total degrees of freedom
        Nall = Ndim * Npoint
        ' The arrays run from 0 to Nvar, but only indices 1..Nvar are used.
        ReDim Trans(Nvar, Nvar)
        ReDim Em(Nvar, Nvar)
        ReDim Emb(Nvar, Nvar)
        ReDim NPrefer(Nvar)
        ReDim Kdispmb(Nall)
        ReDim Nodemb(Nall)
        ReDim KdispMatR(Nall)
        ReDim NodeMatR(Nall)
        ReDim RMmatb(Nall)
        ReDim RMmatrix(Nall)

        Dim ic, k1, k2, k3 As Integer
        Dim ia, ib As Integer
        If Ntype < 3 Then
            ' Fixed layout: node k1 owns dofs Ndim*(k1-1)+1 to Ndim*k1.
            For k1 = 1 To Npoint
                k2 = Ndim * (k1 - 1)
                k3 = 0
                For ic = 1 To Ndim
                    k2 = k2 + 1
                    k3 = k3 + 1
                    Nodemb(k2) = k1
                    Kdispmb(k2) = k3
                Next ic
            Next k1
        Else
            ' Variable layout: NvarPDSet fills NvarPD with each node's dof count, and LrD records
            ' each node's first global dof. Example: counts 3,2,3 give LrD = 1,4,6 and use 8 dofs
            ' in total.
            ReDim LrD(Npoint)
            ReDim NvarPD(Npoint)
            NvarPDSet()
            k1 = 0
            For ia = 1 To Npoint
                Dim cmax As Integer
                cmax = NvarPD(ia)
                k2 = 0
                LrD(ia) = k1 + 1
                For ib = 1 To cmax
                    k1 = k1 + 1
                    k2 = k2 + 1
                    Nodemb(k1) = ia
                    Kdispmb(k1) = k2
                Next ib
            Next ia
        End If
    End Sub
    ''' <summary>
    ''' Packs the entries whose Nodemb is nonzero into the front of NodeMatR, KdispMatR and
    ''' RMmatrix, keeping their order. Norder ends as their count. Example: Nall=6 with dofs 1 and 2
    ''' restrained gives Norder=4, and old dofs 3..6 become 1..4.
    ''' </summary>
    Private Sub MatrixReduct()

        'nall(total dof) ---> norder(total unknown dof)
        'Reduction of force vector

        Dim ia, i1 As Integer

        Norder = Nall
        i1 = 0
        '       Releasing loads
        For ia = 1 To Nall
            If Nodemb(ia) = 0 Then
                Norder = Norder - 1
            Else
                i1 = i1 + 1
                NodeMatR(i1) = Nodemb(ia)
                KdispMatR(i1) = Kdispmb(ia)
                RMmatrix(i1) = RMmatb(ia)
            End If
        Next ia
    End Sub
    ''' <summary>
    ''' Draws an estimate of the time remaining: elapsed seconds b1, scaled by remaining elements
    ''' (rmesh) over finished elements (crate). The parameter crate hides the field Crate. Example:
    ''' 20 s for 50 elements with 150 left gives 60 s.
    ''' </summary>
    Private Sub ReqTime(ByVal crate As Single, _
ByVal rmesh As Single, _
ByVal b1 As Single)

        Dim ret As System.Drawing.Graphics
        Dim tima1 As String
        Dim tima As String
        Dim rsec As Single

        ret = PictureBox1.CreateGraphics()
        tima1 = ""
        ' A negative elapsed time is taken as a midnight wrap and gets one day (86400 s) added.
        If b1 < 0.0F Then b1 = b1 + 86400.0F
        rsec = b1 * rmesh / crate
        TimConv(tima1, rsec)
        tima = "残り " + tima1

        Dim myFont = New Font("ＭＳ ゴシック", 9)

        ret.Clear(Color.White)
        ret.DrawString(tima, myFont, Brushes.Black, 1, 1)
        ret.Dispose() : myFont.Dispose()
    End Sub
    ''' <summary>
    ''' Adds only Em's diagonal to RMmatb, so off-diagonal coupling is dropped. Zero entries in
    ''' NPrefer mark slots with no global dof and are skipped.
    ''' </summary>
    Private Sub Store()

        Dim ia, ib As Integer

        For ia = 1 To Nvar
            ib = NPrefer(ia)
            If ib > 0 Then
                RMmatb(ib) = RMmatb(ib) + Em(ia, ia)
            End If
        Next ia
    End Sub
    ''' <summary>
    ''' Splits seconds into hours, minutes and seconds; the seconds are rounded after adding 1.
    ''' Example: 3725 gives ar=1, prod=125, sec=2 and rsec=CInt(6), so " 1h 2min 6s", since Str puts
    ''' a leading space before a positive number.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)


        Dim sec, ar, prod As Single
        ar = Int(rsec / 3600.0F)
        prod = rsec - ar * 3600.0F
        rsec = prod
        sec = Int(rsec / 60.0F)
        rsec = CInt(rsec + 1.0F - sec * 60.0F)
        tima = Str(ar) + "h" + Str(sec) + _
"min" + Str(rsec) + "s"

    End Sub

    ''' <summary>
    ''' Returns the seconds from date1 to date2, with millisecond precision, from each one's time of
    ''' day. Exactly one day is added when the calendar dates differ. Example: 23:59:50.000 to
    ''' 00:00:10.500 the next day gives 86410.5 - 86390 = 20.5.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As DateTime, _
ByVal date2 As DateTime) As Single

        Dim tsec1, tsec2, sabun As Single
        tsec2 = 0.0#
        If date1.Date <> date2.Date Then
            tsec2 = 24.0# * 3600.0#
        End If
        tsec1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        tsec1 = tsec1 + 0.001 * date1.Millisecond
        tsec2 = tsec2 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        tsec2 = tsec2 + 0.001 * date2.Millisecond
        sabun = tsec2 - tsec1
        TimeLap = sabun
    End Function

    ''' <summary>
    ''' Places 2x2 rotation blocks [c s; -s c] on each node's two translation dofs: 1-2 and 3-4 for
    ''' the truss, 1-2 and 4-5 for the beam. The beam's rotation dofs 3 and 6 get 1. Trans must be
    ''' zeroed beforehand.
    ''' </summary>
    Private Sub TransMatrix(ByVal cs As Single, _
ByVal cc As Single)

        'For truss bar and beam element
        'Trans:Transformation matrix
        'cs: Sin value
        'cc: Cos value

        Dim ia As Integer
        Trans(1, 1) = cc
        Trans(1, 2) = cs
        Trans(2, 1) = -cs
        Trans(2, 2) = cc
        '       Truss bar
        If Ntype = 1 Then
            ia = 3
        Else
            '       Beam
            ia = 4
            Trans(3, 3) = 1.0#
            Trans(6, 6) = 1.0#
        End If
        Trans(ia, ia) = cc
        Trans(ia, ia + 1) = cs
        Trans(ia + 1, ia) = -cs
        Trans(ia + 1, ia + 1) = cc

    End Sub


    ''' <summary>
    ''' Runs the whole computation when the form loads. The steps are timing start, dof setup,
    ''' element loop, restraints, reduction, then an optional save through AnalDat6; finally the
    ''' form closes.
    ''' </summary>
    Private Sub BarsVRCal3a_Load(ByVal sender As System.Object, _
ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i, j, k, m As Integer
        Dim ia, ib As Integer
        Dim kb As Integer
        Dim rou, area As Single
        Dim b0 As Single
        Dim ret As System.Drawing.Graphics
        ret = PictureBox1.CreateGraphics()
        Dim myFont = New Font("ＭＳ ゴシック", 9)
        Dim myBrush = New SolidBrush(Color.Black)

        Dim str1, str, str2 As String
        Dim ba, b01, fw As Single
        Dim c1, c2 As Single

        Show()

        Crate = 0.001

        str2 = ""
        str1 = ""
        TimCal(0, str1)

        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()
        Fw1 = 0.0#
        Fw2 = 100.0#
        ba = 0.0#

        ' Each element adds Fw2/Nelem to the progress value, so it reaches 100 after the last
        ' element.
        fw = Fw2 / Nelem

        b01 = Nelem

        InitialSet1()

        Label3.Text = "質量マトリックスの計算"
        k = 0


        Application.DoEvents()

        m = 0

        '     Loop for element

        For i = 1 To Nelem
            ElemMatrix(i, kb, rou, area)

            Store()
            ba = ba + fw
            ProgressBar1.Value = CInt(ba)

            ' The remaining-time display is refreshed every 10th element, using elapsed time since
            ' Timst. DoEvents runs every 100th element to keep the UI responsive.
            If k = 9 Then
                c1 = i
                Dim b02 As Date = Now
                b0 = TimeLap(Timst, b02)
                c2 = b01 - c1
                ReqTime(c1, c2, b0)
                k = 0
            Else
                k = k + 1
            End If


            If m < 99 Then
                m = m + 1
            Else
                Application.DoEvents()
                m = 0

            End If
        Next i

        '       Boundary Condition
        If Kboundfree = 0 Then
            ' m is one less than the restrained node's first global dof, and j is its dof count: 2
            ' for the truss, 3 for the beam, or NvarPD for other types.
            For k = 1 To Nbound
                If Ntype < 3 Then
                    m = Ndim * (Nrest(k) - 1)
                    If Ntype = 1 Then
                        j = 2
                    Else
                        j = 3
                    End If
                Else
                    ia = Nrest(k)
                    m = LrD(ia) - 1
                    j = NvarPD(ia)
                End If
                For ib = 1 To j
                    ' Any positive Jdirect flag marks that direction as fixed. Setting Nodemb to 0
                    ' is what makes MatrixReduct drop the dof.
                    If Jdirect(k, ib) > 0 Then
                        ia = m + ib
                        Nodemb(ia) = 0
                    End If
                Next ib
            Next k
        End If
        '       Matrix reduction
        Application.DoEvents()
        MatrixReduct()
        ret.Clear(Color.White)
        TimCal(1, str1)

        str = "END   " + str1
        Label1.Text = "計算終了！"
        Label2.Text = "ﾏﾄﾘｯｸｽﾃﾞｰﾀを算出しました。"
        Label3.Text = str
        str = "質量ﾏﾄﾘｯｸｽを解析用ファイルに保存しますか？"
        BringToFront()

        If MsgBox(str, MsgBoxStyle.YesNo, "ファイル保存") = MsgBoxResult.Yes Then
            ' Resets the vibration-analysis settings to a single default case before the save form
            ' takes over. The output name is the model's base name plus "VR.dat".
            KindVEqua = 0
            NPvib = 1
            NLvib = 1
            KAnal = 0
            NvibTime = 1
            ReDim KPvib(1), JLoadVib(1, 3), FLvibTime(1, 1)
            KindLvib = 0

            FileName(Fbars, str2)
            Fm = str2 + "VR.dat"
            InOut = 1

            Dim form2 As AnalDat6 = New AnalDat6
            form2.Show()
        End If

        ret.Dispose() : myFont.Dispose() : myBrush.Dispose()
        Me.Close()

    End Sub

End Class
