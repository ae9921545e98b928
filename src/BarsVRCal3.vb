''' <summary>
''' Runs a two-dimensional bar-structure vibration analysis when the form loads. It numbers nodes
''' for a narrow band, assembles skyline stiffness, mass and damping arrays, solves the static state
''' and removes prescribed equations. It then either steps Newmark-β through time (general response)
''' or repeats load cycles until the peak displacement settles (frequency response). Element
''' matrices from ElemMatrix and CoeffMatrix are added into Tk and RMmatb by StoreS. Solver1 factors
''' Tk in place and Solver2 finishes the solve, so Tk must be rebuilt before every solve. TfD serves
''' as right side, solution and work vector in turn, so routines must run in the order the load
''' routine uses, and every result line goes through the SwK writer that ResFile1U opens.
''' </summary>
Public Class BarsVRCal3
    ''' <summary>
    ''' Result file writer. ResFile1U opens it, and it is closed at the end of the load routine or
    ''' when Solver2 stops the run; every routine that writes results needs ResFile1U to have run
    ''' first.
    ''' </summary>
    Private SwK As System.IO.StreamWriter
    ''' <summary>
    ''' KindTime and NbTime come from RoundPrep2 and are handed to RoundTreat. KVibOff becomes 1
    ''' once time-table vibration input has been fully unloaded; from then on AccelCalc stops
    ''' pinning prescribed accelerations.
    ''' </summary>
    Private KindTime, KVibOff As Integer
    ''' <summary>
    ''' Mband is the band width chosen by PnumImproveNew. NumEff is the current number of stored
    ''' profile entries, which MatrixReduct lowers as equations are removed. NumEff0 keeps the count
    ''' from before removal and sizes Tk.
    ''' </summary>
    Private Mband, NbTime, NumEff, NumEff0 As Integer
    ''' <summary>
    ''' Beta is the Newmark β, set to 0.25 before stepping. Crate is the share of the full beam
    ''' matrix blended into element kinds 3 and 4. DeltaMax and DeltaMaxb are the peak displacements
    ''' of the current and previous load cycles. The max fields hold the largest diagonal entries
    ''' written in the result header.
    ''' </summary>
    Private Beta, Cmax, Crate, DeltaMax, DeltaMaxb, RKmax, RMmax As Single      '2007.7.2[Crate追加]
    ''' <summary>
    ''' Idiag(j) is the slot of column j's diagonal in the skyline arrays, with Idiag(0) = 0. Column
    ''' j therefore holds Idiag(j) - Idiag(j-1) entries, and entry (i, j) with i &lt;= j sits at
    ''' Idiag(j) - j + i. Idiag0 keeps the profile from before MatrixReduct. KAccSet flags equations
    ''' with prescribed vibration input. KcheckP flags equations left out of the convergence peak.
    ''' </summary>
    Private Idiag(), Idiag0(), KAccSet(), KcheckP() As Integer
    ''' <summary>
    ''' Kcomp maps an input node to its position in the band-reducing order, and KRcomp is its
    ''' inverse. KCLvib lists the equations whose acceleration is prescribed. KDispSet flags
    ''' equations whose velocity and displacement DispCalc must not overwrite.
    ''' </summary>
    Private Kcomp(), KCLvib(), KDispMax(3), KDispSet() As Integer
    Private KFLvibMax(3), KEfmax(8), KEfmin(8), KPfmax(8), KPfmin(8) As Integer
    ''' <summary>
    ''' Lcomp maps an original dof number to its equation after reduction, or 0 once that dof has
    ''' been removed. Lr gives the first equation of each node for Ntype 3. NvarP gives the dof
    ''' count at each position.
    ''' </summary>
    Private KRcomp(), Lcomp(), Lr(), NvarP() As Integer
    ''' <summary>
    ''' Index 1 holds the state at the start of a step and index 2 the state at its end. Accel0,
    ''' Disp0 and Vel0 keep the state at the end of the previous load cycle for InitAdjust.
    ''' </summary>
    Private Accel0(), Accel1(), Accel2() As Single                              '2009.10.19
    ''' <summary>
    ''' End forces for each element and end produced by distributed loads and self-weight. ForceCalc
    ''' adds them to the end forces it gets from stiffness.
    ''' </summary>
    Private BarForce(,), BarShear(,), BarMoment(,) As Single
    ''' <summary>
    ''' Cmatb is the damping array in the same skyline layout as RKmatb. EForce holds element end
    ''' forces in local axes. Efb holds the element's end displacements gathered from TfD.
    ''' </summary>
    Private Cmatb(), Disp0(), Disp1(), Disp2(), DispMax(3), EForce(), Efb() As Single
    ''' <summary>
    ''' Ek and Em are the element stiffness and mass matrices, Ekb is Ek·Trans and Emb is a work
    ''' product. Fdirect keeps the static load that sat on each prescribed dof before RestCond.
    ''' FdirOut holds the reactions that are printed.
    ''' </summary>
    Private Ek(,), Ekb(,), Em(,), Emb(,), Fdirect(,), FdirOut(,) As Single
    ''' <summary>
    ''' FLoadVib is the current time-table row, FLoadVibI the previous row and FLoadVibX the value
    ''' actually applied, kept for output. RKmatb is the unfactored stiffness in skyline form.
    ''' </summary>
    Private FLoadVib(,), FLoadVibI(,), FLoadVibX(,), FLvibMax(3), RKmatb() As Single
    ''' <summary>
    ''' RMmatb is the mass in skyline form. TDispMax, TFLvibMax, Tfmax and Tfmin record the time or
    ''' angle at which each extreme occurred.
    ''' </summary>
    Private RMmatb(), TDispMax(3), TFLvibMax(3), Tfmax(8), Tfmin(8) As Single
    ''' <summary>
    ''' TfD is the right side before a solve and the solution after Solver2, indexed by equation.
    ''' ForceCalc reuses it as the total displacement vector, and ForceCalc2 reuses it as the nodal
    ''' force vector.
    ''' </summary>
    Private TfD() As Double
    ''' <summary>
    ''' Static displacement, or only the prescribed values when there is no static load, indexed by
    ''' original dof number.
    ''' </summary>
    Private TfS() As Single
    ''' <summary>
    ''' Working skyline matrix, factored in place by Solver1 and sized by NumEff0.
    ''' </summary>
    Private Tk() As Double
    ''' <summary>
    ''' Trans is the element rotation matrix set by TransMatrix. Vel1 and Vel2 follow the same start
    ''' and end-of-step scheme as the acceleration arrays.
    ''' </summary>
    Private Trans(,), Vel0(), Vel1(), Vel2() As Single                          '2009.10.19
    ''' <summary>
    ''' Extreme values for the nine force and stress slots described at FMaxMin.
    ''' </summary>
    Private Zfmax(8), Zfmin(8) As Single


    ''' <summary>
    ''' Solves one Newmark step for the new accelerations. It builds F - C(v1 + Δt/2·a1) - K(d1 +
    ''' Δt·v1 + (0.5-β)Δt²·a1) in TfD, forms M + βΔt²K + Δt/2·C in Tk, pins prescribed
    ''' accelerations, and then factors and solves. The caller must already have put this step's
    ''' loads in TfD, through TfVecClear plus LoadVibSet or LoadVibSet2. mh limits how many later
    ''' columns are scanned for the part of each row right of the diagonal.
    ''' </summary>
    Private Sub AccelCalc(ByVal mh As Integer)          'Newmark-β法の加速度計算

        Dim j, k, ic, je As Integer
        Dim fvm, a1, h1, h2, buf As Double

        ' Damping enters only for the second-order form. With KindVEqua = 0 the C term is skipped,
        ' and CmatSet never filled Cmatb.
        If KindVEqua = 1 Then               ''２階減衰常微分方程式の場合
            h2 = 0.5 * DTime
            ' With per-equation damping and no dampers, CmatSet fills only the diagonal of Cmatb,
            ' so each row needs just its diagonal entry.
            If (KindDamp = 1) And (Ndamp = 0) Then          ''ma法の減衰の場合
                For j = 1 To Norder                         ''損失ベクトル=Fv+c*vの作成
                    fvm = Cmatb(Idiag(j)) * (Vel1(j) + h2 * Accel1(j))
                    TfD(j) = TfD(j) - fvm
                Next
            Else
                ' Symmetric skyline product. Column j supplies row j's entries up to the diagonal.
                ' Later columns k, up to j+mh-1, supply the entries right of it wherever their
                ' profile reaches row j.
                For j = 1 To Norder                         ''損失ベクトル=Fv+c*vの作成
                    buf = 0
                    For k = Idiag(j - 1) + 1 To Idiag(j)
                        ' ic is the row of slot k in column j. For example, with Idiag(j-1) = 10,
                        ' Idiag(j) = 13 and j = 7, slots 11 to 13 give rows 5, 6 and 7.
                        ic = j - (Idiag(j) - k)
                        buf = buf + Cmatb(k) * (Vel1(ic) + h2 * Accel1(ic))
                    Next k
                    If j < Norder Then
                        je = j + mh - 1
                        If je > Norder Then je = Norder
                        For k = j + 1 To je
                            ' ic is the slot of entry (j, k) in column k. It lies in the profile
                            ' only if it comes after the last slot of column k-1.
                            ic = Idiag(k) - k + j
                            If ic > Idiag(k - 1) Then
                                buf = buf + Cmatb(ic) * (Vel1(k) + h2 * Accel1(k))
                            End If
                        Next k
                    End If
                    TfD(j) = TfD(j) - buf
                Next j
            End If
        End If

        ' Stiffness acts on the predictor d1 + Δt·v1 + (0.5-β)Δt²·a1. With β = 0.25 and Δt = 0.02,
        ' h1 is 0.0001.
        h1 = (0.5 - Beta) * DTime * DTime       ''Mainニュートン拡張法
        For j = 1 To Norder
            buf = 0
            For k = Idiag(j - 1) + 1 To Idiag(j)
                ic = j - (Idiag(j) - k)
                a1 = Disp1(ic) + DTime * Vel1(ic) + h1 * Accel1(ic)
                buf = buf + RKmatb(k) * a1
            Next k
            If j < Norder Then
                je = j + mh - 1
                If je > Norder Then je = Norder
                For k = j + 1 To je
                    ic = Idiag(k) - k + j
                    If ic > Idiag(k - 1) Then
                        a1 = Disp1(k) + DTime * Vel1(k) + h1 * Accel1(k)
                        buf = buf + RKmatb(ic) * a1
                    End If
                Next k
            End If
            TfD(j) = TfD(j) - buf
        Next j
        ' TKmatSet overwrites Tk, which Solver1 factored in the previous step. It must come before
        ' RestCond, which edits the matrix it builds.
        TKmatSet()                              ''Tk()の作成

        ''境界条件を考慮＝「計算に不要な自由度」と「予め与えられる加速度」を消去
        If (KindLvib = 1) And (KVibOff = 0) Then
            ' Each listed equation is replaced by a = Accel2(k), the value LoadVibSet or
            ' LoadVibSet2 wrote for this step. Its column times that value is moved to the right
            ' side of the other equations.
            For j = 1 To NLvib
                k = KCLvib(j)
                a1 = Accel2(k)                          '2009.10.29
                RestCond(k, Mband, Norder, a1)
            Next
        End If

        ' Solver1 takes no band argument. Solver2 uses Mband to limit the look-ahead of its back
        ' substitution.
        Solver1(Norder)             ''Mainガウス消去( Tk() → Tk(), TfD() の処理)から得られる加速度
        Solver2(Mband, Norder)      ''後退代入( Tk() → Tk(), TfD() の処理)から得られる加速度
        For j = 1 To Norder
            ' Prescribed equations keep the value already in Accel2; RestCond made the solve
            ' return that same value there anyway.
            If KAccSet(j) = 0 Then Accel2(j) = TfD(j)                       '2009.10.29
        Next j
    End Sub


    ''' <summary>
    ''' Gets starting accelerations from M·a = F, with TfD already holding the loads. Tk is loaded
    ''' with the reduced mass, factored and solved, and the result goes to Accel2 for every
    ''' equation. Stiffness and damping take no part.
    ''' </summary>
    Private Sub AccelInit(ByVal mh As Integer)          'Newmark-β法の初期加速度計算(減衰なし)
        Dim j As Integer

        ' Only the first NumEff slots belong to the reduced profile. Slots beyond them are never
        ' reached, because the solvers stay within Idiag.
        For j = 1 To NumEff
            Tk(j) = RMmatb(j)
        Next j

        Solver1(Norder)             ''Mainガウス消去( Tk() → Tk(), TfD() の処理)から得られる加速度
        Solver2(mh, Norder)         ''後退代入( Tk() → Tk(), TfD() の処理)から得られる加速度
        For j = 1 To Norder
            Accel2(j) = TfD(j)
        Next j

    End Sub


    ''' <summary>
    ''' Collects in KCLvib the equation numbers of every dof flagged in JLoadVib, by vibration point
    ''' and then by component. Dofs that MatrixReduct removed (Lcomp = 0) are skipped. AccelCalc
    ''' reads entries 1 to NLvib of this list.
    ''' </summary>
    Private Sub AccelPointSet()

        Dim j, k, ic, m, n, kk As Integer

        ReDim KCLvib(NLvib)
        m = 0
        For j = 1 To NPvib
            If Ntype < 3 Then
                ' Ntype 1 or 2 give every node Ndim dofs in original order. Ntype 3 takes the
                ' start and count from LrD and NvarPD.
                k = Ndim * (KPvib(j) - 1)                   ''(Ntype=1or2のとき)
                n = Ndim
            Else
                ic = KPvib(j)
                k = LrD(ic) - 1                             ''(Ntype=3のとき)
                n = NvarPD(ic)
            End If
            For ic = 1 To n
                If JLoadVib(j, ic) > 0 Then
                    kk = Lcomp(k + ic)
                    If (kk > 0) Then
                        m = m + 1
                        KCLvib(m) = kk
                    End If
                End If
            Next
        Next j

    End Sub


    ''' <summary>
    ''' Band width for Ntype 1 or 2 under a candidate numbering kcbuf (node to position). It takes
    ''' the largest position gap over element ends, two-node springs and two-node dampers and
    ''' converts it to dof rows. For example, Ndim = 3 and a largest gap of 4 give mb = 3·(4+1) =
    ''' 15. One-node springs and dampers, whose second node is 0, do not widen the band.
    ''' </summary>
    Public Sub BandWidth2(ByRef mb As Integer, ByVal kcbuf() As Integer)

        Dim j, ie, k, kd, i1, i2 As Integer

        kd = 0                          ''[要素]
        For ie = 1 To Nelem
            j = NNelem(ie, 1)
            k = NNelem(ie, 2)
            i1 = System.Math.Abs(kcbuf(j) - kcbuf(k))
            If i1 > kd Then kd = i1
        Next ie
        If Nspring > 0 Then             ''[バネ]
            For k = 1 To Nspring
                i1 = KPspring(k, 1)
                i2 = KPspring(k, 2)
                If i2 > 0 Then
                    j = System.Math.Abs(kcbuf(i1) - kcbuf(i2))
                    If j > kd Then kd = j
                End If
            Next k
        End If

        If Ndamp > 0 Then               ''[減衰]                                        'Ver.0.51で追加
            For j = 1 To Ndamp
                i2 = KPdamp(j, 2)
                If i2 > 0 Then
                    i2 = kcbuf(i2)
                    i1 = kcbuf(KPdamp(j, 1))
                    k = System.Math.Abs(i1 - i2)
                    If k > kd Then kd = k
                End If
            Next j
        End If

        mb = Ndim * (kd + 1)

    End Sub

    ''' <summary>
    ''' Band width for Ntype 3, where nodes carry different dof counts. For each connected pair it
    ''' sums nvarb over every position from the lower to the higher one, inclusive, and keeps the
    ''' largest sum. For example, positions 2 to 4 with counts 3, 2 and 3 give 8. nvarb is indexed
    ''' by position, as NvarPSet2 fills it.
    ''' </summary>
    Private Sub BandWidth3(ByRef mb As Integer, ByVal kcbuf() As Integer, ByVal nvarb() As Integer)

        Dim j, ie, k, kd, i1, i2, i3, i4, nn As Integer

        kd = 0                  ''[要素]
        For ie = 1 To Nelem
            j = NNelem(ie, 1)
            k = NNelem(ie, 2)
            i1 = kcbuf(j)
            i2 = kcbuf(k)
            ' The two positions are swapped so the summing loop runs upward. A For whose start is
            ' above its end would run zero times.
            If i1 > i2 Then
                i3 = i1
                i1 = i2
                i2 = i3
            End If
            nn = 0
            For j = i1 To i2
                nn = nn + nvarb(j)
            Next j
            If nn > kd Then kd = nn
        Next ie
        If Nspring > 0 Then     ''[バネ]
            For k = 1 To Nspring
                i3 = KPspring(k, 1)
                i4 = KPspring(k, 2)
                If i4 > 0 Then
                    i1 = kcbuf(i3)
                    i2 = kcbuf(i4)
                    If i1 > i2 Then
                        i3 = i1
                        i1 = i2
                        i2 = i3
                    End If
                    nn = 0
                    For j = i1 To i2
                        nn = nn + nvarb(j)
                    Next j
                    If nn > kd Then kd = nn
                End If
            Next k
        End If
        If Ndamp > 0 Then       ''[減衰]                                    'Ver.0.51で追加
            For j = 1 To Ndamp
                i2 = KPdamp(j, 2)
                If i2 > 0 Then
                    i2 = kcbuf(i2)
                    i1 = kcbuf(KPdamp(j, 1))
                    If i1 > i2 Then
                        i3 = i1
                        i1 = i2
                        i2 = i3
                    End If
                    nn = 0
                    For ie = i1 To i2
                        nn = nn + nvarb(ie)
                    Next ie
                    If nn > kd Then kd = nn
                End If
            Next j
        End If
        mb = kd

    End Sub

    ''' <summary>
    ''' Fills the damping array Cmatb over NumEff entries. It is either proportional, built entry by
    ''' entry from the reduced mass and stiffness, or diagonal only, taking Cmatrix(kc) where kc
    ''' counts kept dofs in original order as MmatSet does. Dampers are added last by DampSet. It
    ''' must run after MatrixReduct and MmatSet, since it reads the reduced RMmatb and uses Lcomp
    ''' and the reduced Idiag.
    ''' </summary>
    Private Sub CmatSet()

        Dim j, ic, kc As Integer

        ReDim Cmatb(NumEff)

        If KindDamp = 0 Then            ''Ｍマトリックスに比例するＣマトリックス 
            For j = 1 To NumEff
                ' For example, CoeffM = 0.1, CoeffK = 0.002, a mass entry of 10 and a stiffness
                ' entry of 500 give 1 + 1 = 2.
                Cmatb(j) = CoeffM * RMmatb(j) + CoeffK * RKmatb(j)      ''c=α*M+β*K
            Next j
        Else                            ''個別設定するＣマトリックス
            kc = 0
            For j = 1 To Nall
                If Nodemb(j) > 0 Then
                    kc = kc + 1
                    ic = Lcomp(j)
                    Cmatb(Idiag(ic)) = Cmatrix(kc)
                End If
            Next j
        End If

        If Ndamp > 0 Then                                       'Ver.0.51で追加
            DampSet()
        End If

    End Sub

    ''' <summary>
    ''' Builds the element mass Em and stiffness Ek for Ntype 1 or 2 in local axes and turns them to
    ''' global axes with Trans. c1 to c4 arrive from ElemMatrix as e·area/rl, 12·e·ri/rl³,
    ''' 6·e·ri/rl² and 2·e·ri/rl, and cmass is rou·area·rl. Ekb = Ek·Trans is always kept for local
    ''' end forces. With istage = 0, Ek is also replaced by Transᵀ·Ek·Trans for assembly. Callers
    ''' must zero Ek, Em and Trans first, because only nonzero entries are written.
    ''' </summary>
    Private Sub CoeffMatrix(ByVal istage As Integer, ByVal c1 As Single, ByVal c2 As Single,
                      ByVal c3 As Single, ByVal c4 As Single, ByVal cmass As Single, ByVal rlen As Single)

        Dim i, j, k As Integer
        Dim em44, em45, em46, em55, em56 As Single
        Dim em33, em36, em63 As Single
        Dim buf, em13 As Single

        ' A bar's mass is split 1/3 on a dof's own diagonal and 1/6 on the matching dof at the
        ' other end. For example, cmass = 6 gives 2 and 1.
        em13 = cmass / 6                            ''質量マトリックスの作成
        em44 = cmass / 3
        em55 = cmass / 3
        Select Case Ntype
            ' Ntype 1 has four dofs, two per end. The x and y blocks are identical, so rotation
            ' leaves the mass unchanged, and the mass transform below runs only for Ntype 2.
            Case 1
                For i = 1 To 4
                    Em(i, i) = em44
                Next i
                Em(1, 3) = em13
                Em(2, 4) = em13
                Em(3, 1) = em13
                Em(4, 2) = em13
                Ek(1, 1) = c1
                Ek(1, 3) = -c1
                Ek(3, 1) = -c1
                Ek(3, 3) = c1
            Case 2                                                              'KDdim=2
                ' Consistent beam terms for the transverse and rotation dofs, 2 and 3 at the first
                ' end and 5 and 6 at the second. For example, cmass = 70 gives em45 = 26 and em46
                ' = 9.
                em45 = cmass * 13 / 35
                em46 = cmass * 9 / 70
                em33 = cmass * rlen * rlen / 105
                em36 = cmass * rlen * rlen / 140
                em56 = cmass * rlen * 11 / 210
                em63 = cmass * rlen * 13 / 420
                Em(1, 1) = em44                                                 ''Em(nvar,nvar)の設定
                Em(1, 4) = em13
                Em(2, 2) = em45
                Em(2, 3) = em56
                Em(2, 5) = em46
                Em(2, 6) = -em63
                Em(3, 2) = em56
                Em(3, 3) = em33
                Em(3, 5) = em63
                Em(3, 6) = -em36
                Em(4, 1) = em13
                Em(4, 4) = em44
                Em(5, 2) = em46
                Em(5, 3) = em63
                Em(5, 5) = em45
                Em(5, 6) = -em56
                Em(6, 2) = -em63
                Em(6, 3) = -em36
                Em(6, 5) = -em56
                Em(6, 6) = em33

                ' Bending block: the rotation diagonal 2·c4 equals 4·e·ri/rl, and the rotation
                ' coupling c4 equals 2·e·ri/rl.
                Ek(1, 1) = c1                                                   ''Ek(nvar,nvar)の設定
                Ek(1, 4) = -c1
                Ek(2, 2) = c2
                Ek(2, 3) = c3
                Ek(2, 5) = -c2
                Ek(2, 6) = c3
                Ek(3, 2) = c3
                Ek(3, 3) = 2 * c4
                Ek(3, 5) = -c3
                Ek(3, 6) = c4
                Ek(4, 1) = -c1
                Ek(4, 4) = c1
                Ek(5, 2) = -c2
                Ek(5, 3) = -c3
                Ek(5, 5) = c2
                Ek(5, 6) = -c3
                Ek(6, 2) = c3
                Ek(6, 3) = c4
                Ek(6, 5) = -c3
                Ek(6, 6) = 2 * c4
        End Select
        ' The Ntype 2 mass is transformed in full as Transᵀ·Em·Trans, with Emb holding the
        ' intermediate Em·Trans.
        If Ntype = 2 Then
            For i = 1 To Nvar                                                   ''[Em(i,j)]の計算
                For j = 1 To Nvar
                    buf = 0
                    For k = 1 To Nvar
                        buf = buf + Em(i, k) * Trans(k, j)
                    Next k
                    Emb(i, j) = buf
                Next j
            Next i
            For i = 1 To Nvar
                For j = 1 To Nvar
                    buf = 0
                    For k = 1 To Nvar
                        buf = buf + Trans(k, i) * Emb(k, j)
                    Next k
                    Em(i, j) = buf
                Next j
            Next i
        End If
        ' Ekb maps global end displacements to local end forces. ForceCalc multiplies it by the
        ' displacements gathered in Efb.
        For i = 1 To Nvar                                                       ''[Ekb(i,j)]の計算（[Ek]*[Trnas]）
            For j = 1 To Nvar
                buf = 0
                For k = 1 To Nvar
                    buf = buf + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = buf
            Next j
        Next i
        ' Only assembly, with istage = 0, needs the global matrix. For force recovery Ek stays in
        ' local axes.
        If istage = 0 Then                                                      ''求めた[Ek(i,j)]の行列（[Ek*]）の計算
            For i = 1 To Nvar
                For j = 1 To Nvar
                    buf = 0
                    For k = 1 To Nvar
                        buf = buf + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = buf
                Next j
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Stiffness-only version of CoeffMatrix for Ntype 1 or 2, used when forces are recovered. No
    ''' mass is built and rlen is not read.
    ''' </summary>
    Private Sub CoeffMatrix2(ByVal istage As Integer, ByVal c1 As Single, ByVal c2 As Single,
                      ByVal c3 As Single, ByVal c4 As Single, ByVal rlen As Single)

        Dim i, j, k As Integer
        Dim buf As Single

        Select Case Ntype                                                       ''[Ek(i,j)]の計算
            Case 1
                Ek(1, 1) = c1
                Ek(1, 3) = -c1
                Ek(3, 1) = -c1
                Ek(3, 3) = c1
            Case 2                                                              'KDdim=2
                Ek(1, 1) = c1
                Ek(1, 4) = -c1
                Ek(2, 2) = c2
                Ek(2, 3) = c3
                Ek(2, 5) = -c2
                Ek(2, 6) = c3
                Ek(3, 2) = c3
                Ek(3, 3) = 2 * c4
                Ek(3, 5) = -c3
                Ek(3, 6) = c4
                Ek(4, 1) = -c1
                Ek(4, 4) = c1
                Ek(5, 2) = -c2
                Ek(5, 3) = -c3
                Ek(5, 5) = c2
                Ek(5, 6) = -c3
                Ek(6, 2) = c3
                Ek(6, 3) = c4
                Ek(6, 5) = -c3
                Ek(6, 6) = 2 * c4
        End Select
        For i = 1 To Nvar                                                       ''[Ekb(i,j)]の計算（[Ek]*[Trnas]）
            For j = 1 To Nvar
                buf = 0
                For k = 1 To Nvar
                    buf = buf + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = buf
            Next j
        Next i
        If istage = 0 Then                                                      ''求めた[Ek(i,j)]の行列（[Ek*]）の計算
            For i = 1 To Nvar
                For j = 1 To Nvar
                    buf = 0
                    For k = 1 To Nvar
                        buf = buf + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = buf
                Next j
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Stiffness-only version of CoeffMatrixSK for Ntype 3, where kc is the element kind. Kind 2
    ''' has full bending. Kind 3 leaves out the first end's rotation (dof 3) and kind 4 the second
    ''' end's (dof 6), using c2/4, c3/2 and 1.5·c4, and both are blended with full bending by Crate.
    ''' Kind 1 keeps only the axial terms.
    ''' </summary>
    Private Sub CoeffMatrix2SK(ByVal istage As Integer, ByVal kc As Integer, ByVal c1 As Single,
                  ByVal c2 As Single, ByVal c3 As Single, ByVal c4 As Single, ByVal rlen As Single)
        '2007.7.29[SubClass追加]

        Dim i, j, k As Integer
        Dim crate1, c2h, c3h, buf As Single

        crate1 = 1.0 - Crate
        Ek(1, 1) = c1
        Ek(1, 4) = -c1
        Ek(4, 1) = -c1
        Ek(4, 4) = c1
        c2h = 0.25 * c2
        c3h = 0.5 * c3

        Select Case kc
            Case 2                                                              'KDdim=2
                Ek(2, 2) = c2
                Ek(2, 3) = c3
                Ek(2, 5) = -c2
                Ek(2, 6) = c3
                Ek(3, 2) = c3
                Ek(3, 3) = 2 * c4
                Ek(3, 5) = -c3
                Ek(3, 6) = c4
                Ek(5, 2) = -c2
                Ek(5, 3) = -c3
                Ek(5, 5) = c2
                Ek(5, 6) = -c3
                Ek(6, 2) = c3
                Ek(6, 3) = c4
                Ek(6, 5) = -c3
                Ek(6, 6) = 2 * c4
            Case 3
                Ek(2, 2) = c2h
                Ek(2, 5) = -c2h
                Ek(2, 6) = c3h
                Ek(5, 2) = -c2h
                Ek(5, 5) = c2h
                Ek(5, 6) = -c3h
                Ek(6, 2) = c3h
                Ek(6, 5) = -c3h
                Ek(6, 6) = 1.5 * c4
            Case 4
                Ek(2, 2) = c2h
                Ek(2, 3) = c3h
                Ek(2, 5) = -c2h
                Ek(3, 2) = c3h
                Ek(3, 3) = 1.5 * c4
                Ek(3, 5) = -c3h
                Ek(5, 2) = -c2h
                Ek(5, 3) = -c3h
                Ek(5, 5) = c2h
        End Select
        ' The blend is (1-Crate)·reduced + Crate·full. With Crate = 0.001 the left-out rotation
        ' gets 0.002·c4 on its diagonal instead of 0, so the assembled matrix keeps a nonzero
        ' pivot there. Lower entries are copied from upper ones to keep Ek symmetric.
        If kc > 2 Then                      ''時間減衰係数がある場合
            Ek(2, 2) = crate1 * Ek(2, 2) + Crate * c2
            Ek(2, 3) = crate1 * Ek(2, 3) + Crate * c3
            Ek(3, 2) = Ek(2, 3)
            Ek(2, 5) = crate1 * Ek(2, 5) - Crate * c2
            Ek(5, 2) = Ek(2, 5)
            Ek(2, 6) = crate1 * Ek(2, 6) + Crate * c3
            Ek(6, 2) = Ek(2, 6)
            Ek(3, 3) = crate1 * Ek(3, 3) + Crate * 2 * c4
            Ek(3, 5) = crate1 * Ek(3, 5) - Crate * c3
            Ek(5, 3) = Ek(3, 5)
            Ek(3, 6) = crate1 * Ek(3, 6) + Crate * c4
            Ek(6, 3) = Ek(3, 6)
            Ek(5, 5) = crate1 * Ek(5, 5) + Crate * c2
            Ek(5, 6) = crate1 * Ek(5, 6) - Crate * c3
            Ek(6, 5) = Ek(5, 6)
            Ek(6, 6) = crate1 * Ek(6, 6) + Crate * 2 * c4
        End If

        For i = 1 To Nvar                                                       ''[Ekb(i,j)]の計算（[Ek]*[Trnas]）
            For j = 1 To Nvar
                buf = 0.0F
                For k = 1 To Nvar
                    buf = buf + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = buf
            Next j
        Next i

        If istage = 0 Then                                                      ''求めた[Ek(i,j)]の行列（[Ek*]）の計算
            For i = 1 To Nvar
                For j = 1 To Nvar
                    buf = 0
                    For k = 1 To Nvar
                        buf = buf + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = buf
                Next j
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Element mass and stiffness for Ntype 3 by kind kc. Kind 1 has axial and transverse bar terms
    ''' with no bending, and kind 2 is the full consistent beam. Kind 3 leaves out the first end's
    ''' rotation and kind 4 the second's, and both are blended with the full beam by Crate. The
    ''' axial terms are the same for every kind. The transform to global axes and the Ekb product
    ''' follow as in CoeffMatrix.
    ''' </summary>
    Private Sub CoeffMatrixSK(ByVal istage As Integer, ByVal kc As Integer, ByVal c1 As Single,
                      ByVal c2 As Single, ByVal c3 As Single, ByVal c4 As Single,
                      ByVal cmass As Single, ByVal rlen As Single)
        '2007.7.2[SubClass追加]

        Dim i, j, k As Integer
        Dim crate1, em44, em45, em46, em55, em56, em66, c2h, c3h, buf, em13 As Single
        Dim em33, em36, em63, em25, em26, em36m As Single
        Dim em22 As Single

        crate1 = 1.0 - Crate
        em13 = cmass / 6                            ''質量マトリックスの作成  '2007.7.23
        em44 = cmass / 3
        em55 = cmass / 3
        c2h = 0.25 * c2
        c3h = 0.5 * c3
        Em(1, 1) = em44
        Em(1, 4) = em13
        Em(4, 1) = em13
        Em(4, 4) = em44
        Ek(1, 1) = c1                                                               ''Ek(nvar,nvar)の設定
        Ek(1, 4) = -c1
        Ek(4, 1) = -c1
        Ek(4, 4) = c1

        Select Case kc
            ' Kind 1 uses the same 1/3 and 1/6 split in the transverse dofs as in the axial ones.
            ' Its translation blocks therefore need no rotation, which is why the kc > 1 test
            ' below skips the transform.
            Case 1                                                              'KDdim=1
                Em(2, 2) = em44
                Em(2, 5) = em13
                Em(5, 2) = em13
                Em(5, 5) = em44
            Case 2                                                              'KDdim=2
                em45 = cmass * 13 / 35
                em46 = cmass * 9 / 70
                em33 = cmass * rlen * rlen / 105
                em36 = cmass * rlen * rlen / 140
                em56 = cmass * rlen * 11 / 210
                em63 = cmass * rlen * 13 / 420
                Em(2, 2) = em45
                Em(2, 3) = em56
                Em(2, 5) = em46
                Em(2, 6) = -em63
                Em(3, 2) = em56
                Em(3, 3) = em33
                Em(3, 5) = em63
                Em(3, 6) = -em36
                Em(5, 2) = em46
                Em(5, 3) = em63
                Em(5, 5) = em45
                Em(5, 6) = -em56
                Em(6, 2) = -em63
                Em(6, 3) = -em36
                Em(6, 5) = -em56
                Em(6, 6) = em33
                Ek(2, 2) = c2
                Ek(2, 3) = c3
                Ek(2, 5) = -c2
                Ek(2, 6) = c3
                Ek(3, 2) = c3
                Ek(3, 3) = 2 * c4
                Ek(3, 5) = -c3
                Ek(3, 6) = c4
                Ek(5, 2) = -c2
                Ek(5, 3) = -c3
                Ek(5, 5) = c2
                Ek(5, 6) = -c3
                Ek(6, 2) = c3
                Ek(6, 3) = c4
                Ek(6, 5) = -c3
                Ek(6, 6) = 2 * c4
            Case 3
                em25 = cmass / 5
                em26 = 2 * cmass / 15
                em36m = -cmass * rlen / 20
                em55 = 8 * cmass / 15
                em56 = -7 * cmass * rlen / 60
                em66 = cmass * rlen * rlen / 30
                Em(2, 2) = em25
                Em(2, 5) = em26
                Em(2, 6) = em36m
                Em(5, 5) = em55
                Em(5, 6) = em56
                Em(6, 6) = em66
                Em(5, 2) = Em(2, 5)
                Em(6, 2) = Em(2, 6)
                Em(6, 5) = Em(5, 6)

                Ek(2, 2) = c2h
                Ek(2, 5) = -c2h
                Ek(2, 6) = c3h
                Ek(5, 2) = -c2h
                Ek(5, 5) = c2h
                Ek(5, 6) = -c3h
                Ek(6, 2) = c3h
                Ek(6, 5) = -c3h
                Ek(6, 6) = 1.5 * c4
            Case 4
                em55 = 8 * cmass / 15
                em56 = 7 * cmass * rlen / 60
                em25 = 2 * cmass / 15
                em66 = cmass * rlen * rlen / 30
                em36m = cmass * rlen / 20
                em22 = cmass / 5
                Em(2, 2) = em55
                Em(2, 3) = em56
                Em(2, 5) = em25
                Em(3, 3) = em66
                Em(3, 5) = em36m
                Em(5, 5) = em22
                Em(3, 2) = Em(2, 3)
                Em(5, 2) = Em(2, 5)
                Em(5, 3) = Em(3, 5)

                Ek(2, 2) = c2h
                Ek(2, 3) = c3h
                Ek(2, 5) = -c2h
                Ek(3, 2) = c3h
                Ek(3, 3) = 1.5 * c4
                Ek(3, 5) = -c3h
                Ek(5, 2) = -c2h
                Ek(5, 3) = -c3h
                Ek(5, 5) = c2h
        End Select
        ' The full-beam mass terms are recomputed here because the kind 3 and 4 branches reused
        ' em55 and em56 for other values.
        If kc > 2 Then                      ''時間減衰係数がある場合
            em45 = cmass * 13 / 35
            em46 = cmass * 9 / 70
            em33 = cmass * rlen * rlen / 105
            em36 = cmass * rlen * rlen / 140
            em56 = cmass * rlen * 11 / 210
            em63 = cmass * rlen * 13 / 420
            Em(2, 2) = crate1 * Em(2, 2) + Crate * em45
            Em(2, 3) = crate1 * Em(2, 3) + Crate * em56
            Em(3, 2) = Em(2, 3)
            Em(2, 5) = crate1 * Em(2, 5) + Crate * em46
            Em(5, 2) = Em(2, 5)
            Em(2, 6) = crate1 * Em(2, 6) - Crate * em63
            Em(6, 2) = Em(2, 6)
            Em(3, 3) = crate1 * Em(3, 3) + Crate * em33
            Em(3, 5) = crate1 * Em(3, 5) + Crate * em63
            Em(5, 3) = Em(3, 5)
            Em(3, 6) = crate1 * Em(3, 6) - Crate * em36
            Em(6, 3) = Em(3, 6)
            Em(5, 5) = crate1 * Em(5, 5) + Crate * em45
            Em(5, 6) = crate1 * Em(5, 6) - Crate * em56
            Em(6, 5) = Em(5, 6)
            Em(6, 6) = crate1 * Em(6, 6) + Crate * em33

            Ek(2, 2) = crate1 * Ek(2, 2) + Crate * c2
            Ek(2, 3) = crate1 * Ek(2, 3) + Crate * c3
            Ek(3, 2) = Ek(2, 3)
            Ek(2, 5) = crate1 * Ek(2, 5) - Crate * c2
            Ek(5, 2) = Ek(2, 5)
            Ek(2, 6) = crate1 * Ek(2, 6) + Crate * c3
            Ek(6, 2) = Ek(2, 6)
            Ek(3, 3) = crate1 * Ek(3, 3) + Crate * 2 * c4
            Ek(3, 5) = crate1 * Ek(3, 5) - Crate * c3
            Ek(5, 3) = Ek(3, 5)
            Ek(3, 6) = crate1 * Ek(3, 6) + Crate * c4
            Ek(6, 3) = Ek(3, 6)
            Ek(5, 5) = crate1 * Ek(5, 5) + Crate * c2
            Ek(5, 6) = crate1 * Ek(5, 6) - Crate * c3
            Ek(6, 5) = Ek(5, 6)
            Ek(6, 6) = crate1 * Ek(6, 6) + Crate * 2 * c4
        End If

        ' Kind 1 mass has no rotation terms and equal x and y blocks, so its transform is skipped.
        If kc > 1 Then
            For i = 1 To Nvar                                                       ''[Emb(i,j)]の計算
                For j = 1 To Nvar
                    buf = 0.0F
                    For k = 1 To Nvar
                        buf = buf + Em(i, k) * Trans(k, j)
                    Next k
                    Emb(i, j) = buf
                Next j
            Next i
            For i = 1 To Nvar
                For j = 1 To Nvar
                    buf = 0.0F
                    For k = 1 To Nvar
                        buf = buf + Trans(k, i) * Emb(k, j)
                    Next k
                    Em(i, j) = buf
                Next j
            Next i
        End If

        For i = 1 To Nvar                                                       ''[Ekb(i,j)]の計算（[Ek]*[Trnas]）
            For j = 1 To Nvar
                buf = 0.0F
                For k = 1 To Nvar
                    buf = buf + Ek(i, k) * Trans(k, j)
                Next k
                Ekb(i, j) = buf
            Next j
        Next i

        If istage = 0 Then                                                      ''求めた[Ek(i,j)]の行列（[Ek*]）の計算
            For i = 1 To Nvar
                For j = 1 To Nvar
                    buf = 0
                    For k = 1 To Nvar
                        buf = buf + Trans(k, i) * Ekb(k, j)
                    Next k
                    Ek(i, j) = buf
                Next j
            Next i
        End If

    End Sub


    ''' <summary>
    ''' Writes the cycle count, then the previous and current peak displacements and their
    ''' difference. iconv = 0 labels the count as a convergence iteration count; any other value
    ''' writes a plain count.
    ''' </summary>
    Private Sub ConvResultU(ByVal iconv As Integer, ByVal ik As Integer)

        Dim sbuf, buf As String
        Dim vchk As Single

        sbuf = "-------------------------------------------------------"
        SwK.WriteLine(sbuf)
        If iconv = 0 Then               ''これまでに収束なし
            buf = "収束繰返し回数," & Str(ik)
        Else
            buf = "繰返し回数," & Str(ik)
        End If
        SwK.WriteLine(buf)
        vchk = System.Math.Abs(DeltaMax - DeltaMaxb)                ''旧新変位の比較の差
        buf = "旧変位、新変位、差," & Str(DeltaMaxb)
        buf = buf & "," & Str(DeltaMax) & "," & Str(vchk)
        SwK.WriteLine(buf)

    End Sub


    ''' <summary>
    ''' Unit direction from point aval1 to point aval2, in slots 1 and 2. For example, (0,0) to
    ''' (3,4) gives (0.6, 0.8). The points must differ, because the length is used as a divisor.
    ''' </summary>
    Private Sub CosCalc2(ByVal aval1() As Single, ByVal aval2() As Single, ByRef acos() As Single)

        Dim j As Integer
        Dim aleng As Single
        Dim ab(2) As Single

        For j = 1 To 2
            ab(j) = aval2(j) - aval1(j)
        Next
        aleng = 0
        For j = 1 To 2
            aleng = aleng + ab(j) * ab(j)
        Next
        aleng = Math.Sqrt(aleng)
        For j = 1 To 2
            acos(j) = ab(j) / aleng
        Next
    End Sub


    ''' <summary>
    ''' Adds each damper's coefficient along its line into Cmatb. At each end node, the 2×2
    ''' translation block gains c1·n·nᵀ, where n is the unit direction from the first node to the
    ''' second node, or to the point DataDamp(i,1..2) when there is no second node. Only
    ''' upper-triangle entries are stored. Dofs that MatrixReduct removed (Lcomp = 0) are skipped.
    ''' </summary>
    Private Sub DampSet()                                       'Ver.0.51で追加

        Dim i, j, kb, kbase, k1, k2, nfix, kx, ii, kk As Integer
        Dim bt, c1, cb As Single
        Dim atbase(2), atbase2(2), cos1(2), r1(2), r2(2) As Single

        For i = 1 To Ndamp
            k1 = KPdamp(i, 1)
            r1(1) = X(k1)
            r1(2) = Y(k1)
            k2 = KPdamp(i, 2)                                   '2008.1.29
            If k2 > 0 Then                                      '2008.1.29
                r2(1) = X(k2)
                r2(2) = Y(k2)
            Else
                r2(1) = DataDamp(i, 1)
                r2(2) = DataDamp(i, 2)
            End If
            CosCalc2(r1, r2, cos1)
            c1 = DataDamp(i, 3)
            If Ntype < 3 Then
                kbase = Ndim * (k1 - 1)
            Else
                kbase = LrD(k1) - 1
            End If
            ' Only a node's first two dofs take damper terms; they are mapped to current equations
            ' through Lcomp.
            For j = 1 To 2
                atbase(j) = Lcomp(kbase + j)
            Next j

            For kx = 1 To 2
                nfix = atbase(kx)
                If nfix > 0 Then
                    bt = cos1(kx) * c1
                    For ii = kx To 2
                        kbase = atbase(ii)
                        If kbase > 0 Then
                            ' Slot of entry (nfix, kbase) in column kbase. Because ii >= kx and
                            ' Lcomp keeps a node's dofs in rising order, kbase is never below
                            ' nfix.
                            kb = Idiag(kbase) - kbase + nfix
                            Cmatb(kb) = Cmatb(kb) + bt * cos1(ii)
                        End If
                    Next ii
                End If
            Next kx

            ' Only two-node dampers reach this block. A damper to a fixed point changes the first
            ' node's block alone.
            If k2 > 0 Then                                      '2008.1.29
                If Ntype < 3 Then
                    kbase = Ndim * (k2 - 1)
                Else
                    kbase = LrD(k2) - 1
                End If
                For j = 1 To 2
                    atbase2(j) = Lcomp(kbase + j)
                Next j
                For kx = 1 To 2
                    nfix = atbase2(kx)
                    If nfix > 0 Then
                        bt = cos1(kx) * c1
                        For ii = kx To 2
                            kbase = atbase2(ii)
                            If kbase > 0 Then
                                kb = Idiag(kbase) - kbase + nfix
                                Cmatb(kb) = Cmatb(kb) + bt * cos1(ii)
                            End If
                        Next ii
                        ' Cross terms between the two nodes enter with the opposite sign and are
                        ' stored in whichever of the two equations is the later column. The cross
                        ' block is not symmetric in itself, so all four of its entries are added.
                        For ii = 1 To 2
                            kk = atbase(ii)
                            If kk > 0 Then
                                cb = bt * cos1(ii)
                                If (kk > nfix) Then
                                    kbase = Idiag(kk) - kk + nfix
                                Else
                                    kbase = Idiag(nfix) - nfix + kk
                                End If
                                Cmatb(kbase) = Cmatb(kbase) - cb
                            End If
                        Next ii
                    End If
                Next kx
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Writes displacement, velocity and acceleration per node at TimeNew to BarsVRCal3debug3.dat
    ''' in DirOpen, then halts at Stop. The dof mapping assumes Ndim dofs per node in original
    ''' order.
    ''' </summary>
    Private Sub Debug3()

        Dim i, ip, fn, widh, kc As Integer
        Dim buf, chead As String

        fn = FreeFile()
        chead = DirOpen & "\BarsVRCal3debug3.dat"
        FileOpen(fn, chead, OpenMode.Output)
        buf = "＜＜動的な変位、速度、加速度のデータ＞＞"
        WriteLine(fn, buf)
        buf = "時間、節点番号、各変位、各速度、各加速度"
        WriteLine(fn, buf)
        For ip = 1 To Npoint
            buf = Str(TimeNew) & ",  " & Str(ip)
            widh = Ndim * (ip - 1)
            For i = 1 To Ndim
                kc = widh + i                           ''kc=最終ベクトル[いま、変位]の変数番号
                buf = buf & ",  " & Str(Disp2(Lcomp(kc)))
            Next i
            For i = 1 To Ndim
                kc = widh + i                           ''kc=最終ベクトル[いま、速度]の変数番号
                buf = buf & ",  " & Str(Vel2(Lcomp(kc)))
            Next i
            For i = 1 To Ndim
                kc = widh + i                           ''kc=最終ベクトル[いま、加速度]の変数番号
                buf = buf & ",  " & Str(Accel2(Lcomp(kc)))
            Next i
            PrintLine(fn, buf)
        Next ip
        FileClose(fn)
        Stop

    End Sub


    ''' <summary>
    ''' Lists each original dof with its Nodemb and Lcomp values to the same diagnostic file,
    ''' replacing what was there, then halts at Stop.
    ''' </summary>
    Private Sub Debug4()

        Dim j, fn As Integer
        Dim buf, chead As String

        fn = FreeFile()
        chead = DirOpen & "\BarsVRCal3debug3.dat"
        FileOpen(fn, chead, OpenMode.Output)
        buf = "＜＜Nodemb()とLcomp()のデータ＞＞"
        WriteLine(fn, buf)
        buf = "元行列の変数番号、Nodemb()、Lcomp()"
        WriteLine(fn, buf)
        For j = 1 To Nall
            buf = Str(j) & ",  " & Str(Nodemb(j)) & ",  " & Str(Lcomp(j))
            PrintLine(fn, buf)
        Next j
        FileClose(fn)
        Stop

    End Sub

    ''' <summary>
    ''' Lists TfD for dofs 1 to Nall to the same diagnostic file, replacing its contents, then halts
    ''' at Stop.
    ''' </summary>
    Private Sub Debug5()

        Dim j, fn As Integer
        Dim buf, chead As String

        fn = FreeFile()
        chead = DirOpen & "\BarsVRCal3debug3.dat"
        FileOpen(fn, chead, OpenMode.Output)
        buf = "＜＜右辺ベクトルのデータ＞＞"
        WriteLine(fn, buf)
        buf = "元行列の変数番号、TfD()"
        WriteLine(fn, buf)
        For j = 1 To Nall
            buf = Str(j) & ",  " & Str(TfD(j))
            PrintLine(fn, buf)
        Next j
        FileClose(fn)
        Stop

    End Sub


    ''' <summary>
    ''' Writes the current element matrix Ek row by row to the same diagnostic file, then halts at
    ''' Stop.
    ''' </summary>
    Private Sub Debug7()

        Dim i, j, fn As Integer
        Dim buf, chead As String

        fn = FreeFile()
        chead = DirOpen & "\BarsVRCal3debug3.dat"
        FileOpen(fn, chead, OpenMode.Output)
        buf = "要素マトリックス"
        WriteLine(fn, buf)
        WriteLine(fn, "行番号、各行列要素")
        For i = 1 To Nvar
            buf = Str(i)
            For j = 1 To Nvar
                buf = buf & ",  " & Str(Ek(i, j))
            Next j
            PrintLine(fn, buf)
        Next i
        FileClose(fn)
        Stop

    End Sub

    ''' <summary>
    ''' Newmark update with γ = 0.5: v2 = v1 + Δt/2·(a1+a2) and d2 = d1 + Δt·v1 + (0.5-β)Δt²·a1 +
    ''' βΔt²·a2, using the Accel2 that AccelCalc produced. For example, Δt = 0.1, β = 0.25, d1 = 0,
    ''' v1 = 1, a1 = 0 and a2 = 2 give v2 = 1.1 and d2 = 0.105. Equations flagged in KDispSet keep
    ''' the values LoadVibSet2 wrote.
    ''' </summary>
    Private Sub DispCalc()

        Dim j As Integer
        Dim buf, h1, h2 As Double

        h1 = 0.5 * DTime                ''T+Δt節点速度の計算
        For j = 1 To Norder
            If KDispSet(j) = 0 Then Vel2(j) = Vel1(j) + h1 * (Accel1(j) + Accel2(j))        '2009.10.19
        Next

        h1 = (0.5 - Beta) * DTime * DTime               ''次のT+Δt変位の計算
        h2 = Beta * DTime * DTime
        For j = 1 To Norder
            If KDispSet(j) = 0 Then
                buf = Disp1(j) + DTime * Vel1(j)
                Disp2(j) = buf + h1 * Accel1(j) + h2 * Accel2(j)          '2009.10.19
            End If
        Next

    End Sub

    ''' <summary>
    ''' Raises DeltaMax to the largest |Disp2| over equations not flagged in KcheckP. Because
    ''' DeltaMax only ever grows here, the caller resets it to 0 at the start of each cycle to get
    ''' that cycle's peak.
    ''' </summary>
    Private Sub DispCheck()

        Dim j As Integer
        Dim vm, v1 As Single

        vm = 0.0F
        For j = 1 To Norder
            If KcheckP(j) = 0 Then
                v1 = Math.Abs(Disp2(j))
                If v1 > vm Then vm = v1
            End If
        Next
        If vm > DeltaMax Then DeltaMax = vm

    End Sub

    ''' <summary>
    ''' Prepares element ie for CoeffMatrix or CoeffMatrixSK. Material data is reread only when the
    ''' element's material number differs from the cached kb; callers start with kb = 0 and pass e,
    ''' rou, area and ri back unchanged each time. It fills NPrefer with the element's equation
    ''' numbers, using 0 for a rotation the node lacks, and with istage &gt; 0 copies the end values
    ''' from TfD into Efb. Finally it computes length, direction and section constants and clears
    ''' Ek, Em and Trans.
    ''' </summary>
    Private Sub ElemMatrix(ByVal ie As Integer, ByVal istage As Integer, ByRef kb As Integer,
                       ByRef e As Single, ByRef rou As Single, ByRef area As Single,
                       ByRef ri As Single)

        Dim i, j, k, k1, kc, ke, kv As Integer
        Dim eir, eia, ear2, em1, em2, l1 As Single
        Dim cs, sn, rl As Single

        k = NumMat(ie)
        If k <> kb Then
            kb = k
            e = DataMat(k, 1)
            rou = RouMat(k)
            area = DataMat(k, 3)
            If Ntype > 1 Then ri = DataMat(k, 4)
        End If
        ke = 0
        kv = 0
        For j = 1 To 2                                      ''計算要素の存在する節点の番号の読み込み
            k = NNelem(ie, j)
            XE(j) = X(k)
            YE(j) = Y(k)
            ' Ntype 1 or 2 number a node's equations as Ndim in a row at its Kcomp position. Ntype
            ' 3 starts at Lr(k) with NvarP dofs, but always fills three element slots per end.
            If Ntype < 3 Then
                k1 = Ndim * (Kcomp(k) - 1)
                For i = 1 To Ndim
                    kv = kv + 1
                    k1 = k1 + 1
                    NPrefer(kv) = k1
                    If istage > 0 Then Efb(kv) = TfD(k1)
                Next i
            Else
                k1 = Lr(k) - 1
                kc = NvarP(Kcomp(k))
                For i = 1 To 3
                    kv = kv + 1
                    k1 = k1 + 1
                    If i > kc Then
                        NPrefer(kv) = 0
                    Else
                        NPrefer(kv) = k1
                    End If
                    If istage > 0 Then
                        If i > kc Then
                            Efb(kv) = 0
                        Else
                            Efb(kv) = TfD(k1)
                        End If
                    End If
                Next i
            End If
        Next j
        em1 = XE(2) - XE(1)
        em2 = YE(2) - YE(1)
        ' The end nodes must be distinct, because rl divides every term below.
        rl = Math.Sqrt(em1 * em1 + em2 * em2)
        sn = em2 / rl
        cs = em1 / rl
        ' For example, e = 200, area = 2, ri = 3 and rl = 2 give ear2 = 200, eir = 300, eia = 900,
        ' em1 = 900 and em2 = 600.
        ear2 = e * area / rl
        If Ntype > 1 Then
            eir = e * ri / rl
            eia = 12 * eir / (rl * rl)                          ''剛性マトリックス要素用定数の計算
            em1 = 6 * eir / rl
            em2 = 2 * eir
        End If
        l1 = rou * area * rl                                    ''部材の全重量

        For i = 1 To Nvar
            For j = 1 To Nvar
                Ek(i, j) = 0.0F
                Em(i, j) = 0.0F
                Trans(i, j) = 0.0F
            Next j
        Next i
        ' TransMatrix takes the sine as its first argument and the cosine as its second.
        TransMatrix(sn, cs)
        If Ntype < 3 Then
            CoeffMatrix(istage, ear2, eia, em1, em2, l1, rl)
        Else
            kc = KindElem(ie)
            CoeffMatrixSK(istage, kc, ear2, eia, em1, em2, l1, rl)      '2007.7.29[2007.7.23<削除] 
        End If

    End Sub


    ''' <summary>
    ''' Stiffness-only counterpart of ElemMatrix, used for force recovery. Caching, NPrefer and Efb
    ''' gathering work the same, but no density is read, Em is not cleared, and CoeffMatrix2 or
    ''' CoeffMatrix2SK build the matrix.
    ''' </summary>
    Private Sub ElemMatrix2(ByVal ie As Integer, ByVal istage As Integer, ByRef kb As Integer,
                   ByRef e As Single, ByRef area As Single, ByRef ri As Single)

        Dim i, j, k, k1, kc, ke, kv As Integer
        Dim eir, eia, ear2, em1, em2 As Single
        Dim cs, sn, rl As Single

        k = NumMat(ie)
        If k <> kb Then
            kb = k
            e = DataMat(k, 1)
            area = DataMat(k, 3)
            If Ntype > 1 Then ri = DataMat(k, 4)
        End If
        ke = 0
        kv = 0
        For j = 1 To 2                                      ''計算要素の存在する節点の番号の読み込み
            k = NNelem(ie, j)
            XE(j) = X(k)
            YE(j) = Y(k)
            If Ntype < 3 Then
                k1 = Ndim * (Kcomp(k) - 1)
                For i = 1 To Ndim
                    kv = kv + 1
                    k1 = k1 + 1
                    NPrefer(kv) = k1
                    If istage > 0 Then Efb(kv) = TfD(k1)
                Next i
            Else
                k1 = Lr(k) - 1
                kc = NvarP(Kcomp(k))
                For i = 1 To 3
                    kv = kv + 1
                    k1 = k1 + 1
                    NPrefer(kv) = k1
                    If i > kc Then
                        NPrefer(kv) = 0
                    Else
                        NPrefer(kv) = k1
                    End If
                    If istage > 0 Then
                        If i > kc Then
                            Efb(kv) = 0
                        Else
                            Efb(kv) = TfD(k1)
                        End If
                    End If
                Next i
            End If
        Next j
        em1 = XE(2) - XE(1)
        em2 = YE(2) - YE(1)
        rl = Math.Sqrt(em1 * em1 + em2 * em2)
        sn = em2 / rl
        cs = em1 / rl
        ear2 = e * area / rl
        If Ntype > 1 Then
            eir = e * ri / rl
            eia = 12 * eir / (rl * rl)
            em1 = 6 * eir / rl
            em2 = 2 * eir
        End If

        For i = 1 To Nvar
            For j = 1 To Nvar
                Ek(i, j) = 0.0F
                Trans(i, j) = 0.0F
            Next j
        Next i
        TransMatrix(sn, cs)
        If Ntype < 3 Then
            CoeffMatrix2(istage, ear2, eia, em1, em2, rl)
        Else
            kc = KindElem(ie)
            CoeffMatrix2SK(istage, kc, ear2, eia, em1, em2, rl)
        End If

    End Sub


    ''' <summary>
    ''' Writes point loads into TfD at the loaded node's equations for Ntype 1 or 2. Values are
    ''' assigned rather than added, so a later entry for the same node replaces an earlier one; this
    ''' is why InitialSet1S calls this before any load that adds.
    ''' </summary>
    Private Sub FLoadSet()                                          ''Ntype=1or2
        Dim j, i, kaxis As Integer

        For j = 1 To Nforce
            kaxis = Ndim * (Kcomp(KPforce(j)) - 1)
            For i = 1 To Ndim
                kaxis = kaxis + 1
                TfD(kaxis) = Force(j, i)
            Next i
        Next j
    End Sub


    ''' <summary>
    ''' Ntype 3 version. A node's equations start at its Lr, and the component count follows NvarP
    ''' at its position, so a node without a rotation dof takes no moment component.
    ''' </summary>
    Private Sub FLoadSet2()                                         ''Ntype=3
        Dim j, i, kaxis As Integer

        For j = 1 To Nforce
            kaxis = Lr(KPforce(j)) - 1
            For i = 1 To NvarP(Kcomp(KPforce(j)))
                kaxis = kaxis + 1
                TfD(kaxis) = Force(j, i)
            Next i
        Next j
    End Sub


    ''' <summary>
    ''' Tracks extremes over elements and output steps, each with its element, node and time or
    ''' angle c1. Slot 0 is axial stress, 1 axial force and 2 shear force. Slot 3 is the moment, or
    ''' for Ntype = 1 the shear stress with a maximum only. Slots 4 and 5 hold the two bending
    ''' stresses, 6 and 7 the two combined stresses, and 8 the shear stress, maximum only. ic = 0
    ''' means nothing is recorded yet; that first call seeds the slots from this end. ic = 2 means
    ''' the first end had no moment, so slots 3 to 5 are seeded at the first end that has one.
    ''' </summary>
    Private Sub FMaxMin(ByRef ic As Integer, ByVal ie As Integer, ByVal ii As Integer, ByVal jj As Integer,
                        ByVal c1 As Single, ByVal zbuf() As Single)

        Dim i, kb As Integer
        Dim zz As Single

        ' kb = 1 when this end carries a moment: always for Ntype 2, and for Ntype 3 at both ends
        ' of kind 2, the first end (jj = 0) of kind 4 and the second end of kind 3.
        kb = 0
        Select Case Ntype
            Case 2
                kb = 1
            Case 3
                If (KindElem(ie) = 2) Then
                    kb = 1
                Else
                    If jj = 0 Then
                        If KindElem(ie) = 4 Then kb = 1
                    Else
                        If KindElem(ie) = 3 Then kb = 1
                    End If
                End If
        End Select

        If ic = 0 Then
            For i = 0 To 2
                If i = 0 Then
                    zz = zbuf(0)
                Else
                    zz = EForce(jj + i)
                End If
                ' Seeds record element 1, because ForceCalc makes the first call with ic = 0 from
                ' its first element.
                KEfmax(i) = 1
                KEfmin(i) = 1
                KPfmax(i) = ii
                KPfmin(i) = ii
                Zfmax(i) = zz
                Zfmin(i) = zz
                Tfmax(i) = c1
                Tfmin(i) = c1
            Next i
            Select Case Ntype
                Case 1
                    KEfmax(3) = 1
                    KPfmax(3) = ii
                    Zfmax(3) = zbuf(1)
                    Tfmax(3) = c1
                Case Else
                    If kb > 0 Then
                        For i = 3 To 5
                            If i = 3 Then
                                zz = EForce(jj + i)
                            Else
                                zz = zbuf(i - 3)
                            End If
                            KEfmax(i) = 1
                            KEfmin(i) = 1
                            KPfmax(i) = ii
                            KPfmin(i) = ii
                            Zfmax(i) = zz
                            Zfmin(i) = zz
                            Tfmax(i) = c1
                            Tfmin(i) = c1
                        Next i
                    End If
                    For i = 6 To 7
                        zz = zbuf(i - 3)
                        KEfmax(i) = 1
                        KEfmin(i) = 1
                        KPfmax(i) = ii
                        KPfmin(i) = ii
                        Zfmax(i) = zz
                        Zfmin(i) = zz
                        Tfmax(i) = c1
                        Tfmin(i) = c1
                    Next i
                    KEfmax(8) = 1
                    KPfmax(8) = ii
                    Zfmax(8) = zbuf(5)
                    Tfmax(8) = c1
            End Select
            ic = 1
            If (Ntype > 1) And (kb = 0) Then
                ic = 2
                Exit Sub
            End If
        Else
            For i = 0 To 2
                If i = 0 Then
                    zz = zbuf(0)
                Else
                    zz = EForce(jj + i)
                End If
                ' ElseIf is enough here: a value below the minimum cannot also be above the
                ' maximum, since both were seeded from the same value.
                If zz < Zfmin(i) Then
                    KEfmin(i) = ie
                    KPfmin(i) = ii
                    Zfmin(i) = zz
                    Tfmin(i) = c1
                ElseIf zz > Zfmax(i) Then
                    KEfmax(i) = ie
                    KPfmax(i) = ii
                    Zfmax(i) = zz
                    Tfmax(i) = c1
                End If
            Next i
            Select Case Ntype
                Case 1
                    zz = zbuf(1)
                    If zz > Zfmax(3) Then
                        KEfmax(3) = ie
                        KPfmax(3) = ii
                        Zfmax(3) = zz
                        Tfmax(3) = c1
                    End If
                Case Else
                    If kb > 0 Then
                        If ic = 1 Then
                            For i = 3 To 5
                                If i = 3 Then
                                    zz = EForce(jj + i)
                                Else
                                    zz = zbuf(i - 3)
                                End If
                                If zz < Zfmin(i) Then
                                    KEfmin(i) = ie
                                    KPfmin(i) = ii
                                    Zfmin(i) = zz
                                    Tfmin(i) = c1
                                ElseIf zz > Zfmax(i) Then
                                    KEfmax(i) = ie
                                    KPfmax(i) = ii
                                    Zfmax(i) = zz
                                    Tfmax(i) = c1
                                End If
                            Next i
                        Else
                            For i = 3 To 5
                                If i = 3 Then
                                    zz = EForce(jj + i)
                                Else
                                    zz = zbuf(i - 3)
                                End If
                                KEfmax(i) = ie
                                KEfmin(i) = ie
                                KPfmax(i) = ii
                                KPfmin(i) = ii
                                Zfmax(i) = zz
                                Zfmin(i) = zz
                                Tfmax(i) = c1
                                Tfmin(i) = c1
                            Next i
                            ic = 1
                        End If
                    End If
                    For i = 6 To 7
                        zz = zbuf(i - 3)
                        If zz < Zfmin(i) Then
                            KEfmin(i) = ie
                            KPfmin(i) = ii
                            Zfmin(i) = zz
                            Tfmin(i) = c1
                        ElseIf zz > Zfmax(i) Then
                            KEfmax(i) = ie
                            KPfmax(i) = ii
                            Zfmax(i) = zz
                            Tfmax(i) = c1
                        End If
                    Next i
                    ' Slot 8 tracks a maximum only; its value comes from |shear| times DataMat(iv,
                    ' 7).
                    zz = zbuf(5)
                    If zz > Zfmax(8) Then
                        KEfmax(8) = ie
                        KPfmax(8) = ii
                        Zfmax(8) = zz
                        Tfmax(8) = c1
                    End If
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Recovers element end forces and stresses at an output step and writes one line per element
    ''' end. It first rebuilds TfD as the total displacement, static TfS plus dynamic Disp2, in
    ''' equation order. Then for each element it multiplies Ekb by the gathered end values, adds the
    ''' load end forces, forms stresses from the section data of the element's material, and passes
    ''' them to FMaxMin. ForceCalc2 must follow, because it reuses the displacement vector left in
    ''' TfD.
    ''' </summary>
    Private Sub ForceCalc(ByVal istep As Integer)
        '----- 2007.7.8[Z方向の節点変位を追加ZDdim=1]
        Dim buf1, buf2 As String
        Dim i, j, i1, k, k1, k2, k3, ie, ii, jj, iv, kc, ic As Integer
        Dim em6, buf, Ap, T1, T2, T3, T4, cphi As Single
        Dim zbufa(5) As Single

        For j = 1 To Nall
            TfD(j) = 0                                  ''{Tf}=[Tfs]=[-Mb*Δδb]の計算から始める
        Next j
        ' The label T1 is the time for general response and the cycle angle otherwise; for
        ' example, NdivCyc = 36 and istep = 9 give 90.
        If KAnal = 0 Then
            buf1 = "時間、"
            T1 = TimeNew
        Else
            T1 = 360 * istep / NdivCyc
            buf1 = "角度、"
        End If
        buf2 = buf1 & "要素No.、節点No.、σf、軸力、剪断力"
        Select Case Ntype
            Case 1
                buf2 = buf2 & "、τ"
            Case Else
                buf2 = buf2 & "、Ｍ、     σ1b、σ2b、σ1A、σ2A、τ"
        End Select
        SwK.WriteLine("----------------------------------------------")
        SwK.WriteLine("＊＊ 応力・軸力等の出力 ＊＊")
        SwK.WriteLine(buf2)
        For j = 1 To Npoint
            If Ntype < 3 Then
                jj = Ndim * (j - 1)
                k1 = Ndim * (Kcomp(j) - 1)
                kc = Ndim
            Else
                jj = LrD(j) - 1
                k1 = Lr(j) - 1
                kc = NvarPD(j)
            End If
            For i = 1 To kc
                k2 = jj + i                                     ''演算４＝「最終ベクトル[き]」
                k3 = k1 + i
                ' k2 is the original dof and k3 the equation at the node's position. Removed dofs
                ' have Lcomp = 0, and element 0 of Disp2 is never written by the stepping
                ' routines, so those dofs take only TfS.
                TfD(k3) = TfS(k2) + Disp2(Lcomp(k2))
            Next
        Next
        i1 = 1
        ' ic = 0 at time 0 makes FMaxMin seed its extremes from the first element end. The
        ' converged frequency-response pass resets TimeNew to 0 so that this seeding happens again
        ' there.
        If TimeNew = 0 Then
            ic = 0
        Else
            ic = 1
        End If
        iv = 0
        For ie = 1 To Nelem                                 ''要素ごとの剛性マトリックスの作成
            ' iv is passed by reference and afterwards holds the element's material number, which
            ' the DataMat section lookups below rely on.
            ElemMatrix2(ie, i1, iv, em6, Ap, cphi)
            For j = 1 To Nvar                               ''要素に作用する力 {Ef} = [Em]*{Tff}の計算
                buf = 0
                For i = 1 To Nvar
                    buf = buf + Ekb(j, i) * Efb(i)
                Next i
                EForce(j) = buf
            Next j
            For j = 1 To 2
                ii = NNelem(ie, j)
                k = Ndim * (j - 1)
                T2 = EForce(k + 1)                          ''軸方向の力
                T3 = EForce(k + 2)                          ''せん断力
                ' The first end's axial force and the second end's shear are negated before the
                ' load end forces are added; the moment below is negated at the first end in the
                ' same way.
                If j = 1 Then
                    T2 = -T2
                Else
                    T3 = -T3
                End If
                EForce(k + 1) = T2 + BarForce(ie, j)        '2007.7.31
                EForce(k + 2) = T3 + BarShear(ie, j)        '2007.7.31
                k3 = 0
                ' Whether this end carries a moment follows the same kind rule as in FMaxMin.
                Select Case Ntype
                    Case 2
                        k3 = 1
                    Case 3
                        If j = 1 Then
                            If (KindElem(ie) = 2) Or (KindElem(ie) = 4) Then k3 = 1
                        Else
                            If (KindElem(ie) = 2) Or (KindElem(ie) = 3) Then k3 = 1
                        End If
                End Select
                zbufa(0) = EForce(k + 1) / Ap               ''軸方向応力
                If k3 = 0 Then
                    If Ntype = 1 Then
                        zbufa(1) = DataMat(iv, 4) * Math.Abs(EForce(k + 2)) / Ap     ''矩形の場合の公式(=3/2*S/Ap)
                    Else
                        ' With no moment at this end, both bending stresses are 0 and both
                        ' combined stresses equal the axial stress.
                        zbufa(1) = 0
                        zbufa(2) = 0
                        zbufa(3) = zbufa(0)
                        zbufa(4) = zbufa(0)
                        zbufa(5) = DataMat(iv, 7) * Math.Abs(EForce(k + 2)) / Ap
                    End If
                Else                                ''曲げモーメント逆符号に注意すること !!!
                    T4 = EForce(k + 3)              ''曲げモーメント
                    If j = 1 Then T4 = -T4
                    EForce(k + 3) = T4 + BarMoment(ie, j)   '2007.7.31
                    T2 = EForce(k + 3)
                    If j = 1 Then
                        ' Bending stresses at the two outer faces use section values DataMat(iv,
                        ' 5) and DataMat(iv, 6) with opposite signs, and the sign pattern reverses
                        ' between the two ends.
                        zbufa(1) = -T2 / DataMat(iv, 5)         ''外側の曲げ応力（＝-M/Z1)
                        zbufa(2) = T2 / DataMat(iv, 6)          ''外側の曲げ応力（＝M/Z2)
                    Else
                        zbufa(1) = T2 / DataMat(iv, 5)          ''外側の曲げ応力（＝M/Z1)
                        zbufa(2) = -T2 / DataMat(iv, 6)         ''外側の曲げ応力（＝-M/Z2)
                    End If
                    zbufa(3) = zbufa(0) + zbufa(1)              ''合計の曲げ応力
                    zbufa(4) = zbufa(0) + zbufa(2)              ''合計の曲げ応力
                    zbufa(5) = DataMat(iv, 7) * Math.Abs(EForce(k + 2)) / Ap     ''せん断応力
                End If
                ForceOut(ie, ii, k, T1, zbufa)              ''要素の節点ごとの出力
                FMaxMin(ic, ie, ii, k, T1, zbufa)
            Next j
        Next ie

    End Sub


    ''' <summary>
    ''' Computes nodal forces K·u from the total displacements ForceCalc left in TfD and writes them
    ''' for every node, then writes reactions at prescribed dofs. The stiffness is reassembled from
    ''' the elements into Tk on the original profile Idiag0, so dofs removed by MatrixReduct also
    ''' take part. A reaction is the computed force minus Fdirect, the load that was on the dof
    ''' before RestCond.
    ''' </summary>
    Private Sub ForceCalc2(ByVal istep As Integer, ByVal mb As Integer)

        Dim buf1, buf2 As String
        Dim Disb() As Single
        Dim ib, ic, id, ie, ip, [is], j, jj, kc, kb As Integer
        Dim irbase As Integer
        Dim sbuf, T1, F1, cc11, a1 As Single

        ReDim Disb(Nall)

        If KAnal = 0 Then
            buf1 = "時間、"
            T1 = TimeNew
        Else
            T1 = 360 * istep / NdivCyc
            buf1 = "角度、"
        End If
        ' Tk is cleared over NumEff0 because reassembly uses the original profile, which is larger
        ' than the reduced one.
        For [is] = 1 To NumEff0
            Tk([is]) = 0                                ''＊＊  Tf(j)=TuTs(j)*Tuo(j)+Tf(j)  の計算
        Next [is]
        j = 0
        kb = 0
        For ie = 1 To Nelem
            ElemMatrix2(ie, j, kb, F1, cc11, a1)
            Store()
        Next ie
        ' Row j of the symmetric product: first the entries (j, kc) for kc from j to j+mb-1,
        ' stored in column kc, then the entries for earlier columns, stored in column j. Each
        ' entry counts only if it lies inside its column's profile.
        For j = 1 To Nall                               ''  Tf(j)=TuTs(j)*Tuo(j)+Tf(j)  の計算
            F1 = 0
            ib = mb
            If j + mb - 1 > Nall Then ib = Nall - j + 1
            For ip = 1 To ib
                kc = j + ip - 1
                irbase = Idiag0(kc) - kc
                ic = irbase + j
                If ic > Idiag0(kc - 1) Then
                    F1 = F1 + Tk(ic) * TfD(kc)
                End If
            Next ip
            ib = j - 1
            If ib > mb - 1 Then ib = mb - 1
            If ib > 0 Then
                irbase = Idiag0(j) - j
                For ip = 1 To ib
                    kc = j - ip
                    ic = irbase + kc
                    If ic > Idiag0(j - 1) Then
                        F1 = F1 + Tk(ic) * TfD(kc)
                    End If
                Next ip
            End If
            ' Results go to Disb first, because TfD is still being read for later rows.
            Disb(j) = F1
        Next j
        For j = 1 To Nall
            TfD(j) = Disb(j)                                        ''TfD(j)=[余分力]
        Next j
        ' Only dofs flagged in Jdirect get reaction values; the rest keep the zero FdirOut was
        ' created with.
        For j = 1 To Nbound                     ''境界条件を与える自由度に対する反力の計算
            If Ntype < 3 Then
                ic = Ndim * (Kcomp(Nrest(j)) - 1)
                If Ntype = 1 Then
                    ib = 2
                Else
                    ib = 3
                End If
            Else
                id = Nrest(j)
                ic = Lr(id) - 1
                ib = NvarP(Kcomp(id))
            End If
            For jj = 1 To ib
                If Jdirect(j, jj) > 0 Then
                    id = ic + jj
                    sbuf = TfD(id)                          ''強制変位が存在する自由度に対する「余分力」（＝[Fdirect])
                    ' TfD now holds the applied static load at this dof for the all-node table,
                    ' and the remainder goes to FdirOut for the reaction table.
                    TfD(id) = Fdirect(j, jj)                '2008.1.16
                    FdirOut(j, jj) = sbuf - TfD(id)
                End If
            Next jj
        Next j

        ''**************************************************************************************************************
        buf2 = buf1 & "節点番号、Ｘ方向の力、Ｙ方向の力"
        If Ntype > 1 Then buf2 = buf2 & "、θ回りモーメント"
        SwK.WriteLine("----------------------------------------------")
        SwK.WriteLine("＊＊ 全節点の荷重出力 ＊＊")
        SwK.WriteLine(buf2)
        For j = 1 To Npoint
            If Ntype < 3 Then
                ic = Ndim * (Kcomp(j) - 1)
                If Ntype = 1 Then
                    ib = 2
                Else
                    ib = 3
                End If
            Else
                ic = Lr(j) - 1
                ib = NvarP(Kcomp(j))
            End If
            ForceOut2(j, ic, ib, T1)
        Next j
        ''**************************************************************************************************************

        SwK.WriteLine("----------------------------------------------")
        SwK.WriteLine("＊＊ 拘束節点の反力 ＊＊")
        SwK.WriteLine(buf2)
        For j = 1 To Nbound
            [is] = Nrest(j)
            If Ntype < 3 Then
                ic = Ndim * (Kcomp([is]) - 1)
                If Ntype = 1 Then
                    ib = 2
                Else
                    ib = 3
                End If
            Else
                ic = Lr([is]) - 1
                ib = NvarP(Kcomp([is]))
            End If
            ' Every dof of a restrained node is printed from FdirOut, so unflagged ones show 0.
            For jj = 1 To ib
                id = ic + jj
                TfD(id) = FdirOut(j, jj)                    ''境界条件を与える自由度に対する反力の計算
            Next jj
            ForceOut2([is], ic, ib, T1)
        Next j

    End Sub


    ''' <summary>
    ''' Writes one element-end line: label, element, node, axial stress, axial and shear forces. For
    ''' Ntype 1 the shear stress follows; otherwise the moment and five stresses, the first set off
    ''' by a wider gap. jj is the end's offset into EForce.
    ''' </summary>
    Private Sub ForceOut(ByVal ie As Integer, ByVal ii As Integer, ByVal jj As Integer,
                      ByVal c1 As Single, ByVal zbuf() As Single)

        Dim buf As String
        Dim i As Integer
        Dim zz As Single

        buf = Str(c1) & ",  " & Str(ie)
        buf = buf & ",  " & Str(ii) & ",  " & Str(zbuf(0))
        For i = 1 To 2
            zz = EForce(jj + i)
            buf = buf & ",  " & Str(zz)
        Next i
        Select Case Ntype
            Case 1
                buf = buf & ",  " & Str(zbuf(1))
            Case Else
                zz = EForce(jj + 3)
                buf = buf & ",  " & Str(zz)
                For i = 1 To 5
                    If i = 1 Then
                        buf = buf & ",     " & Str(zbuf(i))
                    Else
                        buf = buf & ",  " & Str(zbuf(i))

                    End If
                Next i
        End Select
        SwK.WriteLine(buf)

    End Sub


    ''' <summary>
    ''' Writes the label, node ip and nb consecutive TfD values starting after equation jj.
    ''' </summary>
    Private Sub ForceOut2(ByVal ip As Integer, ByVal jj As Integer, ByVal nb As Integer, ByVal c1 As Single)
        Dim buf As String
        Dim i As Integer
        Dim zz As Single

        buf = Str(c1) & ",  " & Str(ip)
        For i = 1 To nb
            zz = TfD(jj + i)
            buf = buf & ",  " & Str(zz)
        Next i

        SwK.WriteLine(buf)
    End Sub


    ''' <summary>
    ''' Adds equivalent nodal loads for uniform normal and tangential line loads on members, for
    ''' Ntype 1 or 2. Each end takes half of each total, and for Ntype 2 end moments of
    ''' ±Pnorm·L²/12. The normal load acts along (-dy, dx)/L and the tangential one along (dx,
    ''' dy)/L. It also assigns the end forces kept for ForceCalc, which WeightLoad later adds to, so
    ''' it must run first.
    ''' </summary>
    Private Sub HLoadSet()
        Dim j, k, kaxis, ie, isurf As Integer
        Dim w1, dx, dy, cphi, sphi, c1, sn, sn0 As Single
        Dim Bphi(2) As Single
        Dim nel(2), nknot(2) As Integer

        For isurf = 1 To Nsurf
            ie = KEsurf(isurf)
            For j = 1 To 2
                k = NNelem(ie, j)
                nel(j) = k
                XE(j) = X(k)
                YE(j) = Y(k)
            Next j
            dx = XE(2) - XE(1)
            dy = YE(2) - YE(1)
            c1 = Math.Sqrt(dx * dx + dy * dy)
            cphi = dy / c1
            sphi = dx / c1
            w1 = 0.5 * Pnorm(isurf) * c1
            sn = 0.5 * Ptang(isurf) * c1
            ' sn0 = w1·L/6, which is Pnorm·L²/12. For example, Pnorm = 2 and L = 3 give w1 = 3 and
            ' sn0 = 1.5.
            sn0 = w1 * c1 / 6
            For j = 1 To 2
                k = NNelem(ie, j)
                kaxis = Ndim * (Kcomp(k) - 1)
                TfD(kaxis + 1) = TfD(kaxis + 1) - w1 * cphi + sn * sphi
                TfD(kaxis + 2) = TfD(kaxis + 2) + w1 * sphi + sn * cphi
                If Ntype = 2 Then
                    If j = 1 Then
                        dx = sn0
                    Else
                        dx = -sn0
                    End If
                    TfD(kaxis + 3) = TfD(kaxis + 3) + dx
                End If
            Next j
            ' These are assigned, not added, so an element listed twice keeps only its last
            ' surface load here, while TfD receives both.
            BarForce(ie, 1) = sn                                '2007.7.31
            BarForce(ie, 2) = -sn                               '2007.7.31
            BarShear(ie, 1) = -w1                               '2007.7.31
            BarShear(ie, 2) = w1                                '2007.7.31
            If Ntype = 2 Then
                BarMoment(ie, 1) = sn0                          '2007.7.31
                BarMoment(ie, 2) = sn0                          '2007.7.31
            End If
        Next isurf

    End Sub


    ''' <summary>
    ''' Ntype 3 version of HLoadSet. Kinds 3 and 4 split the normal load 3/8 and 5/8, with the
    ''' larger share and a moment of Pnorm·L²/8 at the end whose rotation is kept. Other kinds split
    ''' it evenly, with Pnorm·L²/12 end moments where the element has a rotation dof. For example,
    ''' Pnorm = 8, L = 2 and kind 3 give end loads 6 and 10 and a moment of 4 at the second end.
    ''' </summary>
    Private Sub HLoadSet2()                                     ''Ntype=3 

        Dim Pew(2) As Double
        Dim i, j, k, ke, nfix As Integer
        Dim spvisc, dx, dy, rln As Double
        Dim spcosx, spcosy, spe As Double
        Dim nel(2), nknot(2) As Integer

        For i = 1 To Nsurf
            ke = KEsurf(i)
            For j = 1 To 2
                k = NNelem(ke, j)
                XE(j) = X(k)
                YE(j) = Y(k)
            Next j
            dx = XE(2) - XE(1)
            dy = YE(2) - YE(1)
            rln = Math.Sqrt(dx * dx + dy * dy)
            spcosy = dy / rln
            spcosx = dx / rln
            Select Case KindElem(ke)
                Case 3
                    Pew(1) = 3 * Pnorm(i) * rln / 8
                    Pew(2) = 5 * Pnorm(i) * rln / 8
                    spe = Pnorm(i) * rln * rln / 8
                Case 4
                    Pew(1) = 5 * Pnorm(i) * rln / 8
                    Pew(2) = 3 * Pnorm(i) * rln / 8
                    spe = Pnorm(i) * rln * rln / 8
                Case Else
                    Pew(1) = 0.5 * Pnorm(i) * rln
                    Pew(2) = Pew(1)
                    spe = Pew(1) * rln / 6
            End Select
            ' The tangential load is always split evenly.
            spvisc = 0.5 * Ptang(i) * rln
            For j = 1 To 2
                k = NNelem(ke, j)
                nfix = Lr(k) - 1
                TfD(nfix + 1) = TfD(nfix + 1) - Pew(j) * spcosy + spvisc * spcosx
                TfD(nfix + 2) = TfD(nfix + 2) + Pew(j) * spcosx + spvisc * spcosy
                ' Kind 2 gets moments at both ends, kind 4 only at the first end and kind 3 only
                ' at the second, matching the end rotations CoeffMatrixSK keeps.
                If (KindElem(ke) = 2) Or (KindElem(ke) = 4) Then    ''材構要素 a.2006.8.9
                    If j = 1 Then
                        TfD(nfix + 3) = TfD(nfix + 3) + spe
                    End If
                End If
                If (KindElem(ke) = 2) Or (KindElem(ke) = 3) Then    ''材構要素 a.2006.8.9
                    If j = 2 Then
                        TfD(nfix + 3) = TfD(nfix + 3) - spe
                    End If
                End If

            Next j
            BarForce(ke, 1) = spvisc
            BarForce(ke, 2) = -spvisc
            BarShear(ke, 1) = -Pew(1)
            BarShear(ke, 2) = Pew(2)
            If (KindElem(ke) = 2) Or (KindElem(ke) = 4) Then    ''材構要素
                BarMoment(ke, 1) = spe
            End If
            If (KindElem(ke) = 2) Or (KindElem(ke) = 3) Then    ''材構要素
                BarMoment(ke, 2) = spe
            End If
        Next i

    End Sub


    ''' <summary>
    ''' At the end of a load cycle, relaxes the state toward the previous cycle's end: new = 0.6·old
    ''' + 0.4·new for equations without prescribed acceleration. The result is then stored as the
    ''' reference for the next cycle. For example, old 1.0 and new 2.0 give 1.4. Prescribed
    ''' equations are stored unchanged.
    ''' </summary>
    Private Sub InitAdjust(ByVal nx As Integer)        ''10%ずつ戻して「収束」判定（修正）

        Dim j As Integer
        Dim a1, a2 As Single
        a1 = 0.6F                   '旧値戻し率
        a2 = 1.0F - a1              '新値変化率

        For j = 1 To nx
            If KAccSet(j) = 0 Then
                Accel2(j) = a1 * Accel0(j) + a2 * Accel2(j)     '2009.10.29
                Disp2(j) = a1 * Disp0(j) + a2 * Disp2(j)
                Vel2(j) = a1 * Vel0(j) + a2 * Vel2(j)           '2009.10.29
            End If
            Accel0(j) = Accel2(j)
            Disp0(j) = Disp2(j)
            Vel0(j) = Vel2(j)
        Next

    End Sub

    ''' <summary>
    ''' Sets the element dof count (4 for Ntype 1, otherwise 6) and Nall, sizes the shared vectors
    ''' and element work arrays, and builds Nodemb and, for Ntype 3, the node start table Lr. It
    ''' must run after PnumImproveNew, since Lr follows Kcomp and NvarP.
    ''' </summary>
    Private Sub InitBase()

        Dim j, jp, k, ki As Integer
        If Ntype = 1 Then
            Nvar = 4
        Else
            Nvar = 6
        End If
        Nall = Ndim * Npoint

        ReDim TfD(Nall), TfS(Nall)
        ReDim Kdispmb(Nall), Nodemb(Nall)
        ReDim Ek(Nvar, Nvar), Ekb(Nvar, Nvar), Trans(Nvar, Nvar)
        ReDim Em(Nvar, Nvar), Emb(Nvar, Nvar), EForce(Nvar), Efb(Nvar)
        ReDim NPrefer(Nvar)
        ReDim BarForce(Nelem, 2), BarShear(Nelem, 2), BarMoment(Nelem, 2)
        ReDim Fdirect(Nbound, 3), FdirOut(Nbound, 3)

        If Ntype < 3 Then
            For jp = 1 To Npoint
                j = Ndim * (jp - 1)
                For k = 1 To Ndim
                    j = j + 1
                    ' Each dof is marked with its node number. A later 0 marks the dof for removal
                    ' by MatrixReduct.
                    Nodemb(j) = jp
                Next k
            Next jp
        Else                                        ''Ntype=3のとき
            ReDim LrD(Npoint), NvarPD(Npoint)
            NvarPDSet()
            ' Nall is the last node's start plus its count; for example, LrD(Npoint) = 10 with
            ' NvarPD = 3 gives 12.
            Nall = LrD(Npoint) - 1 + NvarPD(Npoint)

            ReDim Lr(Npoint)
            ki = 0
            ' Lr follows the band-reducing order: the node at position j gets the next free start,
            ' which then moves on by NvarP(j). For example, counts 2, 3 and 3 give starts 1, 3 and
            ' 6.
            For j = 1 To Npoint
                For k = 1 To Npoint
                    If Kcomp(k) = j Then
                        Lr(k) = ki + 1
                        ki = ki + NvarP(j)
                        Exit For
                    End If
                Next k
            Next j
        End If

        ' Only general response needs the time step's decimal form, which is used later to round
        ' TimeNew for output.
        If KAnal = 0 Then       '''一般応答の場合
            RoundPrep2(KindTime, NbTime, DTime)    ''時間メッシュについての整理
        End If

    End Sub


    ''' <summary>
    ''' Puts the static point and distributed loads into TfD. Point loads go first because they are
    ''' assigned, so the line loads added afterwards are not overwritten.
    ''' </summary>
    Private Sub InitialSet1S()

        If Nforce > 0 Then              ''点荷重についての整理
            If Ntype < 3 Then
                Call FLoadSet()         ''Ntype=1or2
            Else
                Call FLoadSet2()        ''Ntype=3
            End If
        End If
        If Nsurf > 0 Then               ''骨組部材に働く分布荷重NSurf≠0
            If Ntype < 3 Then
                Call HLoadSet()         '''Ntype=1or2
            Else
                Call HLoadSet2()        '''Ntype=3
            End If
        End If

    End Sub


    ''' <summary>
    ''' Works out the skyline profile node by node. For each position j it finds the lowest position
    ''' jg among nodes tied to node j by an element, spring or damper, searching from j-mb+1; each
    ''' of j's columns then reaches up to jg's first dof. A first pass totals the entries into
    ''' NumEff and sizes Tk, RKmatb and RMmatb. A second pass stores each column's diagonal slot in
    ''' Idiag and copies it to Idiag0. A node tied to nothing stops the run with a message.
    ''' </summary>
    Private Sub InitialSet2S(ByVal mb As Integer)
        Dim i, j, k, kk, kv, kvg, jg, kb, via, kd, ke, km, ie, kc As Integer
        Dim h, nfc(), nfe As Integer                ''2007.7.29[2007.7.23<追加]

        ReDim nfc(Npoint)
        nfe = 0
        ' via = Ndim(Ndim-1)/2 removes the triangle above the diagonal from the block count; it is
        ' 3 for Ndim = 3.
        via = CInt(Ndim * (Ndim - 1) / 2)
        For j = 1 To Npoint
            kv = j - mb + 1
            If kv < 0 Then kv = 1
            For i = kv To j
                nfc(i) = 0
            Next i
            kvg = KRcomp(j)
            For ie = 1 To Nelem
                ke = 0
                For k = 1 To 2
                    If NNelem(ie, k) = kvg Then
                        ke = 1
                        Exit For
                    End If
                Next k
                If ke > 0 Then
                    For k = 1 To 2
                        kb = Kcomp(NNelem(ie, k))
                        If kb <= j Then
                            nfc(kb) = 1
                        End If
                    Next k
                End If
            Next ie
            If Nspring > 0 Then
                For ie = 1 To Nspring
                    i = KPspring(ie, 1)
                    k = KPspring(ie, 2)
                    If i = kvg Then
                        If k > 0 Then
                            kb = Kcomp(k)
                            If kb <= j Then
                                nfc(kb) = 1
                            End If
                        End If
                    ElseIf k = kvg Then
                        kb = Kcomp(i)
                        If kb <= j Then
                            nfc(kb) = 1
                        End If
                    End If
                Next ie
            End If
            If Ndamp > 0 Then
                For kd = 1 To Ndamp
                    i = KPdamp(kd, 1)
                    k = KPdamp(kd, 2)
                    If i = kvg Then
                        If k > 0 Then
                            kb = Kcomp(k)
                            If kb <= j Then
                                nfc(kb) = 1
                            End If
                        End If
                    ElseIf k = kvg Then
                        kb = Kcomp(i)
                        If kb <= j Then
                            nfc(kb) = 1
                        End If
                    End If
                Next kd
            End If
            jg = 0
            For k = kv To j
                If nfc(k) > 0 Then
                    jg = k
                    Exit For
                End If
            Next k
            If jg = 0 Then
                MsgBox("対象列が見当たらないエラーが発生しました！", , "計算エラー")
                End                                         ''実行中止2008.2.5追加
            End If

            If Ntype < 3 Then
                h = j - jg + 1
                ' Node j's columns hold (j-jg)·Ndim + km entries for km = 1 to Ndim, which sums to
                ' h·Ndim² - via. For example, Ndim = 3, jg = 3 and j = 5 give 7 + 8 + 9 = 24 = 27
                ' - 3.
                nfe = nfe + h * Ndim * Ndim - via
            Else                                                    '2007.8.20 改造
                ' Ntype 3 adds, for each column, the full dof counts of earlier tied positions
                ' plus km for the node itself.
                kk = 0
                For ke = 1 To NvarP(j)
                    via = via + 1
                    For kc = jg To j
                        If kc < j Then
                            kk = kk + NvarP(kc)
                        Else
                            kk = kk + ke
                        End If
                    Next kc
                Next ke
                nfe = nfe + kk
            End If
        Next j

        NumEff = nfe
        NumEff0 = nfe
        ReDim Tk(NumEff), RKmatb(NumEff), RMmatb(NumEff)     ''配列RMatrixの次元決定
        ReDim Idiag(Nall), Idiag0(Nall)                      ''配列Idiagは、主軸要素の（一次元に直したとき）の番号1〜Norder
        nfe = 0
        via = 0

        For j = 1 To Npoint                                 ''Idiag(i)の計算
            kv = j - mb + 1
            If kv < 0 Then kv = 1
            For i = kv To j
                nfc(i) = 0
            Next i
            kvg = KRcomp(j)
            For ie = 1 To Nelem
                ke = 0
                For k = 1 To 2
                    If NNelem(ie, k) = kvg Then
                        ke = 1
                        Exit For
                    End If
                Next k
                If ke > 0 Then
                    For k = 1 To 2
                        kb = Kcomp(NNelem(ie, k))
                        If kb <= j Then
                            nfc(kb) = 1
                        End If
                    Next k
                End If
            Next ie
            If Nspring > 0 Then
                For ie = 1 To Nspring
                    i = KPspring(ie, 1)
                    k = KPspring(ie, 2)
                    If i = kvg Then
                        If k > 0 Then
                            kb = Kcomp(k)
                            If kb <= j Then
                                nfc(kb) = 1
                            End If
                        End If
                    ElseIf k = kvg Then
                        kb = Kcomp(i)
                        If kb <= j Then
                            nfc(kb) = 1
                        End If
                    End If
                Next ie
            End If
            If Ndamp > 0 Then
                For kd = 1 To Ndamp
                    i = KPdamp(kd, 1)
                    k = KPdamp(kd, 2)
                    If i = kvg Then
                        If k > 0 Then
                            kb = Kcomp(k)
                            If kb <= j Then
                                nfc(kb) = 1
                            End If
                        End If
                    ElseIf k = kvg Then
                        kb = Kcomp(i)
                        If kb <= j Then
                            nfc(kb) = 1
                        End If
                    End If
                Next kd
            End If
            jg = 0
            For k = kv To j
                If nfc(k) > 0 Then
                    jg = k
                    Exit For
                End If
            Next k
            If Ntype < 3 Then
                For km = 1 To Ndim
                    via = via + 1
                    For k = jg To j
                        If k = j Then
                            kk = km
                        Else
                            kk = Ndim
                        End If
                        For ke = 1 To kk
                            nfe = nfe + 1
                        Next ke
                    Next k
                    ' The running total after this column is the slot of its diagonal.
                    Idiag(via) = nfe
                Next km
            Else                                                            ''Ntype=3のとき
                For km = 1 To NvarP(j)
                    via = via + 1
                    For k = jg To j
                        If k < j Then
                            nfe = nfe + NvarP(k)
                        Else
                            nfe = nfe + km
                        End If
                    Next k
                    Idiag(via) = nfe
                Next km
            End If
        Next j
        For j = 1 To Nall
            Idiag0(j) = Idiag(j)
        Next j

    End Sub


    ''' <summary>
    ''' Reads row itime of the time table FLvibTime into FLoadVib for every flagged component and
    ''' advances itime. The table column is found by counting flagged components across points in
    ''' order. Past NvibTime it leaves FLoadVib holding the last row and sets kh = 1.
    ''' </summary>
    Private Sub LoadVibNew(ByRef kh As Integer, ByRef itime As Integer)

        Dim j, k, ic, kc, kk As Integer

        kh = 0
        If itime <= NvibTime Then
            kk = 0
            For j = 1 To NPvib
                If Ntype < 3 Then
                    kc = Ndim
                Else
                    k = KPvib(j)
                    kc = NvarPD(k)
                End If
                For ic = 1 To kc
                    If JLoadVib(j, ic) > 0 Then
                        kk = kk + 1
                        FLoadVib(j, ic) = FLvibTime(itime, kk)
                    End If
                Next
            Next j
            itime = itime + 1
        Else
            kh = 1
        End If

    End Sub

    ''' <summary>
    ''' Applies time-table vibration input for step istep. With kh = 0 it interpolates between the
    ''' previous row FLoadVibI and the current row FLoadVib. With kh = 1 (table ended) it applies
    ''' the last row once and sets kh = -1. With kh &lt; 0 it writes nothing and sets kh = -2 and
    ''' KVibOff = 1, after which the caller stops calling it and AccelCalc stops pinning. Values go
    ''' to TfD as forces for kind 0, or to Accel2 as accelerations.
    ''' </summary>
    Private Sub LoadVibSet(ByRef kh As Integer, ByVal kind As Integer, ByVal istep As Integer, _
                           ByVal nstepb As Integer)                                      'Ver.0.51で追加
        Dim rnx, rx, buf As Single
        Dim j, k, ic, mc, kc As Integer

        If kh >= 0 Then                                 '振動外力を崩していく場合
            If kh = 0 Then
                ' For example, nstepb = 4 and istep = 6 give rx = 0.5, halfway between the two
                ' rows. At multiples of nstepb, rx is 0 and the previous row applies exactly.
                rnx = istep Mod nstepb
                rx = rnx / nstepb
                rnx = 1 - rx
            End If
            For j = 1 To NPvib
                If Ntype < 3 Then
                    k = Ndim * (KPvib(j) - 1)
                    kc = Ndim
                Else
                    ic = KPvib(j)
                    k = LrD(ic) - 1
                    kc = NvarPD(ic)
                End If
                For ic = 1 To kc
                    If JLoadVib(j, ic) > 0 Then
                        If kh = 0 Then                  ''kh>0　荷重降伏後
                            buf = rnx * FLoadVibI(j, ic) + rx * FLoadVib(j, ic)
                        Else
                            buf = FLoadVib(j, ic)
                        End If
                        FLoadVibX(j, ic) = buf

                        mc = Lcomp(k + ic)
                        If mc > 0 Then
                            If kind = 0 Then                             ''一般応答解析の場合
                                TfD(mc) = buf
                            Else                                        ''周波数応答解析の場合
                                Accel2(mc) = buf
                            End If
                        End If
                    End If
                Next
            Next j
            If kh = 1 Then                              ''振動外力の減少が終了した最後の時間ステップの場合
                kh = -1                             ''加速度初期値の計算に入る（kh=-1)
            End If
        Else
            If kind = 1 Then                            ''周波数応答解析の場合
                ' Clearing KAccSet lets AccelCalc store solved accelerations for these equations
                ' once they are free.
                For j = 1 To Norder                     ''解終了後、KAccSet(j)の初期化
                    KAccSet(j) = 0
                Next
            End If
            kh = -2
            KVibOff = 1                                 ''振動外力の除荷終了後（k<-1)のときのみ１のままとする

        End If

    End Sub

    ''' <summary>
    ''' Harmonic vibration input for frequency response. Flagged component kk gets
    ''' DataFreq(kk,1)·sin(wa + Cp·DataFreq(kk,2)); wa grows by Dpai/NdivCyc per step and restarts
    ''' at 0 when istep reaches NdivCyc. Force input goes to TfD. Acceleration input sets Accel2 and
    ''' also sets velocity and displacement to the matching harmonic values -A·cos/w and -a/w²,
    ''' which DispCalc then leaves alone.
    ''' </summary>
    Private Sub LoadVibSet2(ByVal kind As Integer, ByVal istep As Integer)
        Dim w, wa, fnp, fsin, fcos, Cp As Single
        Dim j, k, kk, mc, kc, lc As Integer

        w = Dpai * FreqLVib                             ''円周波数
        If istep < NdivCyc Then                         ''istep<NdivCycは、初期加速度計算
            wa = Dpai * istep / NdivCyc
        Else
            wa = 0
        End If
        Cp = 0.017453294F
        kk = 0

        For j = 1 To NPvib
            If Ntype < 3 Then
                k = Ndim * (KPvib(j) - 1)
                kc = Ndim
            Else
                lc = KPvib(j)
                k = LrD(lc) - 1
                kc = NvarPD(lc)
            End If
            For lc = 1 To kc
                If JLoadVib(j, lc) > 0 Then
                    kk = kk + 1
                    fsin = Math.Sin(wa + Cp * DataFreq(kk, 2))      ''sinの計算
                    fcos = Math.Cos(wa + Cp * DataFreq(kk, 2))      ''cosの計算
                    fnp = DataFreq(kk, 1) * fsin                    ''加速度の計算
                    ' FLoadVibX records the value for the output table even when the dof itself
                    ' was removed.
                    FLoadVibX(j, lc) = fnp                          '振動外力の記録
                    mc = Lcomp(k + lc)
                    If mc > 0 Then
                        If kind = 0 Then                            '一般応答解析の場合
                            TfD(mc) = fnp
                        Else                                        '周波数応答解析の場合
                            Accel2(mc) = fnp
                            Vel2(mc) = -DataFreq(kk, 1) * fcos / w              ''速度
                            Disp2(mc) = -fnp / (w * w)                          ''変位
                        End If
                    End If
                End If
            Next lc
        Next j

    End Sub

    ''' <summary>
    ''' Largest diagonal entry of M, K and, when damping is used, C over the kept equations. The
    ''' maxima start at 0, so only positive diagonals register.
    ''' </summary>
    Private Sub MatMaxCalc()
        Dim j, ik As Integer                ''各係数マトリックス最大値出力

        For j = 1 To Norder
            ik = Idiag(j)
            If RMmatb(ik) > RMmax Then RMmax = RMmatb(ik)
            If RKmatb(ik) > RKmax Then RKmax = RKmatb(ik)
            If (KindVEqua > 0) Then
                If Cmatb(ik) > Cmax Then Cmax = Cmatb(ik)       ''C行列＞０のときのみ、ファイル記録
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds Lcomp, mapping each original dof to its equation in band order. It then removes every
    ''' dof with Nodemb = 0 from RKmatb and RMmatb in place: later equation numbers drop by one, the
    ''' removed row is cut from later columns that reach it, and the removed column is cut out, with
    ''' Idiag and NumEff kept in step. Finally it flags equations with prescribed vibration input in
    ''' KAccSet, and in KDispSet for frequency response. For frequency response it also flags in
    ''' KcheckP every equation of elements touching a vibration point.
    ''' </summary>
    Private Sub MatrixReduct()              ''spが小さくて済む（＝[注]Tk()の空き部分を利用）

        Dim j, k, k1, m, kc, ka, kb, kw, kk As Integer
        Dim ixx, ip, ids, nrr As Integer

        ReDim Lcomp(Nall)                   ''{Tf}ベクトル→{Tff}ベクトルへのマトリックスの作成
        k1 = 0
        ' Lcomp starts as a plain renumbering: Ntype 1 or 2 map a node's dof block to its Kcomp
        ' block, and Ntype 3 maps LrD starts to Lr starts.
        For j = 1 To Npoint                                         ''Ntype=3では、Ndim=1とする
            If Ntype < 3 Then
                m = Ndim * (j - 1)
                k = Ndim * (Kcomp(j) - 1)
                ixx = Ndim
            Else
                m = LrD(j) - 1
                k = Lr(j) - 1
                ixx = NvarPD(j)
            End If
            For kc = 1 To ixx
                m = m + 1
                k = k + 1
                Lcomp(m) = k
            Next kc
        Next j
        kw = Nall
        k1 = 0
        For j = 1 To Nall
            If Nodemb(j) = 0 Then                               ''Nodemb(j)=0[消去する自由度]のときのみ
                ka = Lcomp(j)
                ' Every later equation shifts down by one, so Lcomp stays a compact 1 to kw
                ' numbering.
                For k = 1 To Nall
                    If Lcomp(k) > ka Then Lcomp(k) = Lcomp(k) - 1
                Next k
                Lcomp(j) = 0
                ''条件の適用
                kb = ka + Mband - 1
                ' Going from the highest column down means each removal shifts only slots of
                ' columns already handled, so the Idiag values still to be read stay valid.
                If kb > kw Then kb = kw
                For k = kb To ka + 1 Step -1
                    kc = k - ka
                    ' kk is the slot of entry (ka, k); it exists only if column k reaches row ka.
                    kk = Idiag(k) - kc
                    If kk > Idiag(k - 1) Then
                        For m = kk + 1 To NumEff
                            RKmatb(m - 1) = RKmatb(m)
                            RMmatb(m - 1) = RMmatb(m)
                        Next m
                        RKmatb(NumEff) = 0
                        RMmatb(NumEff) = 0
                        NumEff = NumEff - 1
                        For ip = k To kw
                            Idiag(ip) = Idiag(ip) - 1
                        Next ip
                    End If
                Next k
                ''条件の適用　完了

                ids = Idiag(ka) - Idiag(ka - 1)
                ' Column ka's slots are squeezed out, and Idiag is re-indexed so the former column
                ' k becomes column k-1.
                If ka < kw Then
                    For k = Idiag(ka) + 1 To NumEff
                        RKmatb(k - ids) = RKmatb(k)
                        RMmatb(k - ids) = RMmatb(k)
                    Next k
                    For k = ka + 1 To kw
                        Idiag(k - 1) = Idiag(k) - ids
                    Next k
                End If
                ' The vacated tail is zeroed, so everything past the new NumEff holds zeros.
                For nrr = 1 To ids
                    RKmatb(NumEff - nrr + 1) = 0
                    RMmatb(NumEff - nrr + 1) = 0
                Next nrr
                kw = kw - 1
                NumEff = NumEff - ids
            End If
        Next j

        ' The flags are indexed by the reduced equation, through Lcomp.
        ReDim KAccSet(Norder), KDispSet(Norder)                     'Ver.0.51
        If KindLvib = 1 Then
            For j = 1 To NPvib
                k = KPvib(j)
                If Ntype < 3 Then
                    k1 = Ndim * (k - 1)
                    ixx = Ndim
                Else
                    k1 = LrD(k) - 1
                    ixx = NvarPD(k)
                End If
                For m = 1 To ixx
                    If JLoadVib(j, m) > 0 Then
                        KAccSet(Lcomp(k1 + m)) = 1
                        If KAnal = 1 Then KDispSet(Lcomp(k1 + m)) = 1       ''　Ver.0.51
                    End If
                Next
            Next j
        End If

        ' KcheckP covers both nodes of every element touching a vibration point, so their values
        ' stay out of the convergence peak in DispCheck.
        If KAnal = 1 Then                                           '''2008.2.19
            ReDim KcheckP(Norder)
            If KindLvib = 1 Then
                For j = 1 To NPvib
                    For k = 1 To Ndim
                        If JLoadVib(j, k) > 0 Then
                            For kc = 1 To Nelem
                                ka = 0
                                For kb = 1 To 2
                                    If NNelem(kc, kb) = KPvib(j) Then
                                        ka = 1
                                        Exit For
                                    End If
                                Next kb
                                If ka > 0 Then
                                    For kb = 1 To 2
                                        ids = NNelem(kc, kb)
                                        If Ntype < 3 Then
                                            k1 = Ndim * (ids - 1)
                                            ixx = Ndim
                                        Else
                                            k1 = LrD(ids) - 1
                                            ixx = NvarPD(ids)
                                        End If
                                        For ka = 1 To ixx
                                            KcheckP(Lcomp(k1 + ka)) = 1
                                        Next ka
                                    Next kb
                                End If
                            Next kc
                        End If
                    Next k
                Next j
            End If
        End If

    End Sub

    ''' <summary>
    ''' After ShellSortStd has ordered nodes by one array, re-sorts each run of equal values in work
    ''' by the other array (ybuf when kind = 1, otherwise xbuf) and reorders nsort within the run.
    ''' For example, work 1, 2, 2, 2, 5 has a run at places 2 to 4, and those three nodes are
    ''' ordered by their other value.
    ''' </summary>
    Private Sub MiniSort2(ByVal kind As Integer, ByRef nsort() As Integer, ByVal work() As Single, _
                         ByVal xbuf() As Single, ByVal ybuf() As Single)

        Dim ii, m, ip, jk, j1, iq, js, ir As Integer
        Dim kf, kind2() As Integer
        Dim work2(), cbuf As Single

        ReDim kind2(10), work2(10)
        j1 = 1
        Do                                                      ''１行に計算され座標の一致を処理する
            If work(j1) = work(j1 + 1) Then
                cbuf = work(j1)
                iq = j1
                For jk = j1 + 1 To Npoint
                    If cbuf <> work(jk) Then Exit For
                    ir = jk
                Next jk
                ' kf is the run length. kind2 starts as 1 to kf, so after sorting it tells where
                ' each run member goes.
                kf = ir - iq + 1
                ReDim kind2(kf), work2(kf)
                m = 0
                For jk = iq To ir
                    m = m + 1
                    kind2(m) = m
                    js = nsort(jk)
                    If kind = 1 Then                            ''Ｙ方向のソート
                        work2(m) = ybuf(js)
                    Else
                        work2(m) = xbuf(js)
                    End If
                Next jk
                Call ShellSortStd(kf, kind2, work2)
                For jk = 1 To kf
                    ii = iq + kind2(jk) - 1
                    kind2(jk) = nsort(ii)
                Next jk
                For jk = 1 To kf
                    ip = iq + jk - 1
                    nsort(ip) = kind2(jk)
                Next
                ' Scanning resumes after the run.
                j1 = ir + 1
            Else
                j1 = j1 + 1
            End If
        Loop While j1 < Npoint

    End Sub


    ''' <summary>
    ''' Replaces the diagonal of the reduced mass with RMmatrix values, one per kept dof in original
    ''' dof order, since kc counts only dofs with Nodemb &gt; 0. Off-diagonal entries from assembly
    ''' stay. It must follow MatrixReduct.
    ''' </summary>
    Private Sub MmatSet()

        Dim j, ic, kc As Integer

        kc = 0
        For j = 1 To Nall
            If Nodemb(j) > 0 Then
                kc = kc + 1
                ic = Lcomp(j)
                RMmatb(Idiag(ic)) = RMmatrix(kc)
            End If
        Next j

    End Sub

    ''' <summary>
    ''' Moves the end-of-step state to start-of-step and zeroes the end values. Each step's
    ''' prescribed accelerations must therefore be written again by LoadVibSet or LoadVibSet2 before
    ''' AccelCalc.
    ''' </summary>
    Private Sub NewStep(ByVal nx As Integer)       ''新しい時間ステップに移る

        Dim j As Integer
        For j = 1 To nx
            Accel1(j) = Accel2(j)
            Disp1(j) = Disp2(j)
            Vel1(j) = Vel2(j)
            Accel2(j) = 0
            Disp2(j) = 0
            Vel2(j) = 0
        Next
    End Sub


    ''' <summary>
    ''' Gives every position 2 dofs, and 3 to any node of an element whose kind is above 1; entries
    ''' are indexed by Kcomp position.
    ''' </summary>
    Private Sub NvarPSet()                                  ''[NvarP()配列の設定]

        Dim j, i, k As Integer

        For j = 1 To Npoint                                 ''点のみの変数個数の設定
            NvarP(Kcomp(j)) = 2                             ''NvarP(節点)
        Next j
        For j = 1 To Nelem
            If KindElem(j) > 1 Then                         ''棒の変数個数の設定（点＋棒）
                For i = 1 To 2
                    k = NNelem(j, i)
                    NvarP(Kcomp(k)) = 3
                Next i
            End If
        Next j
    End Sub


    ''' <summary>
    ''' Same rule as NvarPSet, for a given numbering kcbuf, writing into the array passed in. This
    ''' lets PnumImproveNew count dofs for candidate orders.
    ''' </summary>
    Private Sub NvarPSet2(ByVal kcbuf() As Integer, ByRef nvarb() As Integer)    ''[nvarb()配列の設定]

        Dim j, i, k As Integer

        For j = 1 To Npoint                                 ''点のみの変数個数の設定
            nvarb(kcbuf(j)) = 2                             ''nvarb(節点)
        Next j
        For j = 1 To Nelem
            If KindElem(j) > 1 Then                         ''棒の変数個数の設定（点＋棒）
                For i = 1 To 2
                    k = NNelem(j, i)
                    nvarb(kcbuf(k)) = 3
                Next i
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Chooses the node numbering from three candidates: input order, order by xbuf (jb = 1) or
    ''' order by ybuf (jb = 2), with ties broken by the other array. A sorted order is taken only if
    ''' its band is strictly smaller than the input order's band; it is then recomputed for the
    ''' winning key and copied into Kcomp, and into NvarP for Ntype 3. KRcomp is set as the inverse,
    ''' from position to node. For example, bands of 12 for input, 9 by x and 15 by y select the x
    ''' order with mb = 9.
    ''' </summary>
    Private Sub PnumImproveNew(ByRef mb As Integer, ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim j, m, jb, mba, mbb, mb0 As Integer
        Dim ksa(), ksb() As Integer

        ReDim ksa(Npoint), ksb(Npoint), Kcomp(Npoint), KRcomp(Npoint), NvarP(Npoint)
        For j = 1 To Npoint                             ''KtypeA
            Kcomp(j) = j
        Next j
        If Ntype = 3 Then Call NvarPSet2(Kcomp, NvarP)
        If Ntype < 3 Then
            BandWidth2(mb0, Kcomp)
        Else
            BandWidth3(mb0, Kcomp, NvarP)         ''KtypeA
        End If

        For jb = 1 To 2                                 ''KtypeB
            Call ShellSort2(jb, ksa, xbuf, ybuf)
            If Ntype = 3 Then Call NvarPSet2(ksa, ksb)
            If Ntype < 3 Then
                BandWidth2(mb, ksa)
            Else
                BandWidth3(mb, ksa, ksb)         ''KtypeB
            End If
            ' mba keeps the key with the smaller band; on a tie it stays with x.
            If jb = 1 Then
                mba = 1
                mbb = mb
            ElseIf mb < mbb Then
                mba = jb
                mbb = mb
            End If
        Next jb

        If mbb < mb0 Then                                ''KtypeB < KtypeA
            ' ksa was last filled by the y sort, so the winning order is rebuilt before it is
            ' copied.
            Call ShellSort2(mba, ksa, xbuf, ybuf)
            If Ntype = 3 Then Call NvarPSet2(ksa, ksb)
            If Ntype < 3 Then
                BandWidth2(mb, ksa)
            Else
                BandWidth3(mb, ksa, ksb)         ''KtypeB'
            End If
            For j = 1 To Npoint
                Kcomp(j) = ksa(j)
            Next j
            If Ntype = 3 Then
                For j = 1 To Npoint
                    NvarP(j) = ksb(j)               ''Ntype=3でmb(KtypeB')を採用のとき
                Next
            End If
        Else
            mb = mb0
        End If

        For j = 1 To Npoint
            m = Kcomp(j)                            ''KRcompの設定
            KRcomp(m) = j
        Next j

    End Sub

    ''' <summary>
    ''' Shows the remaining-time estimate b1·rmesh/crate in PictureBox2, where b1 is the seconds one
    ''' step took and rmesh the steps left. A negative b1 from crossing midnight is raised by 86400.
    ''' For example, 0.5 s per step, 120 steps and crate 1 give 60 s.
    ''' </summary>
    Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)

        Dim buf, tima As String
        Dim t1 As Single
        Dim g1 As Graphics = PictureBox2.CreateGraphics
        '-----2007.7.2[タイマーなし『crateを追加』]

        tima = ""
        If b1 < 0 Then b1 = b1 + 86400
        t1 = (b1 * rmesh) / crate
        Call TimConv(tima, t1)
        buf = "残り " & tima
        g1.Clear(Color.White)
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        g1.DrawString(buf, fnt, Brushes.Black, 1, 1)
        g1.Dispose() : fnt.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the result file Fy into SwK and writes the header: MK or MCK form by KindVEqua, title,
    ''' input file, analysis kind, static-load flag, step or cycle parameters, and the largest M, C
    ''' (if used) and K diagonals. It must run after MatMaxCalc so those maxima are set, and before
    ''' any other writer.
    ''' </summary>
    Private Sub ResFile1U()
        Dim Cd1, sbuf As String

        SwK = New System.IO.StreamWriter(Fy)
        If KindVEqua = 0 Then
            Cd1 = "ＭＫ型"
        Else
            Cd1 = "ＭＣＫ型"
        End If
        sbuf = "＜＜" & Cd1 & "部材２Ｄ振動応答解析の結果＞＞"
        SwK.WriteLine(sbuf)
        SwK.WriteLine(Title)
        sbuf = "［入力ﾃﾞｰﾀﾌｧｲﾙ］," & Fm
        SwK.WriteLine(sbuf)
        If KAnal = 0 Then
            sbuf = "一般応答"
        Else
            sbuf = "周波数応答"
        End If
        sbuf = "解析種類：" & sbuf
        SwK.WriteLine(sbuf)
        If KindSLoad = 0 Then
            SwK.WriteLine("静荷重なし")
        Else
            SwK.WriteLine("静荷重有り")
        End If
        sbuf = "＜パラメーター条件＞"
        SwK.WriteLine(sbuf)
        If KAnal = 0 Then
            sbuf = "計算打切り時間," & Str(TimeMax)
            SwK.WriteLine(sbuf)
            sbuf = "計算時間間隔, " & Str(DTime)
            SwK.WriteLine(sbuf)
            sbuf = "振動外力時間間隔の倍率," & Str(NstepF)
            SwK.WriteLine(sbuf)
            sbuf = "出力時間間隔の倍率," & Str(Nstep)
            SwK.WriteLine(sbuf)
        Else
            sbuf = "最大繰返し数," & Str(NKmax)
            SwK.WriteLine(sbuf)
            sbuf = "１周期分割数," & Str(NdivCyc)
            SwK.WriteLine(sbuf)
            sbuf = "収束判定誤差比率," & Str(EpsCalc)
            SwK.WriteLine(sbuf)
        End If
        sbuf = "-------------------------------------------------------"
        SwK.WriteLine(sbuf)
        SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊")
        sbuf = "Ｍ行列要素の最大値," & Str(RMmax)
        SwK.WriteLine(sbuf)
        If KindVEqua = 1 Then
            sbuf = "Ｃ行列要素の最大値," & Str(Cmax)
            SwK.WriteLine(sbuf)
        End If
        sbuf = "Ｋ行列要素の最大値," & Str(RKmax)
        SwK.WriteLine(sbuf)

    End Sub


    ''' <summary>
    ''' Writes the step header, the applied vibration value at each vibration point, and the total
    ''' displacement (TfS plus Disp2) at each node. It also updates the running absolute maxima of
    ''' vibration input and of displacement, where slot 0 is the resultant of the first two
    ''' components. kh = -2 means the input has been unloaded, so none is listed.
    ''' </summary>
    Private Sub ResFile2U(ByVal kh As Integer, ByVal istep As Integer)
        '----- 2007.7.8[Z方向の節点変位を追加ZDdim=1]
        Dim sbuf As String
        Dim buf1, buf2 As String
        Dim i, j, mm, ip, jj, kc As Integer
        Dim c1, c2, buf As Single
        Dim zbuf(3) As Single

        sbuf = "-------------------------------------------------------"
        SwK.WriteLine(sbuf)
        If KAnal = 0 Then
            buf1 = "＜時間メッシュ番号、時間＞"
            buf1 = buf1 & "," & Str(istep) & "," & Str(TimeNew)
            SwK.WriteLine(buf1)                 ''"＜時間＞"
            buf2 = "時間、"
            c2 = TimeNew                        ''s
        Else
            buf1 = "＜周期内メッシュ番号、角度、周期内時間＞"
            ' The label is the cycle angle and the time within the cycle; for example, NdivCyc =
            ' 40, istep = 10 and DTime = 0.005 give 90 and 0.05.
            c2 = 360 * istep / NdivCyc          ''度°
            c1 = DTime * istep                  ''s 
            buf1 = buf1 & "," & Str(istep) & "," & Str(c2) & "," & Str(c1)
            SwK.WriteLine(buf1)                 ''"＜角度、等＞"
            buf2 = "角度、"
        End If
        SwK.WriteLine("＜振動外力データ＞")
        If kh > -2 Then
            If KindLvib = 0 Then
                If Ntype = 1 Then
                    buf1 = buf2 & "節点番号、Ｘ方向の力、Ｙ方向の力"
                Else
                    buf1 = buf2 & "節点番号、Ｘ方向の力、Ｙ方向の力、θ回りモーメント"
                End If
            Else
                If Ntype = 1 Then
                    buf1 = buf2 & "節点番号、Ｘ方向の加速度、Ｙ方向の加速度"
                Else
                    buf1 = buf2 & "節点番号、Ｘ方向の加速度、Ｙ方向の加速度、θ角の加速度"
                End If
            End If
            SwK.WriteLine(buf1)
            ''"＜節点番号、初期値が与えられる自由度に対する、振動外力＞"
            For j = 1 To NPvib
                buf1 = Str(c2) & ",  " & Str(KPvib(j))
                For i = 1 To Ndim
                    buf = FLoadVibX(j, i)
                    buf1 = buf1 & ",  " & Str(buf)
                    If System.Math.Abs(buf) > System.Math.Abs(FLvibMax(i)) Then
                        FLvibMax(i) = buf                               ''全解析中で最大の振動外力の絶対最大値
                        KFLvibMax(i) = KPvib(j)                         ''そのときの節点番号
                        TFLvibMax(i) = c2                               ''そのときの時間
                    End If
                Next
                SwK.WriteLine(buf1)
            Next j
        Else
            SwK.WriteLine("  なし")
        End If

        SwK.WriteLine("＜変位データ＞")
        If Ntype = 1 Then
            buf1 = buf2 & "節点番号、δX、δY"
        Else
            buf1 = buf2 & "節点番号、δX、δY、θ"
        End If
        SwK.WriteLine(buf1)
        ''  "＜節点番号、すべての自由度に対する、変位＞"
        For ip = 1 To Npoint
            buf1 = Str(c2) & ",  " & Str(ip)
            If Ntype < 3 Then
                jj = Ndim * (ip - 1)
                kc = Ndim
            Else
                jj = LrD(ip) - 1
                kc = NvarPD(ip)
            End If
            c1 = 0
            For mm = 1 To kc
                i = jj + mm
                buf = TfS(i) + Disp2(Lcomp(i))
                buf1 = buf1 & ",  " & Str(buf)
                zbuf(mm) = buf                                          ''総計相対最大値を求めるための作業領域
                ' Only components 1 and 2 enter the resultant; for example, 3 and 4 give 5.
                If mm < 3 Then c1 = c1 + buf * buf
            Next
            SwK.WriteLine(buf1)
            zbuf(0) = Math.Sqrt(c1)                                     '' 総計相対最大値
            For mm = 0 To kc
                ' Extremes are compared by absolute value but stored with their sign.
                If System.Math.Abs(zbuf(mm)) > System.Math.Abs(DispMax(mm)) Then
                    DispMax(mm) = zbuf(mm)
                    KDispMax(mm) = ip                                  ''そのときの節点番号
                    TDispMax(mm) = c2                                  ''そのときの時間
                End If
            Next
        Next ip
    End Sub

    ''' <summary>
    ''' Writes the closing summary and builds CalcRes for the final message. For frequency response
    ''' with iconv 0 or 1, it only states that the run did not converge or converged only in the
    ''' last cycle. Otherwise it writes the largest vibration input and displacement, folds the
    ''' Ntype 2 and 3 force extremes into fewer slots, and writes max and min rows; only some rows
    ''' go to CalcRes.
    ''' </summary>
    Private Sub ResFile3U(ByVal iconv As Integer)
        Dim buf2, buf, sbuf As String
        Dim i, j As Integer
        Dim ic1 As Integer
        Dim kf1, kf2, kf3 As Integer

        buf = ""
        sbuf = "-------------------------------------------------------"
        SwK.WriteLine(sbuf)
        If (KAnal = 1) And (iconv < 2) Then                         ''KAnal=1即ち周波数応答の場合
            If iconv = 0 Then
                SwK.WriteLine("収束なし")
            Else
                SwK.WriteLine("最終回に収束有り")
            End If
        Else
            '---------------------------振動外力-----------------------------------
            SwK.WriteLine("＜振動外力と変位の最大値データ＞")
            buf2 = "注）絶対値の最大。"
            SwK.WriteLine(buf2)
            CalcRes = "＜変位の最大値データ＞"
            CalcRes = CalcRes & Cr & buf2
            buf2 = "変数項目、  最大値、          節点番号、"
            If KAnal = 0 Then
                buf2 = buf2 & "   時間"
            Else
                buf2 = buf2 & "   周期内角度"
            End If
            SwK.WriteLine(buf2)
            CalcRes = CalcRes & Cr & buf2

            For j = 1 To Ndim
                ' Components whose largest input stayed 0 are not listed.
                If FLvibMax(j) <> 0 Then
                    Select Case j                                       ''静的外力の出力
                        Case 1
                            buf2 = "Ｆvx"
                        Case 2
                            buf2 = "Ｆvy"
                        Case 3
                            buf2 = "Ｍv"
                    End Select
                    buf2 = buf2 & ",  "
                    buf2 = buf2 & Space(10 - Len(buf2)) & Str(FLvibMax(j)) & ",  "
                    buf2 = buf2 & Space(30 - Len(buf2)) & Str(KFLvibMax(j)) & ",  "
                    buf2 = buf2 & Space(42 - Len(buf2)) & Str(TFLvibMax(j))
                    SwK.WriteLine(buf2)
                End If
            Next j
            '----------------------------変位------------------------------------- ;
            For j = 0 To Ndim
                Select Case j
                    Case 0
                        buf2 = "全δ"
                    Case 1
                        buf2 = "δX"
                    Case 2
                        buf2 = "δY"
                    Case 3
                        buf2 = "θ"
                End Select
                buf2 = buf2 & ",  "
                buf2 = buf2 & Space(10 - Len(buf2)) & Str(DispMax(j)) & ",  "
                buf2 = buf2 & Space(30 - Len(buf2)) & Str(KDispMax(j)) & ",  "
                buf2 = buf2 & Space(42 - Len(buf2)) & Str(TDispMax(j))
                SwK.WriteLine(buf2)                 ''打ち出し
                ' CalcRes receives only the resultant and the two translation rows.
                If j < 3 Then                       '''2008.2.19
                    CalcRes = CalcRes & Cr & buf2   ''戻り値への書き込み
                End If
            Next j
            If Ntype <> 1 Then
                ' Slot 4 takes the larger maximum of the two bending stresses (4, 5), and slot 5
                ' the larger maximum of the two combined stresses (6, 7); minima are folded the
                ' same way, and slot 6 then takes the shear maximum from slot 8. The j = 4 pass
                ' must come first, because it reads slot 5, which the j = 6 pass overwrites.
                For j = 4 To 6 Step 2
                    If j = 4 Then
                        kf1 = 4
                        kf2 = 4
                        kf3 = 5
                    Else
                        kf1 = 5
                        kf2 = 6
                        kf3 = 7
                    End If
                    If Zfmax(j) > Zfmax(j + 1) Then
                        ic1 = 0
                    Else
                        ic1 = 1
                    End If
                    If ic1 = 0 Then
                        Zfmax(kf1) = Zfmax(kf2)
                        KEfmax(kf1) = KEfmax(kf2)
                        KPfmax(kf1) = KPfmax(kf2)
                        Tfmax(kf1) = Tfmax(kf2)
                    Else
                        Zfmax(kf1) = Zfmax(kf3)
                        KEfmax(kf1) = KEfmax(kf3)
                        KPfmax(kf1) = KPfmax(kf3)
                        Tfmax(kf1) = Tfmax(kf3)
                    End If
                    If Zfmin(j) < Zfmin(j + 1) Then
                        ic1 = 0
                    Else
                        ic1 = 1
                    End If
                    If ic1 = 0 Then
                        Zfmin(kf1) = Zfmin(kf2)
                        KEfmin(kf1) = KEfmin(kf2)
                        KPfmin(kf1) = KPfmin(kf2)
                        Tfmin(kf1) = Tfmin(kf2)
                    Else
                        Zfmin(kf1) = Zfmin(kf3)
                        KEfmin(kf1) = KEfmin(kf3)
                        KPfmin(kf1) = KPfmin(kf3)
                        Tfmin(kf1) = Tfmin(kf3)
                    End If
                Next j
                Zfmax(6) = Zfmax(8)
                KEfmax(6) = KEfmax(8)
                KPfmax(6) = KPfmax(8)
                Tfmax(6) = Tfmax(8)
            End If

            SwK.WriteLine(sbuf)
            SwK.WriteLine("＜応力・軸力等の最大・最小値データ＞")
            buf2 = "注）正負の最大、最小。"
            SwK.WriteLine(buf2)
            ' kf1 is the last slot printed, and it gets a max row only. Rows with j = 0 or j above
            ' kf3 also go to CalcRes.
            If Ntype = 1 Then
                kf1 = 3
                kf3 = 2
            Else
                kf1 = 6
                kf3 = 3
            End If
            CalcRes = CalcRes & Cr & "＜応力の最大・最小値データ＞"
            CalcRes = CalcRes & Cr & buf2
            buf2 = "変数項目、    変数値、          要素番号、  節点番号、"
            If KAnal = 0 Then
                buf2 = buf2 & "   時間"
            Else
                buf2 = buf2 & "   周期内角度"
            End If
            SwK.WriteLine(buf2)
            CalcRes = CalcRes & Cr & buf2
            For j = 0 To kf1
                Select Case j
                    Case 0
                        sbuf = "軸σf "
                    Case 1
                        sbuf = "軸力 "
                    Case 2
                        sbuf = "剪断力 "
                    Case 3
                        If Ntype = 1 Then
                            sbuf = "剪断τ "
                        Else
                            sbuf = "曲げＭ "
                        End If
                    Case 4
                        sbuf = "曲げσb "
                    Case 5
                        sbuf = "合計σA "
                    Case 6
                        sbuf = "剪断τ "
                End Select
                For i = 1 To 2
                    Select Case i
                        Case 1
                            buf2 = sbuf & "max,  "
                            buf2 = buf2 & Space(12 - Len(buf2)) & Str(Zfmax(j)) & ",  "
                            buf2 = buf2 & Space(32 - Len(buf2)) & Str(KEfmax(j)) & ",  "
                            buf2 = buf2 & Space(44 - Len(buf2)) & Str(KPfmax(j)) & ",  "
                            buf2 = buf2 & Space(56 - Len(buf2)) & Str(Tfmax(j))
                            SwK.WriteLine(buf2)
                            If (j = 0) Or (j > kf3) Then            '''2008.2.19
                                CalcRes = CalcRes & Cr & buf2
                            End If
                        Case 2
                            If j < kf1 Then
                                buf2 = sbuf & "min,  "
                                buf2 = buf2 & Space(12 - Len(buf2)) & Str(Zfmin(j)) & ",  "
                                buf2 = buf2 & Space(32 - Len(buf2)) & Str(KEfmin(j)) & ",  "
                                buf2 = buf2 & Space(44 - Len(buf2)) & Str(KPfmin(j)) & ",  "
                                buf2 = buf2 & Space(56 - Len(buf2)) & Str(Tfmin(j))
                                SwK.WriteLine(buf2)
                                If (j = 0) Or (j > kf3) Then            '''2008.2.19
                                    CalcRes = CalcRes & Cr & buf2
                                End If
                            End If
                    End Select
                Next i
            Next j
        End If
    End Sub

    ''' <summary>
    ''' Imposes the value ub on equation k of the skyline system in Tk and TfD. Column k times ub is
    ''' moved to the right side of the other equations within the band; the row and column are
    ''' zeroed, the diagonal is set to 1 and TfD(k) to ub. Solver1 and Solver2 then return ub there
    ''' while the matrix stays symmetric. It must run on the finished matrix, before Solver1. For
    ''' example, a coupling entry of 4 with ub = 0.5 lowers the other equation's TfD by 2.
    ''' </summary>
    Private Sub RestCond(ByVal k As Integer, ByVal mb As Integer, ByVal nx As Integer, ByVal ub As Single)
        Dim i, ii, ik, il, kx As Integer                        ''境界条件の適用（Ntype=3用）2007.10.6

        If k > 1 Then                                       ''同列部分の適用
            il = k - mb + 1
            If il < 1 Then il = 1
            For i = il To k - 1
                ii = k - i
                ' Slot of entry (i, k) in column k.
                ik = Idiag(k) - ii
                If ik > Idiag(k - 1) Then                               ''スカイライン内の場合
                    If ub <> 0 Then TfD(i) = TfD(i) - Tk(ik) * ub       ''ub=0[抜く荷重Tk()がすべて0]のとき
                    Tk(ik) = 0
                End If
            Next i
        End If
        If k < nx Then                                      ''同行部分の適用
            kx = mb
            If k + mb - 1 > nx Then kx = nx - k + 1
            For i = 2 To kx
                ' Slot of entry (k, k+i-1) in that later column; it exists only if the column
                ' reaches row k.
                ik = Idiag(k + i - 1) - i + 1
                If ik > Idiag(k + i - 2) Then                           ''スカイライン内の場合
                    If ub <> 0 Then                                     ''ub=0[抜く荷重Tk()がすべて0]のとき
                        ii = k + i - 1
                        TfD(ii) = TfD(ii) - Tk(ik) * ub
                    End If
                    Tk(ik) = 0
                End If
            Next i
        End If
        Tk(Idiag(k)) = 1
        TfD(k) = ub

    End Sub

    ''' <summary>
    ''' Reads the decimal form of zb. With a decimal point, kind = 1 and nb is the number of digits
    ''' after it, so a step of 0.005 gives 3. Without one, kind = 0 and nb is one more than the
    ''' number of trailing zeros, so 100 gives 3. RoundTreat receives both values.
    ''' </summary>
    Private Sub RoundPrep2(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)
        Dim buf As String
        Dim k, ks As Integer

        buf = LTrim(Str(zb))
        k = Len(buf)
        ks = InStr(buf, ".")
        If ks > 0 Then
            kind = 1
            nb = k - ks
        Else
            kind = 0
            nb = 0
            Do
                nb = nb + 1
            Loop While buf.Substring(k - nb, 1) = "0"
        End If

    End Sub


    ''' <summary>
    ''' Ranks nodes by xbuf (kind 1) or ybuf (kind 2), with ties broken by the other array, and
    ''' writes each node's rank into kcbuf as node to position.
    ''' </summary>
    Private Sub ShellSort2(ByVal kind As Integer, ByRef kcbuf() As Integer, ByVal xbuf() As Single, _
                          ByVal ybuf() As Single)

        Dim j As Integer
        Dim nsort() As Integer
        Dim work() As Single

        ReDim nsort(Npoint), work(Npoint)
        Select Case kind
            Case 1
                For j = 1 To Npoint
                    nsort(j) = j
                    work(j) = xbuf(j)
                Next j
            Case 2
                For j = 1 To Npoint
                    nsort(j) = j
                    work(j) = ybuf(j)
                Next j
        End Select

        Call ShellSortStd(Npoint, nsort, work)                  ''work()はソ－トされている
        Call MiniSort2(kind, nsort, work, xbuf, ybuf)           ''work(j1)=work(j1+1)の部分のソート
        For j = 1 To Npoint
            kcbuf(nsort(j)) = j
        Next

    End Sub
    ''' <summary>
    ''' Shell sort of work(1..nx) into ascending order, moving nsort along so it keeps each value's
    ''' original index. The gap halves each pass, so nx = 10 gives gaps 5, 2 and 1. Equal values may
    ''' change their relative order.
    ''' </summary>
    Private Sub ShellSortStd(ByVal nx As Integer, ByRef nsort() As Integer, ByRef work() As Single)

        Dim i, md, m1, ibase, kx As Integer
        Dim cbuf As Single

        '' nx：(1 - nx) 個の配列データ
        '' ソートデータは work(i)
        '' ソート番号は nsort(i) （初期値：同じ値）
        '' 大きい方から小さい方へ番号  nx -> 1 が並ぶ

        md = nx                     ''md = skip length
        Do While md > 1
            md = md \ 2                  ''midpoint
            m1 = md + 1
            For i = m1 To nx
                cbuf = work(i)          ''work の値
                ibase = nsort(i)        ''番号
                kx = i - md
                Do While 1
                    If work(kx) >= cbuf Then
                        work(kx + md) = work(kx)
                        nsort(kx + md) = nsort(kx)
                        kx = kx - md
                        If kx <= 0 Then Exit Do
                    Else
                        Exit Do
                    End If
                Loop
                work(kx + md) = cbuf        ''work の値
                nsort(kx + md) = ibase      ''元の位置
            Next
        Loop

    End Sub       '' ShellSortStd

    ''' <summary>
    ''' Factors the symmetric skyline matrix in Tk in place as L·D·Lᵀ for the first nx equations.
    ''' Each column's off-diagonal entries become L entries, already divided by the pivot of their
    ''' row, and the diagonal becomes D; column 1 needs no work. Each sum runs only over rows
    ''' present in both columns. It shows progress and lets the form process messages every 1000
    ''' columns. Solver2 must follow on the same Tk.
    ''' </summary>
    Private Sub Solver1(ByVal nx As Integer)
        Dim buf1, buf2 As String
        Dim nrc, j, k1, k2, ik, j1, k3, ke, kj, ie, kb, ke2 As Integer
        Dim buf As Double
        Dim g1 As Graphics = PictureBox2.CreateGraphics()
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        Dim brs As Brush = New SolidBrush(Color.Black)

        buf2 = ""
        buf1 = "ｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)
        Call Application.DoEvents()

        nrc = 0
        For j = 2 To nx                    ''[時刻tに対する増分方程式の係数マトリックス]及び[要素力Tf]の定式化
            k3 = Idiag(j) - j
            ik = Idiag(j - 1) - k3 + 1
            For kj = ik To j
                buf = 0
                j1 = Idiag(kj) - kj
                ke2 = 1
                If kj > 1 Then ke2 = Idiag(kj - 1) - j1 + 1
                ke = ik
                If ke2 > ik Then ke = ke2
                For ie = ke To kj - 1
                    If ke <= kj - 1 Then
                        kb = k3 + ie
                        ' This term is L(ie,j)·D(ie)·L(ie,kj). Tk(kb) already holds L(ie,j),
                        ' because column j's earlier rows were finished in this loop.
                        buf = buf + Tk(kb) * Tk(Idiag(ie)) * Tk(j1 + ie)
                    End If
                Next ie
                If kj = j Then
                    k2 = k3 + j
                    Tk(k2) = Tk(k2) - buf
                Else
                    k1 = Idiag(kj)
                    Tk(k3 + kj) = (Tk(k3 + kj) - buf) / Tk(k1)
                End If
            Next kj
            If nrc < 999 Then
                nrc = nrc + 1
            Else
                Call Application.DoEvents()
                nrc = 0
            End If
        Next j
        g1.Dispose() : fnt.Dispose() : brs.Dispose()
    End Sub

    ''' <summary>
    ''' Solves with the factors from Solver1 in three passes over TfD: forward substitution with the
    ''' unit L, division by the pivots D, and back substitution limited to mh later columns. A pivot
    ''' of zero or below stops the program with a message, so the matrix must be positive definite
    ''' after RestCond.
    ''' </summary>
    Private Sub Solver2(ByVal mh As Integer, ByVal nx As Integer)
        Dim buf1, buf2 As String
        Dim k1, k, k3, ie, ik, j1, k2, kj, i, j, Jm, csig As Integer
        Dim cbuf As Double
        Dim g1 As Graphics = PictureBox2.CreateGraphics()
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        Dim brs As Brush = New SolidBrush(Color.Black)

        buf2 = ""
        buf1 = "ｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)
        Call Application.DoEvents()

        For j = 2 To nx
            cbuf = 0                                            ''[Ftf]ベクトルの計算
            k1 = Idiag(j) - j
            k3 = Idiag(j - 1) - k1 + 1
            Jm = j - 1
            If k3 <> j Then
                For i = k3 To Jm
                    j1 = k1 + i
                    cbuf = cbuf + Tk(j1) * TfD(i)
                Next i
            End If
            TfD(j) = TfD(j) - cbuf
        Next j

        For j = 1 To nx                     ''Tf()ベクトルの計算
            k = Idiag(j)
            ' SwK is still unset if this happens during the static solve, before ResFile1U opens
            ' it; End then ends the whole program.
            If Tk(k) <= 0 Then                                           ''ソルバー２でピボットが負値になったとき
                buf1 = "ｿﾙﾊﾞｰ2でﾋﾟﾎﾞｯﾄが0以下になりました！"
                MsgBox(buf1, , "計算エラー")
                ' The result written so far is kept.
                If SwK IsNot Nothing Then SwK.Close()
                End                                         ''実行中止2008.2.5追加
            End If
            TfD(j) = TfD(j) / Tk(k)
        Next j

        For j = nx - 1 To 1 Step -1         ''{Tf()}ベクトルの計算
            ik = j + 1
            ie = ik + mh - 1
            If ie > nx Then ie = nx
            cbuf = 0
            For kj = ik To ie
                ' csig is the first row stored in column kj; only columns that reach row j
                ' contribute.
                csig = Idiag(kj - 1) - Idiag(kj) + kj + 1
                If csig <= j Then
                    k2 = Idiag(kj) - kj + j
                    cbuf = cbuf + Tk(k2) * TfD(kj)
                End If
            Next kj
            TfD(j) = TfD(j) - cbuf
        Next j
        g1.Dispose() : fnt.Dispose() : brs.Dispose()
    End Sub


    ''' <summary>
    ''' Adds springs into Tk and TfD before the stiffness is copied to RKmatb. A one-node spring
    ''' subtracts Cspring(k,1..2) from the node's first two diagonals and adds Fspring(k,1..2) to
    ''' the right side. A two-node spring along the unit direction n from the first node to the
    ''' second subtracts C·n·nᵀ within each node's translation block. It adds C·n·nᵀ to the cross
    ''' block in the later node's columns, and adds ±Fspring(k,1)·n at the two nodes.
    ''' </summary>
    Private Sub SpringSet()

        Dim i, j, k, im, ie, k1, k3, k4, kc, nspr, ig As Integer
        Dim alphe As Single
        Dim Trb(2), Trb2(2), c1(2), c2(2), qrz(2), qrz2(2) As Single

        For k = 1 To Nspring
            If KPspring(k, 2) = 0 Then      ''節点を１つ与えることで与えられるバネの場合
                If Ntype < 3 Then
                    k1 = Ndim * (Kcomp(KPspring(k, 1)) - 1)
                Else                        ''Ntype=3のとき
                    k1 = Lr(KPspring(k, 1)) - 1
                End If
                For i = 1 To 2
                    k1 = k1 + 1
                    k3 = Idiag(k1)
                    Tk(k3) = Tk(k3) - Cspring(k, i)     ''剛性マトリックスCspringの作成
                    TfD(k1) = TfD(k1) + Fspring(k, i)    ''スプリング力Fspringの作成
                Next i
            Else
                nspr = KPspring(k, 1)
                kc = KPspring(k, 2)
                c2(1) = X(nspr)
                c2(2) = Y(nspr)
                qrz2(1) = X(kc)
                qrz2(2) = Y(kc)
                Call CosCalc2(c2, qrz2, Trb)
                For i = 1 To 2
                    qrz(i) = Cspring(k, 1) * Trb(i)
                    Trb2(i) = Fspring(k, 1) * Trb(i)
                Next i
                If Ntype < 3 Then
                    nspr = Ndim * (Kcomp(nspr) - 1)
                    kc = Ndim * (Kcomp(kc) - 1)
                Else                        ''Ntype=3のとき
                    nspr = Lr(nspr) - 1
                    kc = Lr(kc) - 1
                End If
                For ie = 1 To 2
                    If ie = 1 Then
                        k1 = nspr
                        alphe = 1
                    Else
                        k1 = kc
                        alphe = -1
                    End If
                    For j = 1 To 2
                        k1 = k1 + 1
                        k3 = Idiag(k1)                                      ''剛性マトリックスの作成
                        Tk(k3) = Tk(k3) - qrz(j) * Trb(j)
                        TfD(k1) = TfD(k1) + alphe * Trb2(j)                  ''[Tff]右辺項の作成
                        If j = 1 Then                                       ''他の節点の方向成分（J<>I)
                            ' Slot just above the next equation's diagonal: entry (k1, k1+1), the
                            ' node's x-y coupling.
                            k4 = (Idiag(k1 + 1) - 1)
                            Tk(k4) = Tk(k4) - qrz(1) * Trb(2)
                        End If
                        ' Only the node with the smaller equation numbers writes the cross block,
                        ' since that block is stored in the later node's columns.
                        If (ie = 1) And (nspr < kc) Then                    ''=1は、任意自由度の結果への影響力
                            For im = 1 To 2
                                ig = kc + im
                                k3 = Idiag(ig) - ig + k1
                                Tk(k3) = Tk(k3) + qrz(j) * Trb(im)  ''2007.8.1
                            Next im
                        ElseIf (ie = 2) And (kc < nspr) Then
                            For im = 1 To 2
                                ig = nspr + im
                                k3 = (Idiag(ig) - ig) + k1
                                Tk(k3) = Tk(k3) + qrz(j) * Trb(im)
                            Next im
                        End If
                    Next j
                Next ie
            End If
        Next k

    End Sub


    ''' <summary>
    ''' Adds the upper triangle of the global element matrix Ek into Tk on the original profile
    ''' Idiag0. ForceCalc2 uses it after MatrixReduct has compacted Idiag. Each pair of element dofs
    ''' goes to the column of the larger equation number.
    ''' </summary>
    Private Sub Store()
        Dim k, i, j, ii, jj, im, ip As Integer

        For k = 1 To Nvar
            ii = NPrefer(k)
            If ii > 0 Then
                For i = k To Nvar
                    jj = NPrefer(i)
                    If jj > 0 Then
                        If ii <= jj Then
                            im = ii
                            ip = jj
                        Else
                            im = jj
                            ip = ii
                        End If
                        j = Idiag0(ip) - ip + im
                        Tk(j) = Tk(j) + Ek(k, i)
                    End If
                Next i
            End If
        Next k
    End Sub

    ''' <summary>
    ''' Assembly at load time: adds the upper triangle of Ek into Tk and of Em into RMmatb at the
    ''' same slots. It uses Idiag, which still equals Idiag0 because MatrixReduct has not run yet.
    ''' Element dofs with NPrefer 0, meaning an absent rotation, are skipped.
    ''' </summary>
    Private Sub StoreS()                            ''【SかつRmatbを求める】
        Dim k, i, ii, jj, im, ip, ibase As Integer

        For k = 1 To Nvar
            ii = NPrefer(k)
            If ii > 0 Then
                For i = k To Nvar
                    jj = NPrefer(i)
                    If jj > 0 Then
                        If ii <= jj Then
                            im = ii
                            ip = jj
                        Else
                            im = jj
                            ip = ii
                        End If
                        ibase = Idiag(ip) - ip + im
                        Tk(ibase) = Tk(ibase) + Ek(k, i)
                        RMmatb(ibase) = RMmatb(ibase) + Em(k, i)
                    End If
                Next i
            End If
        Next k
    End Sub


    ''' <summary>
    ''' Zeroes TfD(1..nx) so each step's loads start from nothing.
    ''' </summary>
    Private Sub TfVecClear(ByVal nx As Integer)
        Dim j As Integer
        For j = 1 To nx
            TfD(j) = 0
        Next j
    End Sub


    ''' <summary>
    ''' Formats seconds as hours, minutes and seconds, adding 1 s before rounding the seconds with
    ''' CInt. For example, 3725.4 gives 1 h, 2 min and 6 s.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)
        Dim hr, mn As Single                ''時間表記[1 day=86400 s で循環させる（つまり、d=0)とする]

        hr = Int(rsec / 3600)
        rsec = rsec - hr * 3600
        mn = Int(rsec / 60)                 '2009.9.19追加
        rsec = CInt(rsec + 1 - mn * 60)
        tima = Str(hr) & "h" & Str(mn) & "min" & Str(rsec) & "s"

    End Sub


    ''' <summary>
    ''' Seconds from date1 to date2, taken from the time of day, adding one day when the calendar
    ''' dates differ. For example, 23:59:59.5 to 00:00:00.25 the next day gives 0.75. A gap of more
    ''' than one day still adds only 86400.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single            ''経過時間計算

        Dim a1, c1, c2 As Single

        If date1.Date <> date2.Date Then c2 = 86400     ''2008.10.24
        c1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        c1 = c1 + 0.001 * date1.Millisecond
        c2 = c2 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        c2 = c2 + 0.001 * date2.Millisecond
        a1 = c2 - c1

        Return a1

    End Function

    ''' <summary>
    ''' Fills the rotation for both ends' translation dofs: row (cos, sin) and row (-sin, cos) at
    ''' places 1-2 and avar-avar+1. Rotation dofs, when present (3 and 6), carry over unchanged.
    ''' Trans must be zeroed beforehand.
    ''' </summary>
    Private Sub TransMatrix(ByVal cs As Single, ByVal cc As Single)
        Dim avar As Integer
        Trans(1, 1) = cc
        Trans(1, 2) = cs
        Trans(2, 1) = -cs
        Trans(2, 2) = cc

        If Ntype = 1 Then
            avar = 3
        Else
            avar = 4                            ''（Ntype=2 or 3）
            Trans(3, 3) = 1
            Trans(6, 6) = 1
        End If
        Trans(avar, avar) = cc
        Trans(avar, avar + 1) = cs
        Trans(avar + 1, avar) = -cs
        Trans(avar + 1, avar + 1) = cc

    End Sub
    ''' <summary>
    ''' Builds the effective Newmark matrix M + βΔt²·K + Δt/2·C in Tk over the reduced profile,
    ''' replacing what Solver1 factored in the last step. Damping is added entry by entry when it is
    ''' proportional or dampers exist, and only on the diagonal for per-equation damping without
    ''' dampers, matching AccelCalc. For example, Δt = 0.01 and β = 0.25 give 2.5e-5·K and 0.005·C.
    ''' </summary>
    Private Sub TKmatSet()
        Dim j, ik As Integer
        Dim hc, hc2 As Single

        For j = 1 To NumEff
            Tk(j) = 0.0#
        Next j
        hc = 0.5 * DTime
        hc2 = Beta * DTime * DTime
        For j = 1 To NumEff
            Tk(j) = RMmatb(j) + hc2 * RKmatb(j)
            If KindVEqua = 1 AndAlso (KindDamp = 0 Or Ndamp > 0) Then       '2008.1.18is Added
                Tk(j) = Tk(j) + hc * Cmatb(j)           ''物理的減衰のとき
            End If

        Next j
        If KindVEqua = 1 AndAlso (KindDamp = 1 And Ndamp = 0) Then            ''ma法の減衰の場合
            For j = 1 To Norder
                ik = Idiag(j)
                Tk(ik) = Tk(ik) + hc * Cmatb(ik)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds member self-weight as nodal loads for Ntype 1 or 2, with h = DataMat(k,2)·DataMat(k,3)
    ''' per unit length. Each end receives half the member's weight in -Y: with sn = -½hL·cos and
    ''' sn0 = -½hL·sin, the X parts cancel and Y becomes -½hL, for example -3 when h = 2 and L = 3.
    ''' Ntype 2 also adds end moments of ±sn·L/6. End forces accumulate onto those HLoadSet set, and
    ''' material values are reread only when the material number changes.
    ''' </summary>
    Private Sub WeightLoad()                        ''重量による反力
        Dim i, j, ie, kaxis As Integer
        Dim k1, kb As Integer
        Dim buf1u, buf2u, buf3u, h3u, wg, rlx, cph, sph, sn, sn0, g1 As Single

        kb = 0
        For ie = 1 To Nelem
            k1 = NumMat(ie)
            If k1 <> kb Then
                kb = k1
                g1 = DataMat(k1, 2)     ''密度[重量ρgの計算用]
                wg = DataMat(k1, 3)     ''面積
            End If
            ' Materials whose DataMat(k,2) is not above 0 add nothing.
            If g1 > 0 Then              ''ρgが０以外のときのみ計算実施
                For j = 1 To 2
                    i = NNelem(ie, j)
                    XE(j) = X(i)
                    YE(j) = Y(i)
                Next j
                buf1u = XE(2) - XE(1)
                buf2u = YE(2) - YE(1)
                rlx = Math.Sqrt(buf1u * buf1u + buf2u * buf2u)
                sph = buf2u / rlx
                cph = buf1u / rlx
                h3u = g1 * wg                               ''単位長さの重量
                sn = -0.5 * h3u * cph * rlx                 '2007.7.31〜{Fv}のxmax方向
                sn0 = -0.5 * h3u * sph * rlx                '2007.7.31
                buf3u = sn * rlx / 6                        '2007.7.31
                For j = 1 To 2
                    i = NNelem(ie, j)
                    kaxis = Ndim * (Kcomp(i) - 1)
                    TfD(kaxis + 1) = TfD(kaxis + 1) - sn * sph + sn0 * cph
                    TfD(kaxis + 2) = TfD(kaxis + 2) + sn * cph + sn0 * sph
                    If Ntype = 2 Then
                        If j = 1 Then
                            buf1u = buf3u                       ''反力モーメント
                        Else
                            buf1u = -buf3u
                        End If
                        TfD(kaxis + 3) = TfD(kaxis + 3) + buf1u
                    End If
                    If j = 1 Then
                        buf1u = sn0              ''全体座標系での要素の軸方向力[X方向（tension)]..2007.7.31
                        buf2u = -sn                             ''全体座標系での要素の軸方向力[X方向 (tension)]
                    Else
                        buf1u = -sn0
                        buf2u = sn
                    End If
                    BarForce(ie, j) = BarForce(ie, j) + buf1u   '2007.7.31
                    BarShear(ie, j) = BarShear(ie, j) + buf2u   '2007.7.31
                    If Ntype = 2 Then
                        BarMoment(ie, j) = BarMoment(ie, j) + buf3u             '2007.7.31
                    End If
                Next j
            End If
        Next ie
    End Sub


    ''' <summary>
    ''' Ntype = 3 form. Kinds 3 and 4 split the transverse part 3/8 and 5/8, with E1 = -q·cosφ·L²/8.
    ''' Other kinds halve it, with E1 = sp(1)·L/6. The axial part is always halved.
    ''' </summary>
    Private Sub WeightLoad2()                        ''重量による反力'2007.9.28/8
        Dim j, i, ie, nfix, kb, k1 As Integer
        Dim buf1u, buf2u, wg, rle, cph, sph, g1, h3u, E1 As Double
        Dim sp(2), b3 As Double

        kb = 0
        For ie = 1 To Nelem                             '2007.9.28
            k1 = NumMat(ie)
            If k1 <> kb Then
                kb = k1
                g1 = DataMat(k1, 2)     ''密度[重量ρgの計算用]
                wg = DataMat(k1, 3)     ''面積
            End If
            If g1 > 0 Then
                For j = 1 To 2
                    i = NNelem(ie, j)
                    XE(j) = X(i)
                    YE(j) = Y(i)
                Next j
                buf1u = XE(2) - XE(1)
                buf2u = YE(2) - YE(1)
                rle = Math.Sqrt(buf1u * buf1u + buf2u * buf2u)
                sph = buf2u / rle
                cph = buf1u / rle
                h3u = g1 * wg

                Select Case KindElem(ie)                    '2007.9.28
                    Case 3
                        sp(1) = -3 * h3u * cph * rle / 8
                        sp(2) = -5 * h3u * cph * rle / 8
                        E1 = -h3u * cph * rle * rle / 8
                    Case 4
                        sp(1) = -5 * h3u * cph * rle / 8
                        sp(2) = -3 * h3u * cph * rle / 8
                        E1 = -h3u * cph * rle * rle / 8
                    Case Else
                        sp(1) = -0.5 * h3u * cph * rle         ''[Fv]xmax方向
                        sp(2) = sp(1)
                        E1 = sp(1) * rle / 6                ''モーメント
                End Select
                ' b3 is the part along the member and is always split evenly. For a level member
                ' it is 0, and the ends take the sp shares straight in -Y.
                b3 = -0.5 * h3u * sph * rle
                For j = 1 To 2
                    i = NNelem(ie, j)
                    nfix = Lr(i) - 1
                    TfD(nfix + 1) = TfD(nfix + 1) - sp(j) * sph + b3 * cph   '2007.7.22訂正
                    TfD(nfix + 2) = TfD(nfix + 2) + sp(j) * cph + b3 * sph   '2007.7.22訂正
                    ' End moments follow the same kind rule as HLoadSet2: the first end for kinds
                    ' 2 and 4, the second end for kinds 2 and 3.
                    If (KindElem(ie) = 2) Or (KindElem(ie) = 4) Then         ''材構要素 a.2006.8.9
                        If j = 1 Then
                            TfD(nfix + 3) = TfD(nfix + 3) + E1
                        End If
                    End If
                    If (KindElem(ie) = 2) Or (KindElem(ie) = 3) Then         ''材構要素 a.2006.8.9
                        If j = 2 Then
                            TfD(nfix + 3) = TfD(nfix + 3) - E1
                        End If
                    End If
                    If j = 1 Then
                        buf1u = b3                  ''全体座標系での要素の軸方向力[X方向（tension)]..2007.7.31
                        buf2u = -sp(1)              ''要素のせん断力Q1 2007.7.31
                    Else
                        buf1u = -b3
                        buf2u = sp(2)               ''要素のせん断力Q2 2007.7.31
                    End If
                    BarForce(ie, j) = BarForce(ie, j) + buf1u
                    BarShear(ie, j) = BarShear(ie, j) + buf2u
                    If (KindElem(ie) = 2) Or (KindElem(ie) = 4) Then
                        If j = 1 Then
                            BarMoment(ie, 1) = BarMoment(ie, 1) + E1          ''2007.7.31
                        End If
                    End If
                    If (KindElem(ie) = 2) Or (KindElem(ie) = 3) Then
                        If j = 2 Then
                            BarMoment(ie, 2) = BarMoment(ie, 2) + E1          ''2007.7.31
                        End If
                    End If
                Next j
            End If
        Next ie
    End Sub

    ''' <summary>
    ''' Runs the whole analysis when the form loads and closes the form at the end. The order is:
    ''' numbering and profile, static loads, assembly of stiffness and mass with springs, static
    ''' solution into TfS, removal of prescribed dofs, mass and damping arrays, result header, then
    ''' the time or cycle loop, the summary, and the closing message or batch flag.
    ''' </summary>
    Private Sub BarsVRCal3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim kq, i, ip As Integer
        Dim j, k, ie, iv, ic1, jx, ix, nvb As Integer
        Dim iprint, kst, kx, kxm, mb As Integer
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        Dim brs As Brush = New SolidBrush(Color.Black)
        Dim i7 As Integer
        Dim buf1, buf2 As String

        Dim XY(), DiX() As Single
        Dim F1u, dw1, tdiv, nx, nbep As Single
        Dim a1 As Single
        Dim e1, rou, r1, eb As Single
        Dim g1 As Graphics = PictureBox1.CreateGraphics()
        Dim date1, date2 As Date

        Show()
        ' Crate must be set before any kind 3 or 4 element is built, since CoeffMatrixSK blends
        ' with it.
        Crate = 0.001                       ''2007.7.2[stop0〜の排除に伴い追加]
        buf2 = ""
        TimCal(0, buf2)
        buf1 = "計算開始   " & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        '-------------------------------------[加筆]
        ReDim XY(Npoint), DiX(Npoint)
        Call AxisValueTreat(XY, DiX)              ''座標の読み込み
        ' mb comes back as the chosen band width, and Kcomp, KRcomp and NvarP are fixed here as
        ' well.
        Call PnumImproveNew(mb, XY, DiX)          ''交換をしないときのスカイラインの幅と主座標の一致判定
        Call Application.DoEvents()
        Call InitBase()                 ''各種初期条件[Nvar,Nall,Nodem,Kdispmb,Ek,Ekb,EForce,Efb,Bar
        Mband = mb
        buf1 = "初期設定  "
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)

        Call InitialSet2S(mb)           ''配列サイズの決定
        If KindSLoad > 0 Then
            Call InitialSet1S()          ''静荷重の設定
            If Ntype < 3 Then
                Call WeightLoad()           ''可変荷重の設定 
            Else
                Call WeightLoad2()          ''可変荷重の設定a.2006.1.5(2007.9.29)
            End If
        End If

        buf1 = "解析要素計算  "
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)
        j = 0
        iv = 0
        Call Application.DoEvents()
        ic1 = 0
        For ie = 1 To Nelem
            ElemMatrix(ie, j, iv, e1, rou, a1, r1)
            StoreS()                                    ''[Rmatb]も作成'2007.7.20
            ' DoEvents runs once per 100 elements to keep the form responsive.
            If ic1 < 99 Then
                ic1 = ic1 + 1
            Else
                Call Application.DoEvents()
                ic1 = 0
            End If
        Next ie
        If Nspring > 0 Then                             'Ver.0.73[Ver.0.5以降追加される]
            Call SpringSet()
        End If

        ' The unfactored stiffness is copied here, because Tk is about to be changed by RestCond
        ' and factored by Solver1.
        For i = 1 To NumEff
            RKmatb(i) = Tk(i)                           ''配列RKmatの剛性マトリックスの作成
        Next i

        ' Static solution: Fdirect records the load already on each prescribed dof, RestCond
        ' imposes the prescribed value, and then the system is solved into TfD.
        If KindSLoad > 0 Then
            For j = 1 To Nbound                         ''境界条件を与える自由度に対する反力の計算
                If Ntype < 3 Then
                    k = Ndim * (Kcomp(Nrest(j)) - 1)
                    If Ntype = 1 Then
                        kxm = 2
                    Else
                        kxm = 3
                    End If
                Else
                    ip = Nrest(j)
                    k = Lr(ip) - 1
                    kxm = NvarP(Kcomp(ip))
                End If
                For ie = 1 To kxm
                    If Jdirect(j, ie) > 0 Then
                        F1u = Vdirect(j, ie)
                        ip = k + ie
                        Fdirect(j, ie) = TfD(ip)           ''強制変位が存在する自由度に対する「余分力」（＝[Fdirect])
                        Call RestCond(ip, mb, Nall, F1u)    ''強制変位→反力の計算
                    End If
                Next ie
            Next j
            Call Solver1(Nall)                              ''反力の作成
            Call Solver2(mb, Nall)                      ''{TfD()}ベクトルの作成2008.3.11
            ' TfS is filled in original dof order (iprint base) from TfD in equation order (k
            ' base).
            For j = 1 To Npoint                 ''要素力の節点反力への復元
                If Ntype < 3 Then
                    iprint = Ndim * (j - 1)
                    k = Ndim * (Kcomp(j) - 1)
                    kxm = Ndim                                  ''2007.8.9
                Else
                    iprint = LrD(j) - 1
                    k = Lr(j) - 1
                    kxm = NvarPD(j)                             ''2007.8.9
                End If
                For ie = 1 To kxm
                    kq = iprint + ie
                    ip = k + ie
                    TfS(kq) = TfD(ip)                   ''[Tfs]を作成する
                Next
            Next j
        Else                                        ''[Kbpundfreeが1、強制変位すべてが拘束されない場合
            ' Without static loads the static displacement is zero except at prescribed dofs,
            ' which take Vdirect directly. TfS uses original numbering, so Nrest needs no Kcomp
            ' mapping here.
            If Kboundfree = 0 Then                      ''Ekb(,):局所座標系、TfS(,):全体座標系
                For j = 1 To Nbound
                    If Ntype < 3 Then
                        k = Ndim * (Nrest(j) - 1)
                        kxm = Ndim
                    Else
                        k = LrD(Nrest(j)) - 1           ''2008.1.21
                        kxm = NvarPD(Nrest(j))
                    End If
                    For ic1 = 1 To kxm
                        If Jdirect(j, ic1) > 0 Then
                            F1u = Vdirect(j, ic1)
                            ip = k + ic1
                            TfS(ip) = F1u
                        End If
                    Next ic1
                Next j
            End If
        End If
        Call Application.DoEvents()

        buf1 = "動解析初期設定  "
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)
        ' Prescribed dofs, in original numbering, are marked for removal; from then on their
        ' motion comes only from TfS.
        If Kboundfree = 0 Then
            For j = 1 To Nbound
                If Ntype < 3 Then
                    k = Ndim * (Nrest(j) - 1)
                    kxm = Ndim
                Else
                    k = LrD(Nrest(j)) - 1
                    kxm = NvarPD(Nrest(j))
                End If
                For ie = 1 To kxm
                    If Jdirect(j, ie) > 0 Then
                        ip = k + ie
                        Nodemb(ip) = 0
                    End If
                Next
            Next j
        End If

        ' The order matters: MatrixReduct compacts RKmatb, RMmatb and Idiag, and MmatSet and
        ' CmatSet then write into the compacted arrays through Lcomp.
        Call MatrixReduct()                 ''マトリックスの簡略化及びIdiag、NumEff、ΣＲＫmatbb　の再作
        Call MmatSet()                          ''マトリックスの作成[NumEf]
        If KindVEqua > 0 Then                          ''Ｃマトリックスの作成[NumEff]
            Call CmatSet()
        End If
        Call MatMaxCalc()                                   ''マトリックス成分最大値の計算
        Call ResFile1U()
        ReDim FLoadVib(NPvib, 3), FLoadVibI(NPvib, 3), FLoadVibX(NPvib, 3)   ''2007.7.23
        Beta = 0.25                                     ''平均法（Average acceleration method)
        kxm = Norder
        ReDim Accel1(kxm), Accel2(kxm), Disp1(kxm), Disp2(kxm), Vel1(kxm), Vel2(kxm)    '2009.10.19
        Call Application.DoEvents()
        buf1 = "動解析開始  "
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)

        iprint = 0
        KVibOff = 0
        If KindLvib = 1 Then Call AccelPointSet()          '振動外力節点番号の作成
        If KAnal = 0 Then                                   ''KAnal=0:一般応答の場合
            ' Any time above TimeMax - 0.01·DTime is set to TimeMax. With DTime = 0.01 and TimeMax
            ' = 1, a rounded 0.99995 becomes 1.
            nbep = 0.01 * DTime                             ''許容時間改差（1%以下）
            TimeNew = 0                                     '''2007.12.22
            j = 0
            kx = 0
            kst = 0
            Do
                date1 = Now
                Call TfVecClear(kxm)                            ''{Tf}ベクトルのゼロクリア    '2009.10.19
                ' Step 0 reads the first table row. The block below then moves it to FLoadVibI and
                ' reads the second, so interpolation always has a previous and a next row.
                If j = 0 Then                                   ''最初のステップの場合、
                    Call LoadVibNew(kst, kx)                    ''振動外力の読み込みと、NLvalue
                End If
                ' Every NstepF steps the current row becomes the previous one and the next row is
                ' read, as long as kst is still 0.
                iv = j Mod NstepF                               ''iv:振動外力の時間間隔の調
                If (iv = 0) And (kst = 0) Then                  ''kst=0:継続条件がOKの場合
                    For ic1 = 1 To NPvib                        ''前回の振動外力値Tfo(knuminptr)を確定
                        If Ntype < 3 Then
                            nvb = Ndim
                        Else
                            i7 = KPvib(ic1)
                            nvb = NvarPD(i7)
                        End If
                        For jx = 1 To nvb
                            FLoadVibI(ic1, jx) = FLoadVib(ic1, jx)
                        Next
                    Next
                    Call LoadVibNew(kst, kx)                        ''次の時間繰返しの作用外力Pui(knuminptr)
                End If
                ' Once kst reaches -2 the input has been unloaded and nothing more is applied.
                If kst > -2 Then Call LoadVibSet(kst, KindLvib, j, NstepF)  ''振動外力の再設定
                ' The initial acceleration is solved from the first row's loads, which
                ' LoadVibSet has just written into TfD.
                If (j = 0) And (KindLvib = 0) Then
                    Call AccelInit(mb)                              ''初期加速度の設定2
                End If
                ' From step 1 on, AccelCalc runs first and then DispCalc, which needs the new
                ' Accel2.
                If j > 0 Then                                       ''１ステップ以降の場合------
                    Call AccelCalc(mb)                              ''加速度の計算Pui(knumptr)
                    Call DispCalc()                                 ''速度及び変位の計算
                End If

                iv = j Mod Nstep                                    ''軸芯変位、応力度及び反
                ' Output happens at step 0 and every Nstep steps. iv = -1 marks that this step was
                ' already written, so the TimeMax exit does not write it twice.
                If (j = 0) Or (iv = 0) Then
                    RoundTreat(KindTime, NbTime, TimeNew)        ''反力の出力２陣
                    Call ResFile2U(kst, j)
                    Call ForceCalc(j)
                    Call ForceCalc2(j, mb)
                    iv = -1
                End If

                If TimeNew >= TimeMax Then
                    If iv < 0 Then Exit Do                       '2008.8.18
                    RoundTreat(KindTime, NbTime, TimeNew)        ''軸芯変位、応力度及び反力の出力
                    Call ResFile2U(kst, j)
                    Call ForceCalc(j)
                    Call ForceCalc2(j, mb)
                    Exit Do
                End If
                buf1 = "ｽﾃｯﾌﾟ" & Str(j) & " 終了  "
                TimCal(1, buf2)
                buf1 = buf1 & buf2
                g1.Clear(Color.White)
                g1.DrawString(buf1, fnt, brs, 1, 1)
                ProgressBar1.Value = 100 * TimeNew / TimeMax         ''プログレスバーの表示
                ' The estimate is the last step's wall time multiplied by the steps left.
                If j > 1 Then
                    dw1 = TimeMax / DTime - j
                    date2 = Now
                    tdiv = TimeLap(date1, date2)
                    Call ReqTime(1, dw1, tdiv)
                End If
                j = j + 1
                TimeNew = j * DTime
                If TimeNew + nbep > TimeMax Then TimeNew = TimeMax
                ' NewStep clears Accel2, so it must come after this step's output and before the
                ' next step's loads are set.
                Call NewStep(kxm)               ''TimeNewやC1,C5などは古いステップのままとすることに注意               
                Call Application.DoEvents()
            Loop
        Else                                                '::KAnal=1:周波数応答の場合
            ' One load cycle spans NdivCyc steps; for example, FreqLVib = 2 and NdivCyc = 50 give
            ' DTime = 0.01.
            DTime = 1 / FreqLVib / NdivCyc                  ''振動外力の時間間隔の決定
            ReDim Accel0(kxm), Disp0(kxm), Vel0(kxm)        '2009.10.19
            ' nbep counts down the remaining steps for the progress bar and the time estimate.
            nbep = (NKmax + 1) * NdivCyc
            nx = nbep
            Call TfVecClear(kxm)
            Call LoadVibSet2(KindLvib, 0)                       ''周波数応答の振動外力の設定
            If KindLvib = 0 Then
                Call AccelInit(mb)                              ''初期加速度の設定2
            End If
            ' Accel0, Disp0 and Vel0 hold the state that InitAdjust relaxes toward at the end of
            ' each cycle.
            For j = 1 To kxm                                    ''２個前のステップのTo
                Accel1(j) = Accel2(j)
                Disp1(j) = Disp2(j)
                Vel1(j) = Vel2(j)
                Accel0(j) = Accel2(j)
                Disp0(j) = Disp2(j)
                Vel0(j) = Vel2(j)
            Next
            For jx = 1 To NKmax + 1                         ''周期繰返しループ
                ' DeltaMax restarts each cycle so DispCheck gives that cycle's peak.
                DeltaMax = 0
                For ix = 1 To NdivCyc                       ''NdivCyc分割ステップループ
                    date1 = Now
                    Call TfVecClear(kxm)                        ''{Tf}ベクトルのゼロクリア '2009.10.19
                    Call LoadVibSet2(KindLvib, ix)              ''周波数応答の場合の振動外力の設定
                    Call AccelCalc(mb)                          ''加速度の計算Pui(knumptr)
                    Call DispCalc()
                    Call DispCheck()                           ''変位のチェック→DeltaMax

                    ' iprint is above 0 only during the final cycle after convergence, and every
                    ' step of that cycle is written.
                    If iprint > 0 Then                             ''収束判定に関係ないステップの場
                        Call ResFile2U(0, ix)
                        Call ForceCalc(ix)
                        Call ForceCalc2(ix, mb)
                    End If

                    If ix = NdivCyc Then                        ''最終ステップ後の後処理（収束が
                        ' Cycle 1 has no earlier peak to compare against.
                        If (jx > 1) Or (iprint > 0) Then
                            If iprint > 0 Then                 ''収束判定
                                Call ConvResultU(iprint, jx) ''収束判定結果
                                iprint = 2                              ''終了条件１：pri値を２に送って終
                            Else
                                ' For example, DeltaMaxb = 1.000, DeltaMax = 1.005 and EpsCalc =
                                ' 0.01 give eb = 0.005, which is below 0.01005, so the run has
                                ' converged.
                                eb = Math.Abs(DeltaMax - DeltaMaxb)  ''今回の最大変位からの変化量
                                ' A zero peak equal to a zero previous peak ends the run with
                                ' iprint = 3 and no summary.
                                If (DeltaMax = 0) And (eb = 0) Then
                                    iprint = 3                          '2008.3.11
                                    Exit For                '終条件：変位=0のままのとき
                                End If
                                If eb < DeltaMax * EpsCalc Then
                                    Call ConvResultU(iprint, jx)           '収束判定結果
                                    ' On convergence the state is relaxed once more, output
                                    ' restarts at time 0, and one more full cycle is run and
                                    ' written.
                                    Call InitAdjust(kxm)                    '2010.11.1(2009.10.19)
                                    TimeNew = 0
                                    Call ResFile2U(0, 0)
                                    Call ForceCalc(0)
                                    Call ForceCalc2(0, mb)
                                    iprint = 1                      ''終了条件２：収束後最後の１周
                                    ' Progress restarts for that last cycle.
                                    nbep = NdivCyc + 1              ''前のステップのコピーのふみに必
                                    nx = nbep
                                End If
                            End If
                        End If
                        DeltaMaxb = DeltaMax                        ''1c回目までの最大変位の記憶
                        ' Before convergence, each cycle ends by relaxing the state toward the
                        ' previous cycle's end.
                        If iprint = 0 Then Call InitAdjust(kxm)             ''最初のNdivCyc回→修正（2009.10.19)
                    End If

                    buf1 = "ik=" & Str(jx) & " istep=" & Str(ix) & " 終了  "
                    TimCal(1, buf2)
                    buf1 = buf1 & buf2
                    g1.Clear(Color.White)
                    g1.DrawString(buf1, fnt, brs, 1, 1)
                    nbep = nbep - 1
                    ProgressBar1.Value = 100 * (nx - nbep) / nx     ''ProcessBar1.value=100*(nx-nbep)/nx
                    date2 = Now
                    tdiv = TimeLap(date1, date2)                ''終了時間の表示
                    Call ReqTime(1, nbep, tdiv)
                    ' TimeNew advances only in the written cycle, so only that cycle's first step
                    ' (TimeNew = 0) makes ForceCalc seed the extremes.
                    If iprint = 1 Then TimeNew = TimeNew + DTime    ''収束後最後の１周期の計算のみ行う
                    Call NewStep(kxm)                               '2010.11.1(2009.10.19)
                    Call Application.DoEvents()
                Next
                ' iprint 2 (final cycle done) or 3 (zero response) ends the cycle loop; otherwise
                ' up to NKmax + 1 cycles run.
                If iprint > 1 Then Exit For
            Next
        End If

        buf1 = "ｽﾃｯﾌﾟ計算終了   "                           '''''''''＊＊
        TimCal(1, buf2)
        buf1 = buf1 & buf2
        g1.Clear(Color.White)
        g1.DrawString(buf1, fnt, brs, 1, 1)

        ' The summary is skipped when the response stayed zero.
        If iprint < 3 Then Call ResFile3U(iprint)       ''break(if iprint=3)を飛び越える
        ProgressBar1.Value = 100

        Call TimCal(1, buf2)
        buf1 = "END   " & buf2                          ''計算終了・時間
        SwK.WriteLine(buf1)
        SwK.Close()
        Label1.Text = "計算終了！"

        ' Results count as written for general response, or after the final converged cycle; other
        ' endings report the reason instead.
        If (KAnal = 0) Or (iprint = 2) Then             '通常の終了の場合
            Label2.Text = "計算結果をファイルへ出力しました。"      '2008.3.7
            buf1 = "計算が終了しました。"
            buf1 = buf1 & Cr & CalcRes                 '戻り値へのCalcRes追加
        Else                                            '繰返が足りない等特殊の場合
            Label2.Text = "計算結果は出力されませんでした。"      '2008.3.7
            If iprint = 0 Then
                buf1 = "収束しませんでした！"
            ElseIf iprint = 1 Then
                buf1 = "収束しましたが、計算回数不足です！"
            ElseIf iprint = 3 Then
                buf1 = "変位が0のままです！"
            End If
        End If
        Label3.Text = "計算終了   " & buf2
        Me.BringToFront()
        ' In batch mode no message box is shown, and Kfinish = 1 is set instead.
        If KindBatch = 0 Then
            MsgBox(buf1, , "計算確認")            ''終了の合図
        Else
            Kfinish = 1
        End If
        g1.Dispose()
        Me.Close()
    End Sub
End Class
