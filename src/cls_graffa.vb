' Computes the design shear resistance of a stapled joint between timber, panel or steel members.
' The constructor loads the timber, steel and panel parameters from their class ids, stores the
' joint geometry and assigns materials, densities and thicknesses for the joint type. It then
' calls calcola_graffa, which validates the input with message boxes and computes embedment
' strengths, yield moment, withdrawal resistance, Kser and minimum spacings. Only if that succeeds
' does it call Calcola_resistenze, which builds the failure-mode table Fvrk, adds a capped axial
' share, takes the governing mode and scales it to the per-staple and total design values. All
' results are left in public fields, and t2 is overwritten with the effective penetration between
' the two steps.
Imports System.Math
Imports System.Windows.Forms

Public Class cls_graffa

    ''' <summary> Progettazione di graffa per legno o pannello
    ''' </summary>
    ''' <param name="d_">Diametro 4 ≤ d ≤ 6 mm</param>
    ''' <param name="lh_">lunghezza graffa mm</param>
    ''' <param name="dh_">distanza punta / inizio attacco graffa mm</param>
    ''' <param name="nf_">numero graffe in fila</param>
    ''' <param name="nc_">nr file di graffe</param>
    ''' <param name="df_">Interasse fra graffe mm</param>
    ''' <param name="dc_">Interasse fra file mm</param>
    ''' <param name="a1_">Angolo fra fibra sup. e direzione forza [°]</param>
    ''' <param name="a2_">Direzione opposta al tipo 1</param>
    Sub New(d_ As Single, lh_ As Single, dh_ As Single, collegati_ As tipoCollegati, tIN1_ As Single, tIN2_ As Single,
             nf_ As Single, nc_ As Single, df_ As Single, dc_ As Single, id As cls_GL.classe, idS As cls_S.classe, idp As cls_pannello.tipo_pannello, rkpann As Single,
             kmod_ As Single, a1_ As Single, a2_ As Single, Optional angoloInf30 As Boolean = False, Optional GM As Single = 1.5)

        ' The material objects are built and filled first because the Select below reads Legno.rk
        ' and Pannello.rk, and calcola_graffa reads them again.
        Legno = New cls_GL
        Legno.parametri_classe(id)
        Acciaio_graffe = New cls_S
        Acciaio_graffe.parametri_classe(idS)
        Pannello = New cls_pannello(rkpann)
        Pannello.parametri_classe(idp)
        gammaMlegno = GM
        flagAngGraf = angoloInf30

        ' The angles are stored as given, but Sin, Cos and torna_distanze treat a1 and a2 as
        ' radians. torna_distanze converts them with ang * 180 / PI.
        d = d_
        lh = lh_
        dh = dh_
        collegati = collegati_
        tIN1 = tIN1_
        tIN2 = tIN2_
        ' t1, t2, tIN1 and tIN2 are Integer fields, so the Single thicknesses are rounded here.
        ' tIN1 and tIN2 keep the input values after calcola_graffa replaces t2.
        t1 = tIN1
        t2 = tIN2
        ' nf and nc are Short fields, so fractional counts passed as Single are rounded to whole
        ' numbers.
        nf = nf_
        nc = nc_
        df = df_
        dc = dc_
        a1 = a1_
        a2 = a2_

        ' Each joint type sets which material lies on side 1 and side 2. torna_distanze uses these
        ' to pick its distance rules. A steel side gets density 0, and spessore_acciaio takes that
        ' side's thickness for the thin or thick plate test in Calcola_resistenze.
        ' spessore_pannello takes the panel side's thickness.
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = Legno.rk
                spessore_acciaio = 0
                spessore_pannello = 0

            Case tipoCollegati.AcciaioLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.acciaio
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = 0
                spessore_acciaio = t2
                spessore_pannello = 0

            Case tipoCollegati.LegnoLegnoLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = Legno.rk
                spessore_acciaio = 0
                spessore_pannello = 0

            Case tipoCollegati.AcciaioLegnoAcciaio
                Materiale_t1 = materiali.acciaio
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = 0
                MassaVolumetrica_t2 = Legno.rk
                spessore_acciaio = t1
                spessore_pannello = 0

            Case tipoCollegati.LegnoAcciaioLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.acciaio
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = 0
                spessore_acciaio = t2
                spessore_pannello = 0

            Case tipoCollegati.PannelloLegno
                Materiale_t1 = materiali.pannello
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Pannello.rk
                MassaVolumetrica_t2 = Legno.rk
                spessore_acciaio = 0
                spessore_pannello = t1

            Case tipoCollegati.PannelloLegnoPannello
                Materiale_t1 = materiali.pannello
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Pannello.rk
                MassaVolumetrica_t2 = Legno.rk
                spessore_acciaio = 0
                spessore_pannello = t1

            Case tipoCollegati.LegnoPannelloLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.pannello
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = Pannello.rk
                spessore_acciaio = 0
                spessore_pannello = t2

        End Select

        ' If validation fails, Calcola_resistenze is skipped, so Fvrk stays Nothing and the
        ' resistance fields keep their default zero.
        If calcola_graffa() = False Then Exit Sub
        Calcola_resistenze(kmod_)

    End Sub

    ''' <summary>
    ''' Checks run in order, and the first one that fails shows a message box and returns False.
    ''' Only LegnoLegno and PannelloLegno get past the thickness Select, so everything after it is
    ''' computed for those two types.
    ''' </summary>
    Private Function calcola_graffa() As Boolean

        ' Legno.rk is the characteristic density of the timber. Any value above 500 ends the
        ' calculation before any field beyond the constructor's is set.
        If Legno.rk > 500 Then
            MsgBox("GRAFFE NON AMMESSE PER MASSA VOLUMETRICA>500 Kg/mc")
            Return False
        End If

        ' Only an upper bound on d is checked here. The panel branch below adds the 1.5 to 3 range
        ' for gypsum fibre boards.
        If d > 6 Then
            MsgBox("DIAMETRO GRAFFE>6 mm NON AMMESSO")
            Return False
        End If

        '''Definizione
        'controllo spessori pezzi
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                ' The minimum member thickness is the larger of 7d and (13d − 30)·ρk/400. For
                ' example, d = 5 and ρk = 350 give max(35, 30.6) = 35 mm, shown as "35".
                ' LegnoLegno checks both members, while PannelloLegno checks only the timber
                ' member t2.
                If t1 < (Max_(7 * d, (13 * d - 30) * Legno.rk / 400)) Or t2 < (Max_(7 * d, (13 * d - 30) * Legno.rk / 400)) Then
                    MsgBox("NON AMMESSO SPESSORE INFERIORE A " & Format(Max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                    Return False
                End If
            Case tipoCollegati.PannelloLegno
                If t2 < (Max_(7 * d, (13 * d - 30) * Legno.rk / 400)) Then
                    MsgBox("NON AMMESSO SPESSORE INFERIORE A " & Format(Max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                    Return False
                End If
            Case Else
                MsgBox("TIPO DI COLLEGAMENTO NON AMMESSO")
                Return False
        End Select

        'Lunghezza effettiva di infissione t_ef
        Dim nota As String
        ' spTesta and spPunta hold the member thicknesses before t2 is overwritten. spPunta only
        ' chooses which message appears below.
        Dim spPunta As Short
        Dim spTesta As Short
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                spTesta = t1
                spPunta = t2
                ' The staple length minus the head-side member gives the penetration into the
                ' point-side member, capped at that member's thickness. For example, lh = 50, t1 =
                ' 20 and t2 = 25 give 30, which is capped to 25.
                tef = lh - t1
                If tef > t2 Then
                    tef = t2
                    nota = "il collegamento esce dalla parte opposta"
                End If
                ' From here on t2 holds the effective penetration tef, not the member thickness,
                ' so every later formula that reads t2 uses tef. For example lh = 50, t1 = 20 and
                ' t2 = 40 give tef = 30 and t2 = 30. tIN2 and spPunta keep the thickness that
                ' was passed in.
                t2 = tef

            Case tipoCollegati.PannelloLegno
                spTesta = t1
                spPunta = t2
                tef = lh - t1
                If tef > t2 Then
                    tef = t2
                    nota = "il collegamento esce dalla parte opposta"
                End If
                t2 = tef

            Case tipoCollegati.LegnoLegnoLegno
                Stop

            Case tipoCollegati.AcciaioLegno
                Stop

            Case tipoCollegati.LegnoAcciaioLegno
                Stop

            Case tipoCollegati.AcciaioLegnoAcciaio
                Stop

            Case tipoCollegati.LegnoPannelloLegno
                Stop

            Case tipoCollegati.PannelloLegnoPannello
                Stop

        End Select
        'controllo spessore minimo pezzi di penetrazione
        If tef / 14 < d Then

            If spPunta < 14 * d Then
                MsgBox("Spessore lato punta minore della lunghezza minima di penetrazione ( " & Format(8 * d, "00") & "mm (8d))")
                Return False
            Else
                MsgBox("LUNGHEZZA MINIMA PENETRAZIONE" & Format(14 * d, "00") & "mm (14d)" & vbNewLine & "CONTROLLA LA LUNGHEZZA DEL CONNETTORE")
                Return False
            End If
        End If

        'Resistenze caratteristiche
        'di estrazione pull-throug
        Faxk = 0.00002 * (Legno.rk ^ 2)
        Fheadk = 0.00007 * (Legno.rk ^ 2)
        ' The point-side withdrawal Faxk * d * tef, or the head-side member t1 with the head if less.
        ' For example ρk = 350, d = 5, tef = 30, t1 = 20 and dh = 3 give min(367.5, 245 + 77.2).
        Faxrk = min_(Faxk * d * tef, Faxk * d * t1 + Fheadk * dh ^ 2)

        'Definizione delle Lunghezze e Distanze delle fessurazioni
        Select Case collegati
            Case tipoCollegati.PannelloLegno


                '   distanze tra i pezzi e condizione ("tef/14 < d")  (PANNELLO - LEGNO)
                'Definizione della resistenza caratteristica fh,i,k del legno
                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        fh1k = 0.11 * Pannello.rk * (d ^ -0.3)
                    Case cls_pannello.tipo_GenericoPannello.OSB
                        fh1k = 65 * (d ^ -0.7) * (t1 ^ 0.1)
                    Case cls_pannello.tipo_GenericoPannello.particelle
                        fh1k = 65 * (d ^ -0.7) * (t1 ^ 0.1)
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        If d < 1.5 Or d > 3 Then
                            MsgBox("Diametro graffa non omologato 1.5 mm < d < 3 mm")
                            Return False
                        End If
                        fh1k = 7 * (d ^ -0.7) * (t1 ^ 0.9)
                End Select

                If d <= 8 Then
                    ' The timber embedment strength is 0.082·ρk·d^−0.3. For example, ρk = 350 and
                    ' d = 5 give 28.7 × 0.617 ≈ 17.7. The timber side gets this value as fh2k.
                    fh0k = 0.082 * Legno.rk * (d ^ -0.3)
                    fh2k = fh0k
                Else
                    fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    Dim k As Single = 1.35 + 0.015 * d
                    fh2k = fh0k / (k * Sin(a2) ^ 2 + Cos(a2) ^ 2)
                End If

            Case Else
                'Definizione distanze tra i pezzi e fessurazione
                If d <= 8 Then
                    ' Here both sides are timber of the same class, so fh1k = fh2k and beta in
                    ' Calcola_resistenze becomes 1.
                    fh0k = 0.082 * Legno.rk * (d ^ -0.3)
                    fh1k = fh0k
                    fh2k = fh0k
                Else
                    fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    Dim k As Single = 1.35 + 0.015 * d                  'con fessurazione (fessurazione 5 codice)
                    fh1k = fh0k / (k * Sin(a1) ^ 2 + Cos(a1) ^ 2)
                    fh2k = fh0k / (k * Sin(a2) ^ 2 + Cos(a2) ^ 2)
                End If

        End Select

        'Definizione della resistenza caratteristica fyb,d,rk
        Myk = 0.2 * Acciaio_graffe.fuk * d ^ 3                               'con acciaio tipo 360


        'Resistenze caratteristiche di ogni schema alla rottura

        'definizione del contributo assiale della trazione alla resistenza laterale
        'rif. UNI_EN_1995_2014 rev.10
        aliquota_contributo = 0.15

        'qui serve quale materiale esterno
        Dim rk As Single
        Dim gamma As Single
        ' For panel joints, Kser uses the geometric mean of the two densities. For example, 600
        ' and 350 give √210000 ≈ 458.
        Select Case collegati
            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                rk = Legno.rk
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno
                rk = Legno.rk
            Case tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                rk = Sqrt(Pannello.rk * Legno.rk)
        End Select

        'qui il gamma parziale
        Select Case collegati
            ' Joint types with a steel member double Kser, and the timber and panel types leave it
            ' unchanged.
            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                gamma = 2.0
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                gamma = 1.0
        End Select

        ' For example rk = 350, d = 5 and gamma = 1 give 6548 · 3.62 / 80 ≈ 297 N/mm.
        Kser = (rk ^ (1.5) * d ^ 0.8 / 80) * gamma

        'estrazione valore nef
        nef1 = nf * 2
        nef2 = nf * 2
        nef = nf * 2


        '========================================
        '********** Tabella delle Fvrd
        Dim distanze1 As distanze_minime
        ' Spacings are computed for each side with that side's angle and material. The Integer
        ' fields of distanze_minime are copied into the da*_1 fields for side 1 and the da*_2
        ' fields for side 2.
        distanze1 = torna_distanze(a1, Materiale_t1)

        da1_1 = distanze1.a1
        da2_1 = distanze1.a2
        da3f_1 = distanze1.a3f
        da3c_1 = distanze1.a3c
        da4f_1 = distanze1.a4f
        da4c_1 = distanze1.a4c

        Dim distanze2 As distanze_minime
        distanze2 = torna_distanze(a2, Materiale_t2)

        da1_2 = distanze2.a1
        da2_2 = distanze2.a2
        da3f_2 = distanze2.a3f
        da3c_2 = distanze2.a3c
        da4f_2 = distanze2.a4f
        da4c_2 = distanze2.a4c
        '******
        Return True
    End Function

    ''' <summary>
    ''' This works out an effective number of staples in a row from the spacing df along the grain.
    ''' Select Case takes the first band that matches, so df = 14d gives exponent 1 and df = 10d
    ''' gives exponent 0.85. For example, d = 5, df = 60 and nf = 4 give an exponent of 0.85 +
    ''' 0.15/20 × 10 = 0.925, so nef ≈ 3.6. A spacing below 7d shows a message, sets ret = False and
    ''' leaves nef at 0.
    ''' </summary>
    Public Function NumeroEfficace(ang As Single) As numeriEfficaci
        NumeroEfficace.ret = True

        If nf > 1 Then

            'distanze_minime sul legno inferiore
            Select Case df
                Case Is >= 14 * d                                       'CASO 9
                    NumeroEfficace.nef = nf ^ (1)
                Case 10 * d To 14 * d                                   'CASO 10
                    NumeroEfficace.nef = nf ^ (0.85 + 0.15 / (4 * d) * (df - 10 * d))
                Case 7 * d To 10 * d                                    'CASO 11
                    NumeroEfficace.nef = nf ^ (0.7 + 0.15 / (3 * d) * (df - 7 * d))
                Case Else                                               'CASO 12
                    MsgBox("DISTANZA FRA ELEMENTI LUNGO FIBRA NON CONSENTITA SENZA PREFORTURA")
                    NumeroEfficace.ret = False
            End Select
        Else
            NumeroEfficace.nef = 1
        End If
    End Function

    ''' <summary>
    ''' Returns the minimum spacings and edge distances for one member. ang is in radians and is
    ''' converted to degrees, and anything outside 0 to 360 returns at once with responso False and
    ''' every distance zero. The fields are Integer, so each product is rounded. For example, ang =
    ''' 0 and d = 5 give a1 = 75.
    ''' </summary>
    Public Function torna_distanze(ang As Single, materiale As materiali) As distanze_minime
        ''' <summary>
        '''     numero intero dalle distanze.
        ''' </summary>
        ''' <param name="ang">angolo rispetto parallelo alla fibra</param>

        Dim gradi As Single = ang * 180 / PI
        If gradi < 0 Or gradi > 360 Then
            torna_distanze.responso = False
            Exit Function
        Else
            torna_distanze.responso = True
        End If

        torna_distanze.a1 = (10 + 5 * Abs(Cos(ang))) * d                     'CASO 1   Condizioni elaborate
        torna_distanze.a2 = 15 * d

        torna_distanze.a3f = (15 + 5 * Abs(Cos(ang))) * d                     'CASO 5f condizioni normale
        torna_distanze.a3c = 15 * d                                 'CASO 5c condizioni critiche

        torna_distanze.a4f = (15 + 5 * Abs(Sin(ang))) * d                     'CASO 7f minimo legno-legno
        torna_distanze.a4c = 10 * d                                 'CASO 7c minimo legno-legno in zona critica

        With torna_distanze
            ' The first Case that matches wins, so exactly 90° takes a3f and 270° also takes a3f
            ' because it is listed in the first Case. a4 treats 180° the same way and takes a4f.
            Select Case gradi
                Case 0 To 90, 270 To 360
                    .a3 = (15 + 5 * Abs(Cos(ang))) * d
                Case 90 To 270
                    .a3 = (15 * d)
                Case Else
                    MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                    torna_distanze.responso = False
            End Select

            Select Case gradi
                Case 0 To 180
                    .a4 = (15 + 5 * Abs(Sin(ang))) * d                               'CASO 7f minimo PANNELLO-LEGNO
                Case 180 To 360
                    .a4 = (10 * d)                                           'CASO 7c minimo PANNELLO-LEGNO
                Case Else
                    MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                    torna_distanze.responso = False
            End Select

            ' Panel sides change the timber values. Gypsum fibre uses 7d and 4d distances and
            ' keeps a1 and a2. Plywood scales a1 and a2 by 0.85 and uses (4 + 3·|cos|)d or (4 +
            ' 3·|sin|)d. Other panel types keep the timber a3 and a4 and scale a1 and a2 by 0.85.
            ' For example, a1 = 75 gives 63.75, which is stored as 64.
            If materiale = materiali.pannello Then
                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        .a1 = .a1
                        .a2 = .a2
                        .a3f = 7 * d
                        .a3c = 4 * d
                        .a4f = 7 * d
                        .a4c = 4 * d

                        Select Case gradi
                            Case 0 To 90, 270 To 360
                                .a3 = .a3f
                            Case 90 To 270
                                .a3 = .a3c
                            Case Else
                                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                                torna_distanze.responso = False
                        End Select

                        Select Case gradi
                            Case 0 To 180
                                .a4 = .a4f
                            Case 180 To 360
                                .a4 = .a4c
                            Case Else
                                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                                torna_distanze.responso = False
                        End Select

                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        .a1 = .a1 * 0.85
                        .a2 = .a2 * 0.85
                        .a3f = (4 + 3 * Abs(Cos(ang))) * d
                        .a3c = 3 * d
                        .a4f = (4 + 3 * Abs(Sin(ang))) * d
                        .a4c = 3 * d

                        Select Case gradi
                            Case 0 To 90, 270 To 360
                                .a3 = .a3f
                            Case 90 To 270
                                .a3 = .a3c
                            Case Else
                                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                                torna_distanze.responso = False
                        End Select

                        Select Case gradi
                            Case 0 To 180
                                .a4 = .a4f
                            Case 180 To 360
                                .a4 = .a4c
                            Case Else
                                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                                torna_distanze.responso = False
                        End Select

                    Case Else
                        .a1 = .a1 * 0.85
                        .a2 = .a2 * 0.85
                        .a3f = .a3f
                        .a3c = .a3c
                        .a4f = .a4f
                        .a4c = .a4c

                        Select Case gradi
                            Case 0 To 90, 270 To 360
                                .a3 = .a3f
                            Case 90 To 270
                                .a3 = .a3c
                            Case Else
                                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                                torna_distanze.responso = False
                        End Select

                        Select Case gradi
                            Case 0 To 180
                                .a4 = .a4f
                            Case 180 To 360
                                .a4 = .a4c
                            Case Else
                                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                                torna_distanze.responso = False
                        End Select
                End Select
            End If
        End With

    End Function

    ''' <summary>
    ''' Builds the six-mode table Fvrk (indices 1 to 6, with 0 unused), each mode paired with the
    ''' member that governs it. It then adds the axial share and reduces the minimum to design
    ''' values. It reads fh1k, fh2k, Myk, Faxrk and the thicknesses set by calcola_graffa, so it
    ''' must run after that method.
    ''' </summary>
    Private Sub Calcola_resistenze(kmod_ As Single)

        ' beta compares the point-side embedment strength with the head-side one. When fh1k =
        ' fh2k, beta = 1.
        beta = fh2k / fh1k
        Dim kred As Single = 1            'graffa a 90 °
        ReDim Fvrk(6)
        'nel caso di graffa a 45°
        If flagAngGraf Then
            ' kred = 0.7 is applied to both minimum resistances below when the constructor's
            ' angoloInf30 flag is set.
            kred = 0.7
        End If

        Select Case collegati
            Case tipoCollegati.LegnoLegno, tipoCollegati.PannelloLegno
                ' These are the six single-shear failure modes. Fvrk.e is Long, so each result is
                ' rounded to a whole number. For example, fh1k = 17.7, t1 = 20 and d = 5 give mode
                ' 1 = 1770. With beta = 1 and Myk = 15000, mode 6 gives 1.15 × √(2 × 15000 × 17.7
                ' × 5) ≈ 1874.
                Fvrk(1).e = fh1k * t1 * d
                Fvrk(2).e = fh2k * t2 * d
                Fvrk(3).e = fh1k * t1 * (d / (1 + beta)) * (Sqrt(beta + 2 * beta ^ 2 * (1 + t2 / t1 + (t2 / t1) ^ 2) + beta ^ 3 * ((t2 / t1) ^ 2)) - beta * (1 + t2 / t1))
                Fvrk(4).e = 1.05 * fh1k * t1 * (d / (2 + beta)) * (Sqrt(2 * beta * (1 + beta) + (4 * beta * (2 + beta) * (Myk / (fh1k * d * t1 ^ 2)))) - beta)
                Fvrk(5).e = 1.05 * fh1k * t2 * (d / (1 + 2 * beta)) * (Sqrt(2 * beta ^ 2 * (1 + beta) + (4 * beta * (1 + 2 * beta) * (Myk / (fh1k * d * t2 ^ 2)))) - beta)
                Fvrk(6).e = (1.15 * (Sqrt(2 * beta / (1 + beta))) * (Sqrt(2 * Myk * fh1k * d)))

                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                ' tornaNumeroMinSp returns 1 when t1 < t2 or when they are equal, and 2 only when
                ' t2 is thinner.
                Fvrk(3).elemento = tornaNumeroMinSp(t1, t2)                     'trovare l'elemento minore
                Fvrk(4).elemento = 1
                Fvrk(5).elemento = 2
                Fvrk(6).elemento = tornaNumeroMinSp(t1, t2)                     'trovare l'elemento minore

                nTagli = 1

            ' Double-shear types have four modes. Modes 5 and 6 are set to zero so that
            ' MinOverZero skips them, and nTagli = 2 doubles the per-connector value later.
            Case tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                Fvrk(1).e = fh1k * t1 * d
                Fvrk(2).e = 1 / 2 * fh2k * t2 * d
                Fvrk(3).e = 1.05 * fh1k * t1 * (d / (2 + beta)) * (Sqrt(2 * beta * (1 + beta) + 4 * beta * (2 + beta) * (Myk / (fh1k * d * t1 ^ 2))) - beta)
                Fvrk(4).e = (1.15 * (Sqrt(2 * beta / (1 + beta))) * (Sqrt(2 * Myk * fh1k * d)))
                Fvrk(5).e = 0
                Fvrk(6).e = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = tornaNumeroMinSp(t1, t2)                     'trovare l'elemento minore
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2

            Case tipoCollegati.AcciaioLegno
                nTagli = 1
                ' A steel plate thinner than half the staple diameter counts as thin and gets two
                ' modes. A thicker plate gets three modes, and the unused slots are set to zero.
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).e = 0.4 * fh1k * t1 * d
                    Fvrk(2).e = (1.15 * (Sqrt(2 * Myk * fh1k * d)))
                    Fvrk(3).e = 0
                    Fvrk(4).e = 0
                    Fvrk(5).e = 0
                    Fvrk(6).e = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).e = fh1k * t1 * d
                    Fvrk(2).e = (fh1k * t1 * d) * (Sqrt(2 + ((4 * Myk) / (fh1k * d * t1 ^ 2))) - 1)
                    Fvrk(3).e = (2.3 * (Sqrt(Myk * fh1k * d)))
                    Fvrk(4).e = 0
                    Fvrk(5).e = 0
                    Fvrk(6).e = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 1
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If

            Case tipoCollegati.LegnoAcciaioLegno
                Fvrk(1).e = fh1k * t1 * d
                Fvrk(2).e = (fh1k * t1 * d) * (Sqrt(2 + ((4 * Myk) / (fh1k * d * t1 ^ 2))) - 1)
                Fvrk(3).e = (2.3 * (Sqrt(Myk * fh1k * d)))
                Fvrk(4).e = 0
                Fvrk(5).e = 0
                Fvrk(6).e = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 1
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = 0
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2

            Case tipoCollegati.AcciaioLegnoAcciaio
                nTagli = 1
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).e = 1 / 2 * fh2k * t2 * d
                    Fvrk(2).e = (1.15 * (Sqrt(2 * Myk * fh2k * d)))
                    Fvrk(3).e = 0
                    Fvrk(4).e = 0
                    Fvrk(5).e = 0
                    Fvrk(6).e = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0

                Else
                    Fvrk(1).e = 1 / 2 * fh2k * t2 * d
                    Fvrk(2).e = (2.3 * (Sqrt(Myk * fh2k * d)))
                    Fvrk(3).e = 0
                    Fvrk(4).e = 0
                    Fvrk(5).e = 0
                    Fvrk(6).e = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If
        End Select

        'Resistenza laterale efficace Fvarkmin
        Dim elementoMin As Short = MinOverZero(Fvrk).elemento

        Dim a As Single                                                 '------------- angolo fibra-forza angolo graffa
        Dim cosRidotto As Single, seno As Single, riduzioneGruppo As Single     '---------- riduzione per i numeri efficaci

        'A1
        If elementoMin = 1 Then
            a = a1    'angoli
            'A2
        ElseIf elementoMin = 2 Then
            a = a2
        Else

        End If

        ' With nef = 2 * nf this gives cosRidotto = 2 * Cos(a), and so riduzioneGruppo = 2 cos²a +
        ' sin²a. At a = 0 that is 2, at a = 60° it is 1.25, and at 90° it is 1. Here a is in
        ' radians.
        cosRidotto = Cos(a) * nef / nf
        seno = Sin(a)                  '  seno ( deve essere minore di 1  ==CONTROLLO per angoli>45° )
        riduzioneGruppo = cosRidotto * Cos(a) + seno * Sin(a)


        '************
        'Resistenza laterale efficace Fvarkmin

        Dim FvarkminIniziale As Long

        'con ferri diagonali 0--> ho ancora Nef =nf
        FvarkminIniziale = MinOverZero(Fvrk).e

        FvarkminIniziale = FvarkminIniziale * kred                  'Riduzione per diverso angolo della graffa

        ' A quarter of the withdrawal resistance caps the axial share added to each mode. For
        ' example, Faxrk = 322 gives 80.5.
        contributo_trazione = Faxrk / 4
        'disuguaglianza per disp > 45° e plasticità per disp < 45°
        Dim KP As Long
        If FvarkminIniziale * aliquota_contributo > contributo_trazione Then
            KP = contributo_trazione
        Else
            KP = FvarkminIniziale * aliquota_contributo
        End If

        ' comincio con la varvella Fvrk
        Select Case collegati
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno

                ' Each mode from 3 to 6 gains the smaller of 15% of itself and
                ' contributo_trazione, while modes 1 and 2 gain nothing. For example, mode 3 =
                ' 1000 and a cap of 80.5 give 150 > 80.5, so it becomes 1080. A zero mode stays
                ' zero, and the sum is rounded back into the Long.
                If Fvrk(3).e * (aliquota_contributo) > contributo_trazione Then
                    Fvrk(3).e += contributo_trazione
                Else
                    Fvrk(3).e += Fvrk(3).e * (aliquota_contributo)
                End If

                If (Fvrk(4).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(4).e += (contributo_trazione)
                Else
                    Fvrk(4).e += Fvrk(4).e * (aliquota_contributo)
                End If

                If (Fvrk(5).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(5).e += contributo_trazione
                Else
                    Fvrk(5).e += Fvrk(5).e * (aliquota_contributo)
                End If

                If (Fvrk(6).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(6).e += (contributo_trazione)
                Else
                    Fvrk(6).e += Fvrk(6).e * (aliquota_contributo)
                End If

            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                ' In the steel cases mode 1 gets no axial share, and modes 2 to 6 each gain the
                ' capped addition.
                If Fvrk(2).e * (aliquota_contributo) > contributo_trazione Then
                    Fvrk(2).e += (contributo_trazione)
                Else
                    Fvrk(2).e += Fvrk(2).e * (aliquota_contributo)
                End If

                If (Fvrk(3).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(3).e += contributo_trazione
                Else
                    Fvrk(3).e += Fvrk(3).e * (aliquota_contributo)
                End If

                If (Fvrk(4).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(4).e += (contributo_trazione)
                Else
                    Fvrk(4).e += Fvrk(4).e * (aliquota_contributo)
                End If

                If (Fvrk(5).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(5).e += contributo_trazione
                Else
                    Fvrk(5).e += Fvrk(5).e * (aliquota_contributo)
                End If

                If (Fvrk(6).e * (aliquota_contributo) > contributo_trazione) Then
                    Fvrk(6).e += (contributo_trazione)
                Else
                    Fvrk(6).e += Fvrk(6).e * (aliquota_contributo)
                End If
        End Select

        'controllo sul valore continuo
        FvarkMin = MinOverZero(Fvrk).e

        FvarkMin *= kred

        ' Fvrd, FconnRd and the totals are Long, so each step rounds. For example, FvarkMin = 880,
        ' kmod = 0.8 and GM = 1.5 give 469.3, stored as 469. With nTagli = 2, FconnRd = 938.
        Fvrd = FvarkMin * kmod_ / gammaMlegno
        FconnRd = Fvrd * nTagli


        'lunghezza risultante >ancoraggio resistenza assegnata
        FvrdtotConn = (FconnRd * riduzioneGruppo)
        ' For example FconnRd = 587 and riduzioneGruppo = 2 give 1174 per staple. With nc = 2 and
        ' nf = 3 the total is 7044.
        Fvrdtot = FvrdtotConn * nc * nf

        ' The trace is written only when fase_debug is set, and that field is False by default.
        If fase_debug Then
            Debug.WriteLine("")
            Debug.WriteLine("")
            Debug.WriteLine("a1 = " & a1.ToString)
            Debug.WriteLine("a2 = " & a2.ToString)
            Debug.WriteLine("fuk chiodi = " & Acciaio_graffe.fuk.ToString)
            Debug.WriteLine("aliquota contributo = " & aliquota_contributo.ToString)
            Debug.WriteLine("beta = " & beta.ToString)
            Debug.WriteLine("collegati = " & collegati.ToString)
            Debug.WriteLine("contributo_trazione = " & contributo_trazione.ToString)
            Debug.WriteLine("d = " & d.ToString)
            Debug.WriteLine("dc = " & dc.ToString)
            Debug.WriteLine("df = " & df.ToString)
            Debug.WriteLine("dh = " & dh.ToString)
            Debug.WriteLine("Faxak = " & Faxak.ToString)
            Debug.WriteLine("Faxk = " & Faxk.ToString)
            Debug.WriteLine("Faxrk = " & Faxrk.ToString)
            Debug.WriteLine("FconnRd = " & FconnRd.ToString)
            Debug.WriteLine("ferramenta = " & ferramenta.ToString)
            Debug.WriteLine("fh0k = " & fh0k.ToString)
            Debug.WriteLine("fh1k = " & fh1k.ToString)
            Debug.WriteLine("fh2k = " & fh2k.ToString)
            Debug.WriteLine("Fheadk = " & (Fheadk).ToString)
            Debug.WriteLine("FvarkMin = " & FvarkMin.ToString)
            Debug.WriteLine("fvrd = " & Fvrd.ToString)
            Debug.WriteLine("Fvrdtot = " & Fvrdtot.ToString)
            Debug.WriteLine("Fvrk 1 = " & Fvrk(1).e.ToString)
            Debug.WriteLine("Fvrk 2 = " & Fvrk(2).e.ToString)
            Debug.WriteLine("Fvrk 3 = " & Fvrk(3).e.ToString)

            Debug.WriteLine("Fvrk 4 = " & Fvrk(4).e.ToString)
            Debug.WriteLine("Fvrk 5 = " & Fvrk(5).e.ToString)
            Debug.WriteLine("Fvrk 6 = " & Fvrk(6).e.ToString)
            Debug.WriteLine("classe legno = " & Legno.materiale)
            Debug.WriteLine("lh = " & lh.ToString)
            Debug.WriteLine("Myk = " & Myk.ToString)
            Debug.WriteLine("nc = " & nc.ToString)
            Debug.WriteLine("nef = " & nef.ToString)
            Debug.WriteLine("nTagli = " & nTagli.ToString)
            Debug.WriteLine("spessore_acciaio = " & spessore_acciaio.ToString)
            Debug.WriteLine("t1 = " & t1.ToString)
            Debug.WriteLine("t2 = " & t2.ToString)
            Debug.WriteLine("tef = " & tef.ToString)
            Debug.WriteLine("tIN1 = " & tIN1.ToString)
            Debug.WriteLine("tIN2 = " & tIN2.ToString)
            Debug.WriteLine("Wplb = " & Wplb.ToString)
        End If

    End Sub

    ''' <summary>
    ''' This holds the material partial factor that divides the resistance in Calcola_resistenze. It
    ''' is 1.5 unless the constructor is given another value.
    ''' </summary>
    Public gammaMlegno As Single

    ''' <summary>
    ''' Returns the smallest positive entry from index 1 upward, together with its element. Index 0
    ''' is ignored, and d(1) is taken as the start even if it is zero. On ties the earlier entry is
    ''' kept. For example, entries 1770, 1770, 950, 0, 0, 0 give 950 with element 1 in the
    ''' single-shear timber case. The parameter d hides the diameter field inside this function.
    ''' </summary>
    Public Function MinOverZero(d() As resistenza) As resistenza
        Dim cmin As resistenza = d(1)
        For i As Integer = 2 To UBound(d)
            If cmin.e > d(i).e And d(i).e > 0 Then
                cmin.e = d(i).e
                cmin.elemento = d(i).elemento
            End If
        Next
        Return cmin
    End Function
    ''' <summary>
    ''' On equal values it returns b, which is the same number as a.
    ''' </summary>
    Public Function min_(ByVal a As Single, ByVal b As Single) As Single
        If a < b Then
            Return (a)
        Else
            Return (b)
        End If
    End Function
    Public Function max_(ByVal a As Single, ByVal b As Single) As Single
        If a > b Then
            Return (a)
        Else
            Return (b)
        End If
    End Function
    ''' <summary>
    ''' The parameters have no type, so they arrive as Object and are compared at run time. On a tie
    ''' it returns 1.
    ''' </summary>
    Public Function tornaNumeroMinSp(ByVal a, ByVal b) As Short
        If a < b Then
            Return (1)
        ElseIf b < a Then
            Return (2)
        Else
            Return (1)
        End If
    End Function

    <Serializable()> Enum tipoFerramenta
        ChiodoLiscio            '            elementi da graffa
        ChiodoAderenzaMigliorata
        PernoAcciaio
        Bullone
        vite
        Cambretta
        BulloneCalibrato
        BarraIncollata
    End Enum

    ''' <summary>
    ''' The values start at 1, so an uninitialised tipoCollegati (0) matches no Case in the
    ''' constructor or in calcola_graffa.
    ''' </summary>
    <Serializable()> Enum tipoCollegati
        LegnoLegno = 1        '               link/code
        AcciaioLegno
        LegnoLegnoLegno
        AcciaioLegnoAcciaio
        LegnoAcciaioLegno
        PannelloLegno
        PannelloLegnoPannello
        LegnoPannelloLegno
    End Enum

    <Serializable()> Enum materiali
        legno = 1        '               link/code
        acciaio
        pannello
    End Enum

    ''' <summary>
    ''' The fields are Integer, so every distance computed in Single by torna_distanze is rounded
    ''' when it is assigned.
    ''' </summary>
    Structure distanze_minime
        Dim responso As Boolean
        Dim a1 As Integer
        Dim a2 As Integer
        Dim a3f As Integer
        Dim a3c As Integer
        Dim a4f As Integer
        Dim a4c As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5_90 As Integer
        Dim a6_90 As Integer
        Dim a5_0 As Integer
        Dim a6_0 As Integer
    End Structure

    <Serializable()> Structure numeriEfficaci
        Dim nef As Single
        Dim ret As Boolean
    End Structure

    ''' <summary>
    ''' e is Long, so each mode resistance in Fvrk is held as a whole number. elemento is 1 or 2 for
    ''' the governing member, or 0 for an unused mode.
    ''' </summary>
    <Serializable()> Structure resistenza
        Dim e As Long
        Dim elemento As Short
    End Structure

    'componente graffa
    Public Legno As cls_GL
    Public Acciaio_graffe As cls_S
    Public Pannello As cls_pannello

    Public fase_debug As Boolean = 0

    Public calcoloOk As Boolean
    Public flagAngGraf As Boolean       'graffa a 45°

    'caratteristiche graffa

    Public d As Single
    ''' <summary>
    ''' The staple length and the head dimension are Integer, so the Single values passed to the
    ''' constructor are rounded.
    ''' </summary>
    Public lh As Integer
    Public dh As Integer
    Public collegati As tipoCollegati
    Dim tIN1 As Integer
    Dim tIN2 As Integer

    Public ferramenta As tipoFerramenta 'diametro / lunghezza

    'disposizione nel giunto
    Public a1 As Single
    Public a1DEG As Single
    Public a2 As Single
    Public a2DEG As Single
    Public nf As Short                'n° chiodi in fila
    Public df As Single        'interasse fra file di chiodi lungo la fibra
    Public nc As Short                'n° chiodi perpendicolari alla fibra
    Public dc As Single        'interasse fra file di chiodi perpendicolari alla fibra


    '==========================

    Public beta As Single                     'rapporto assa la resistenza dei pezzi
    'condizione t > 14*d --> La penetrazione è soddisfatta (tef = t)


    Public t1, t2 As Integer                              '1=t1 spessore di infissione ; 2=t2 spessore di penetrazione
    Public spessore_acciaio As Integer
    Public spessore_pannello As Integer


    ' tef lunghezza efficace di infissione ( lunghezza dell'elemento da calcolo )
    Public tef As Single
    Public Materiale_t1 As materiali, Materiale_t2 As materiali
    Public MassaVolumetrica_t1 As Single, MassaVolumetrica_t2 As Single

    'estrazione
    '   Faxd   = Valore di calcolo

    Public Faxrk As Single
    Public Faxk As Single                                   'valore fratil 5%
    Public Fheadk As Single
    Public Faxak As Single
    'resistenza
    '   fh1k / fh2k        (graffa = chiodo in acciaio senza preforatura) indice 1= suiero / 2= sotto
    '   Myk                (graffa = chiodo  in acciaio diametro < 8.5 mm; e classe ≤ 12.9 )
    Public fh1k, fh2k, fh0k As Single
    Public Myk As Single
    '
    Public Wplb As Single

    ''' <summary>
    ''' Fvrk stays Nothing until Calcola_resistenze resizes it to indices 0 to 6.
    ''' </summary>
    Public Fvrk() As resistenza
    Public FvarkMin As Single
    ''' <summary>
    ''' These design results are Long, so each one is rounded where it is computed from Single
    ''' values.
    ''' </summary>
    Public Fvrd As Long
    Public FconnRd As Long
    Public FvrdtotConn As Long
    Public Fvrdtot As Long

    Public Kser As Single               ' comportamento a trazione ed a compresisone del collegamento. (difficilmente si arriva a verificare)

    '================================================================
    '   Resistenza conservativa
    '================================================================
    'trazione
    '       Faxd
    'Taglio
    '       FvAk

    Public nef1 As Single
    Public nef2 As Single
    Public nef As Single                'nef≤ n° ferri
    Public nefe As Single           'n° efficace

    '================================================================
    '###############################
    'Resistenza caratteristica 'Fvrk'
    '###############################
    Public nTagli As Integer

    ''''''''''''''''''''''''''''tabelle
    Public da1_1 As Integer
    Public da2_1 As Integer
    Public da3f_1 As Integer
    Public da3c_1 As Integer
    Public da4f_1 As Integer
    Public da4c_1 As Integer

    Public da1_2 As Integer
    Public da2_2 As Integer
    Public da3f_2 As Integer
    Public da3c_2 As Integer
    Public da4f_2 As Integer
    Public da4c_2 As Integer

    Public da5_90 As Integer                                'angolo 90°
    Public da6_90 As Integer
    Public da5_0 As Integer                                'angolo 0°
    Public da6_0 As Integer
    'Perdita resistenza chiodo
    Public contributo_trazione As Single                    ': Valore massimo trazione chiodo aderenza migliorata
    ''' <summary>
    ''' The fraction of a mode's own value added as axial share, set to 0.15 by calcola_graffa.
    ''' </summary>
    Public aliquota_contributo As Single                    ' forfettario attuale


End Class
