' Computes the design shear capacity of a dowel-type timber connection from the fastener, member
' thicknesses, material classes and load angles. The constructor first loads the timber, steel and
' panel property objects and works out each member's material and thickness for the chosen layout.
' It then calls calcola_perno, which checks the fastener length against the layout and computes
' embedment strengths, yield moment, effective fastener counts and minimum spacings. Only if that
' succeeds does it call Calcola_resistenze, which evaluates the failure-mode resistances, takes
' the smallest positive one and scales it to design values for one fastener, one connector and the
' whole group. Results stay in public fields, and validation problems are reported with message
' boxes that stop the calculation.
Imports System.Windows.Forms
Public Class cls_perni
    ''' <summary>
    ''' se su true visualizza i dati di debug in outputwindow
    ''' </summary>
    Public fase_debug As Boolean = False
    ''' <summary>
    ''' Partial safety factor that divides the characteristic resistance in Calcola_resistenze; set
    ''' from the constructor's GM argument, 1.5 by default.
    ''' </summary>
    Public gammaMlegno As Single
    Public calcoloOk As Boolean
    ''' <summary>
    ''' In the three-member layouts the two outer members share thickness t1 and the material of
    ''' member 1, and the middle member is member 2; this is why only t1 is shortened in
    ''' calcola_perno for those layouts.
    ''' </summary>
    <Serializable>
    Public Enum tipoCollegati As Integer
        LegnoLegno = 1
        AcciaioLegno = 2
        LegnoLegnoLegno = 3
        AcciaioLegnoAcciaio = 4
        LegnoAcciaioLegno = 5
        PannelloLegno = 6
        PannelloLegnoPannello = 7
        LegnoPannelloLegno = 8
    End Enum
    ''' <summary>
    ''' Layout chosen in the constructor; every Select Case that picks materials, length checks and
    ''' resistance formulas branches on it.
    ''' </summary>
    Dim collegati As tipoCollegati
    ''' <summary>
    ''' Thicknesses as passed in; t1 and t2 start as copies and may be shortened by calcola_perno,
    ''' so these keep the original values for the debug output.
    ''' </summary>
    Dim tIN1 As Integer
    Dim tIN2 As Integer
    ''' <summary>
    ''' Property objects filled in the constructor from the chosen classes; calcola_perno reads
    ''' Legno.rk, Pannello.rk, Pannello.tipoGenerale and Acciaio_perni.fuk from them.
    ''' </summary>
    Public Legno As cls_GL
    Public Acciaio_perni As cls_S
    Public Pannello As cls_pannello
    Public d As Single
    ''' <summary>
    ''' Fastener length, compared in calcola_perno with the total thickness the layout needs.
    ''' </summary>
    Public lh As Integer
    ''' <summary>
    ''' chiodo,perno,vite ecc
    ''' </summary>
    Public ferramenta As tipoFerramenta
    ''' <summary>
    ''' Load angles for members 1 and 2 in radians, used directly in Sin and Cos; a1DEG and a2DEG
    ''' hold the same angles in degrees.
    ''' </summary>
    Public a1 As Single
    Public a1DEG As Single
    Public a2 As Single
    Public a2DEG As Single
    ''' <summary>
    ''' nf fasteners in a row at spacing df feed NumeroEfficace; nc multiplies the connector value
    ''' into the group total in Calcola_resistenze.
    ''' </summary>
    Public nf As Short
    Public df As Single
    Public nc As Short
    Public dc As Single
    ''' <summary>
    ''' Ratio fh2k / fh1k, set at the start of Calcola_resistenze and used by the timber-to-timber
    ''' mode formulas.
    ''' </summary>
    Public beta As Single
    ''' <summary>
    ''' Working thicknesses used in all resistance formulas; they may be smaller than tIN1 and tIN2
    ''' when the fastener is too short for the layout.
    ''' </summary>
    Public t1 As Integer
    Public t2 As Integer
    ''' <summary>
    ''' Steel member thickness, compared with 0.5 * d in Calcola_resistenze to choose the thin-plate
    ''' or thick-plate formulas.
    ''' </summary>
    Public spessore_acciaio As Integer
    ''' <summary>
    ''' spessore pannello se collegato in pannello legno o pannello legno pannello
    ''' </summary>
    Public spessore_pannello As Integer
    ''' <summary>
    ''' se true parametri ispessiti del 20/25%
    ''' </summary>
    Public infissioneBarraIncollataPerpFibratura As Boolean
    Public tef As Single

    <Serializable>
    Public Enum materiali As Integer
        legno = 1
        acciaio = 2
        pannello = 3
    End Enum

    Public Materiale_t1 As materiali
    Public Materiale_t2 As materiali
    Public MassaVolumetrica_t1 As Single
    Public MassaVolumetrica_t2 As Single
    ''' <summary>
    ''' Axial capacity; a quarter of it caps what Calcola_resistenze adds to each mode.
    ''' calcola_perno sets it to 0.
    ''' </summary>
    Public Faxrk As Single
    Public Faxk As Single
    Public Fheadk As Single
    Public Faxak As Single
    ''' <summary>
    ''' Embedment strengths: fh0k along the grain, fh1k and fh2k for members 1 and 2 at their load
    ''' angles.
    ''' </summary>
    Public fh1k As Single
    Public fh2k As Single
    Public fh0k As Single
    ''' <summary>
    ''' Fastener yield moment, computed in calcola_perno from the steel tensile strength and d.
    ''' </summary>
    Public Myk As Single
    Public Wplb As Single

    <Serializable>
    Public Structure resistenza
        Public f As Long
        Public elemento As Short
    End Structure
    ''' <summary>
    ''' Resistances per failure mode in slots 1 to 6, slot 0 being unused; elemento records which
    ''' member, 1 or 2, governs the mode, and is 0 where the mode does not apply and f is 0.
    ''' </summary>
    Public Fvrk() As resistenza

    ''' <summary>
    ''' si deve regolarizzare in Fh-ang poichè per cedimenti lato 1-2, il modo di rottura N.1 NON è influenzato dall'angolo fra a1 e a2
    ''' </summary>
    Public FvarkMin As Single
    ''' <summary>
    ''' già considerato kmod; già diviso per tagli
    ''' </summary>
    Public Fvrd As Long


    ''' <summary>
    ''' chiodata
    ''' </summary>
    Public FconnRd As Long

    ''' <summary>
    ''' angolato, mantiene conto della possibile inclinazione
    ''' </summary>
    Public FvrdtotConn As Long

    ''' <summary>
    ''' tot con conto vie paralelle
    ''' </summary>
    Public Fvrdtot As Long

    ''' <summary>
    ''' nef lato 1
    ''' </summary>
    Public nef1 As Single
    ''' <summary>
    ''' nef lato 2
    ''' </summary>
    Public nef2 As Single
    ''' <summary>
    ''' nef lato critico deciso
    ''' </summary>
    Public nef As Single
    ''' <summary>
    ''' numero virtuale  colonna perni
    ''' </summary>
    Public nefe As Single
    ''' <summary>
    ''' numero tagli
    ''' </summary>
    Public nTagli As Integer
    ''' <summary>
    ''' lato 1 disgiunti
    ''' </summary>
    Public da1_1 As Integer
    ''' <summary>
    ''' lato 1 disgiunti
    ''' </summary>
    Public da2_1 As Integer
    ''' <summary>
    ''' lato 1 disgiunti
    ''' </summary>
    Public da3f_1 As Integer
    ''' <summary>
    ''' lato 1 disgiunti
    ''' </summary>
    Public da3c_1 As Integer
    ''' <summary>
    ''' lato 1 disgiunti
    ''' </summary>
    Public da4f_1 As Integer
    ''' <summary>
    ''' lato 1 disgiunti
    ''' </summary>
    Public da4c_1 As Integer
    ''' <summary>
    ''' lato 2 disgiunti
    ''' </summary>
    Public da1_2 As Integer
    ''' <summary>
    ''' lato 2 disgiunti
    ''' </summary>
    Public da2_2 As Integer
    ''' <summary>
    ''' lato 2 disgiunti
    ''' </summary>
    Public da3f_2 As Integer
    ''' <summary>
    ''' lato 2 disgiunti
    ''' </summary>
    Public da3c_2 As Integer
    ''' <summary>
    ''' lato 2 disgiunti
    ''' </summary>
    Public da4f_2 As Integer
    ''' <summary>
    ''' lato 2 disgiunti
    ''' </summary>
    Public da4c_2 As Integer
    ''' <summary>
    ''' ang=90
    ''' </summary>
    Public da5_90 As Integer
    ''' <summary>
    ''' ang=90
    ''' </summary>
    Public da6_90 As Integer
    ''' <summary>
    ''' ang=00
    ''' </summary>
    Public da5_0 As Integer
    ''' <summary>
    ''' ang=00
    ''' </summary>
    Public da6_0 As Integer
    ''' <summary>
    ''' In the shown calculation only BarraIncollata changes the result: it either raises the
    ''' embedment strengths or switches torna_distanze to fixed spacings.
    ''' </summary>
    <Serializable>
    Public Enum tipoFerramenta As Integer
        ChiodoLiscio = 0                           '--> p.119
        ChiodoAderenzaMigliorata = 1               '--> p.120
        PernoAcciaio = 2                           '--> p.125 4.2
        Bullone = 3                                '--> p.126 4.3
        vite = 4                                   '--> p.127 4.4
        Cambretta = 5                              '--> p.130 4.6
        BulloneCalibrato = 6                       '--> p.126 post 4.3
        BarraIncollata = 7
    End Enum
    ''' <summary>
    ''' Faxrk / 4, the upper limit on what Calcola_resistenze adds to each mode.
    ''' </summary>
    Public contributo_trazione As Single
    ''' <summary>
    ''' aliquota di Faxrk/4 da sommare a fvrk per elementi Tangenziali
    ''' </summary>
    Public aliquota_contributo As Single

    ''' <summary>
    ''' definisce distanze critbiche da applicare a elencodistanzeminimechhiodi
    ''' </summary>
    Public Structure distanze_minime
        ''' <summary>
        ''' found non minimale
        '''  »	10*d²	+∞
        ''' </summary>
        Public responso As Boolean
        ''' <summary>
        ''' parallelo alla fibbratura    
        ''' </summary>
        Public a1 As Integer
        ''' <summary>
        ''' perpendicolare alla fibbratura
        ''' </summary>
        Public a2 As Integer
        ''' <summary>
        ''' Lo spaziamento per connettori caricati assialmente
        ''' </summary>
        Public a3f As Integer
        ''' <summary>
        ''' In direzione perpendicolare all 'angolo con le fibre</summary>
        Public a3c As Integer
        ''' <summary>
        ''' Lo spaziamento per connettori caricati assialmente
        ''' </summary>
        Public a4f As Integer
        ''' <summary>
        ''' In direzione perpendicolare alla fibra
        ''' </summary>
        Public a4c As Integer
        ''' <summary>
        ''' angolo criticabile 0<ang<180 generalmente
        '''  2 * d  *(2+2 * | Sin(ang) |)
        '''  3 * d  
        ''' </summary>
        Public a3 As Integer
        ''' <summary>
        ''' angolo criticabile 180<ang<360 generalmente
        '''  2 *d*  | Sin(ang) |  * a3f
        '''  3.5 * d    ->se BulloneCalibratocasoSpecialechepermettedi minimizzarel'area netta d) 40 mm (
        ''' </summary>
        Public a4 As Integer
        ''' <summary>
        ''' D.3.3 relative to the stress perpen-
        ''' dicular to the grains should not exceed the limitations given by equation (D.15)
        ''' </summary>
        Public a5_90 As Integer
        ''' <summary>
        ''' base per il calcolodi a6 quando ang=0
        ''' </summary>
        Public a6_90 As Integer
        ''' <summary>
        ''' base per il calcolo di a5 quando ang=0
        ''' </summary>
        Public a5_0 As Integer
        ''' <summary>
        ''' base per il calcolo di a6 quando ang=0
        ''' </summary>
        Public a6_0 As Integer
    End Structure

    ''' <summary>
    ''' Returned by NumeroEfficace; calcola_perno stops when ret is False.
    ''' </summary>
    <Serializable>
    Public Structure numeriEfficaci
        ''' <summary>
        ''' numero elementi efficaci
        ''' </summary>
        Public nef As Single
        ''' <summary>
        ''' valido o meno
        ''' </summary>
        Public ret As Boolean
    End Structure
    ''' <summary>
    ''' definicsce distanze critbiche minime e calcola elementi virtuali 
    ''' </summary>
    ''' <param name="ferramenta_">perno/chiodo ecc</param>
    ''' <param name="d_">diametro del connettore</param>
    ''' <param name="lh_">lunghezza del connettore</param>
    ''' <param name="collegati_">tipo di collegamento</param>
    ''' <param name="tIN1_">spessori legno/acciaio/pannello del connessore</param>
    ''' <param name="tIN2_">spessori legno/acciaio/pannello del connessore</param>
    Public Sub New(ferramenta_ As tipoFerramenta,
                   d_ As Single, lh_ As Single, collegati_ As tipoCollegati,
                   tIN1_ As Single, tIN2_ As Single,
                   nf_ As Single, nc_ As Single, df_ As Single, dc_ As Single,
                   id As cls_GL.classe, idS As cls_S.classe, kmod_ As Single,
                   a1_ As Single, a2_ As Single,
                   Optional infissioneBarraIncollataPerpFibratura_ As Boolean = False,
                   Optional GM As Single = 1.5,
                   Optional idp As cls_pannello.tipo_pannello = cls_pannello.tipo_pannello.CompensatoTipo1,
                   Optional rkpann As Single = 0)
        ferramenta = ferramenta_
        infissioneBarraIncollataPerpFibratura = infissioneBarraIncollataPerpFibratura_

        ' The property objects must be filled before calcola_perno runs, because its formulas read
        ' densities, panel type and steel strength from them.
        Legno = New cls_GL
        Legno.parametri_classe(id)
        Acciaio_perni = New cls_S
        Acciaio_perni.parametri_classe(idS)
        Pannello = New cls_pannello(rkpann)
        Pannello.parametri_classe(idp)
        gammaMlegno = GM
        d = d_
        ' Single arguments such as lh_, tIN1_, tIN2_, nf_ and nc_ go into Integer or Short fields,
        ' so fractional values are rounded to the nearest integer, ties to even.
        lh = lh_
        collegati = collegati_
        tIN1 = tIN1_
        tIN2 = tIN2_
        t1 = tIN1
        t2 = tIN2
        nf = nf_
        nc = nc_
        df = df_
        dc = dc_
        a1 = a1_
        a2 = a2_
        ' Degree copies are kept because NumeroEfficace works in degrees and compares with 0 and
        ' 90, while torna_distanze and the Sin/Cos terms take radians.
        a1DEG = a1_ * 180 / Math.PI
        a2DEG = a2_ * 180 / Math.PI

        ' Assigns each member's material and density, 0 for steel, and which of t1 or t2 is the
        ' steel or panel thickness; the steel is member 2 in AcciaioLegno and LegnoAcciaioLegno
        ' and member 1 in AcciaioLegnoAcciaio.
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

        ' If calcola_perno rejects the length or layout, Calcola_resistenze is skipped, so Fvrk
        ' stays unallocated and the design fields keep their default of 0.
        If calcola_perno() = False Then Exit Sub
        Calcola_resistenze(kmod_)
    End Sub

    ''' <summary>
    ''' Checks the fastener length for the layout, then fills embedment strengths, yield moment,
    ''' effective numbers and minimum spacings for both members; it shows a message box and returns
    ''' False on the first failure.
    ''' </summary>
    Private Function calcola_perno() As Boolean
        Dim Delta As Single
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                ' A fastener shorter than t1 + t2 takes half the deficit off each member: t1 = t2
                ' = 60 and lh = 100 give Delta 20 and t1 = t2 = 50. Results go back into Integer
                ' fields, so a half millimetre rounds to even.
                If lh < (t1 + t2) Then
                    Delta = (t1 + t2) - lh
                    t1 = t1 - (Delta / 2)
                    t2 = t2 - (Delta / 2)
                End If
                If t1 <= 0 Or t2 <= 0 Then MsgBox("CONTROLLA LA LUNGHEZZA DEL CONNETTORE") : Return False


            Case tipoCollegati.LegnoLegnoLegno
                ' Only t1 is reduced, by half the deficit, because both outer members have
                ' thickness t1: t1 = 40, t2 = 80 and lh = 140 give Delta 20 and t1 = 30, so that 2
                ' * 30 + 80 = 140.
                If lh < (2 * t1 + t2) Then
                    Delta = (2 * t1 + t2) - lh
                    t1 = t1 - (Delta / 2)
                End If
                If t1 <= 0 Then MsgBox("CONTROLLA LA LUNGHEZZA DEL CONNETTORE") : Return False

            Case tipoCollegati.AcciaioLegno
                ' Steel-to-timber is accepted only when t2 exceeds 30; no length check is made for
                ' this layout.
                If t2 > 30 Then
                Else
                    MsgBox("PERNI NON AMMESSI") : Return False
                End If
            Case tipoCollegati.LegnoAcciaioLegno
                If lh < (2 * t1 + t2) Then
                    Delta = (2 * t1 + t2) - lh
                    t1 = t1 - (Delta / 2)
                End If
                If t1 <= 0 Then MsgBox("CONTROLLA LA LUNGHEZZA DEL CONNETTORE") : Return False

            Case tipoCollegati.AcciaioLegnoAcciaio
                ' These layouts end the calculation here with a message, before any strength is
                ' computed.
                MsgBox("PERNI NON AMMESSI") : Return False

            Case tipoCollegati.PannelloLegno
                MsgBox("PERNI NON AMMESSI") : Return False

            Case tipoCollegati.PannelloLegnoPannello
                MsgBox("PERNI NON AMMESSI") : Return False

            Case tipoCollegati.LegnoPannelloLegno
                If lh < (2 * t1 + t2) Then
                    Delta = (2 * t1 + t2) - lh
                    t1 = t1 - (Delta / 2)
                End If
                If t1 <= 0 Then MsgBox("CONTROLLA LA LUNGHEZZA DEL CONNETTORE") : Return False
        End Select
        'definisce i parametri comuni

        Faxrk = 0



        'definisce fh0k
        Select Case collegati
            Case tipoCollegati.LegnoPannelloLegno
                fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                Dim Kb As Single = 1.35 + 0.015 * d
                fh1k = fh0k / (Kb * Math.Sin(a1) ^ 2 + Math.Cos(a1) ^ 2)
                ' Member 2 is a panel, so fh2k comes from the panel type instead of the angle
                ' formula, and t2 here is the panel thickness; panel types not listed leave fh2k
                ' unchanged.
                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        fh2k = 0.11 * (1 - 0.01 * d) * Pannello.rk
                    Case cls_pannello.tipo_GenericoPannello.OSB, cls_pannello.tipo_GenericoPannello.particelle
                        fh2k = 50 * d ^ (-0.6) * t2 ^ (0.2)
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        MsgBox("Pannello non omologato per questi connettori") : Return False
                End Select
            Case Else
                ' Embedment strength along the grain, reduced by Kb at the load angle: d = 12 and
                ' Legno.rk = 380 give fh0k = 0.082 * 0.88 * 380 ≈ 27.4 and Kb = 1.53, so at 90
                ' degrees fh1k ≈ 17.9, while at 0 degrees fh1k equals fh0k.
                fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                Dim Kb As Single = 1.35 + 0.015 * d
                fh1k = fh0k / (Kb * Math.Sin(a1) ^ 2 + Math.Cos(a1) ^ 2)
                fh2k = fh0k / (Kb * Math.Sin(a2) ^ 2 + Math.Cos(a2) ^ 2)
        End Select

        ' Glued-in rods set perpendicular to the grain raise all three embedment strengths by 25
        ' percent, applied after the angle reduction.
        If ferramenta = tipoFerramenta.BarraIncollata And infissioneBarraIncollataPerpFibratura = True Then
            fh0k = fh0k * 1.25
            fh1k = fh1k * 1.25
            fh2k = fh2k * 1.25
        End If
        ' Kappa_88 decreases with diameter: d = 12 gives 1.8 / 12^0.4 ≈ 0.666, and with fuk = 360
        ' Myk ≈ 0.666 * 360 * 1728 / 6 ≈ 69,000.
        Dim Kappa_88 As Single = 1.8 / (d ^ 0.4)
        Myk = (Kappa_88 * Acciaio_perni.fuk * d ^ 3) / 6

        ' Set to 0 together with Faxrk, so the capped additions in Calcola_resistenze add nothing
        ' unless these fields are changed before it is called again.
        aliquota_contributo = 0

        Dim r As numeriEfficaci
        Dim r2 As numeriEfficaci
        'definisce nefe per lato 1
        r = NumeroEfficace(a1DEG)
        If r.ret = False Then Return False
        'definisce nefe per lato 2
        r2 = NumeroEfficace(a2DEG)
        If r2.ret = False Then Return False
        nef1 = r.nef
        nef2 = r2.nef
        ' The smaller effective number of the two members is the one used in the group reduction.
        nef = Math.Min(nef1, nef2)


        'carica distanze minime lato 1
        Dim r_ As distanze_minime
        ' torna_distanze takes the angle in radians; only the six directional spacings are copied
        ' for each member, while a3, a4 and responso are dropped.
        r_ = torna_distanze(a1)
        da1_1 = r_.a1
        da2_1 = r_.a2
        da3f_1 = r_.a3f
        da3c_1 = r_.a3c
        da4f_1 = r_.a4f
        da4c_1 = r_.a4c
        'carica distanze minime lato 2
        r_ = torna_distanze(a2)
        da1_2 = r_.a1
        da2_2 = r_.a2
        da3f_2 = r_.a3f
        da3c_2 = r_.a3c
        da4f_2 = r_.a4f
        da4c_2 = r_.a4c
        Return True
    End Function

    ''' <summary>
    ''' ang is in degrees. Along the grain nef = min(nf, nf^0.9 * (df / 13d)^0.25); at 90 degrees
    ''' every fastener counts; in between the shortfall nf - nef is added back in proportion to ang
    ''' / 90. With nf = 4, df = 60 and d = 12 the base is 3.482 * 0.7875 ≈ 2.742, and at 45 degrees
    ''' it is 2.742 + 1.258 * 0.5 ≈ 3.371.
    ''' </summary>
    Public Function NumeroEfficace(ang As Single) As numeriEfficaci
        Dim out As numeriEfficaci
        out.ret = True
        'definisce nef per la linea di fori commerciali teorici da cui si perviene a nefe per comodità visualizzazione
        If nf > 1 Then
            Select Case ang
                Case = 0
                    out.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ (0.25))
                Case = 90
                    out.nef = nf
                Case Else
                    out.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ (0.25))
                    Dim La = nf - out.nef
                    out.nef = out.nef + (La * ang / 90)
            End Select
        Else
            ' A single fastener in the row, or nf of zero or below, gives nef = 1 whatever the
            ' angle.
            out.nef = 1
        End If
        Return out

    End Function

    ''' <summary>
    ''' Restituisce le distanze minime critiche a partire dall'angolo di tiro
    ''' </summary>
    ''' <param name="ang"></param>
    ''' <returns></returns>
    Public Function torna_distanze(ang As Single) As distanze_minime
        ' Degrees are used only to select the quadrant, while the trigonometric terms keep ang in
        ' radians; an angle outside 0 to 360 is wrapped into range and responso is set False to
        ' flag it.
        Dim angDEG As Single = ang * 180 / Math.PI
        Dim r As distanze_minime
        r.responso = True
        If angDEG < 0 Or angDEG > 360 Then
            angDEG = normalizzaAngoloSenzaSegno(angDEG)
            r.responso = False
        End If
        ' Glued-in rods not set perpendicular to the grain use fixed multiples of d and return
        ' before the angle rules: d = 12 gives a1 = a2 = 60, a3c = a4c = 30 and a3, a3f, a4, a4f =
        ' 48.
        If ferramenta = cls_perni.tipoFerramenta.BarraIncollata And infissioneBarraIncollataPerpFibratura = False Then
            r.a1 = (5 * d)
            r.a2 = (5 * d)
            r.a3c = 2.5 * d
            r.a3f = (4 * d)
            r.a3 = (4 * d)
            r.a4c = 2.5 * d
            r.a4f = (4 * d)
            r.a4 = (4 * d)
            Return r
        End If
        '1
        r.a1 = (3 + 2 * Math.Abs(Math.Cos(ang))) * d
        '2
        r.a2 = (3 * d)
        '3f
        r.a3f = Math.Max(7 * d, 80)
        '3c
        Select Case angDEG
            ' Select Case ranges include both ends and the first match wins, so 150 takes the
            ' first branch and 210 the second. Angles from 0 to 90 and from 270 to 360 match no
            ' branch and leave a3c at 0. Here a3f = max(7d, 80), which is 84 for d = 12 and 80 for
            ' d = 10.
            Case 90 To 150   '  1)  In quadrante II versus 0-90°
                r.a3c = r.a3f * Math.Abs(Math.Sin(ang))
            Case 150 To 210  ' 2)  In quadrante III versus 0-90°
                r.a3c = Math.Max(3.5 * d, 40)
            Case 210 To 270  ' 3)  In quadrante IV versus 0-90°
                r.a3c = r.a3f * Math.Abs(Math.Sin(ang))
        End Select
        '4f
        r.a4f = Math.Max(3 * d, (2 + 2 * Math.Abs(Math.Sin(ang))) * d)
        '4c
        r.a4c = (3 * d)
        '3
        Select Case angDEG
            ' a3 follows the same quadrant rules as a3c but also covers 0 to 90 and 270 to 360
            ' with max(7d, 80); because angDEG has been wrapped into 0 to 360, the error branch
            ' runs only for a value that fails every range.
            Case 0 To 90, 270 To 360       '1) in quadrante I versus 0-90°
                r.a3 = (Math.Max(7 * d, 80))
            Case 90 To 150 '  2)  In quadrante II versus 0-90°
                r.a3 = r.a3f * Math.Abs(Math.Sin(ang))
            Case 150 To 210  ' 3)  In quadrante III versus 0-90°
                r.a3 = Math.Max(3.5 * d, 40)
            Case 210 To 270  ' 4)  In quadrante IV versus 0-90°
                r.a3 = r.a3f * Math.Abs(Math.Sin(ang))
            Case Else
                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                r.responso = False
        End Select
        '4
        Select Case angDEG
            ' a4 depends on which side the load points to: up to 180 degrees it grows with the
            ' absolute sine, so d = 12 at 90 degrees gives max(36, 48) = 48; above 180 it is 3d.
            ' Each value is rounded into an Integer field.
            Case 0 To 180
                r.a4 = Math.Max(3 * d, (2 + 2 * Math.Abs(Math.Sin(ang))) * d)
            Case 180 To 360
                r.a4 = (3 * d)
            Case Else
                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                r.responso = False
        End Select

        Return r
    End Function

    ''' <summary>
    ''' normalizzazione
    ''' </summary>
    ''' <param name="a"></param>
    ''' <returns></returns>
    Public Function normalizzaAngoloSenzaSegno(a As Single) As Single
        ' Wraps a degree angle into 0 to 360: 725 becomes 5 through the fractional part of 725 /
        ' 360; -400 becomes -40 and then 320; -30 only needs the final shift and becomes 330.
        ' Values already in range pass unchanged.
        Dim a0 As Single = a 'se 0<a360
        If a > 360 Then
            Dim parteIntera = Int(a / 360)
            Dim parteFrazionaria = (a / 360) - parteIntera
            a0 = parteFrazionaria * 360
        End If

        If a < -360 Then
            Dim parteIntera = Int(a / 360) + 1
            a0 = a - parteIntera * 360
        End If

        If a0 < 0 Then
            a0 = 360 + a0
        End If
        Return a0
    End Function


    ''' <summary>
    ''' Reads fh1k, fh2k, Myk, nef, t1 and t2 as left by calcola_perno, so it must follow a
    ''' successful calcola_perno. It can be called again, for example with another kmod_; ReDim
    ''' rebuilds Fvrk each time, so additions are not applied twice.
    ''' </summary>
    Public Sub Calcola_resistenze(kmod_ As Single)
        ' beta is 1 when both members have the same embedment strength; fh1k 17.9 with fh2k 27.4
        ' gives about 1.53.
        beta = fh2k / fh1k
        ' Multiplies the governing resistance; at 1 it leaves the values unchanged.
        Dim ks1 As Single = 1
        '1. Parete 1
        '2. Parete 2
        '3. nef
        '4. bloccoflessori
        '5. monitorare flessione
        '6. applicari contributo per chiodi
        ReDim Fvrk(6)
        'definisce Fvrk in base al tipo t1 t2 e tp
        Select Case collegati
            ' Single-shear layouts: slots 1 and 2 are embedment of member 1 or 2 alone, slot 3
            ' embedment of both, slots 4 and 5 a yield hinge with member 1 or 2 governing, and
            ' slot 6 two hinges. Math.Round rounds ties to even before the value goes into the
            ' Long field.
            Case tipoCollegati.LegnoLegno, tipoCollegati.PannelloLegno
                'legno-legno
                '1.
                Fvrk(1).f = Math.Round(fh1k * t1 * d)
                '2.
                Fvrk(2).f = Math.Round(fh2k * t2 * d)
                '3.
                Fvrk(3).f = Math.Round(fh1k * t1 * d / (1 + beta) * (Math.Sqrt(beta + 2 * beta ^ 2 * (1 + (t2 / t1) + (t2 / t1) ^ 2) + beta ^ 3 * (t2 / t1) ^ 2) - beta * (1 + t2 / t1)))
                '4.
                Fvrk(4).f = Math.Round(1.05 * fh1k * t1 * d / (2 + beta) * (Math.Sqrt((2 * beta * (1 + beta)) + (4 * beta * (2 + beta) * Myk / (fh1k * d * t1 ^ 2))) - beta))
                '5.
                Fvrk(5).f = Math.Round(1.05 * fh1k * t2 * d / (1 + 2 * beta) * (Math.Sqrt(2 * beta ^ 2 * (1 + beta) + (4 * beta * (1 + 2 * beta) * Myk / (fh1k * d * t2 ^ 2))) - beta))
                '6.
                Fvrk(6).f = Math.Round(1.15 * Math.Sqrt(2 * beta / (1 + beta)) * Math.Sqrt(2 * Myk * fh1k * d))
                ' For modes that involve both members, the thinner member is recorded as
                ' governing, member 1 on equal thicknesses.
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(4).elemento = 1
                Fvrk(5).elemento = 2
                Fvrk(6).elemento = tornaNumeroMinSp(t1, t2)
                nTagli = 1

            ' Double-shear layouts are evaluated per shear plane: the middle member gives half its
            ' embedment capacity, 0.5 * fh2k * t2 * d, and nTagli = 2 later doubles the design
            ' value. Slots 5 and 6 are 0, so MinOverZero skips them.
            Case tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                Fvrk(1).f = Math.Round(fh1k * t1 * d)
                Fvrk(2).f = Math.Round(0.5 * fh2k * t2 * d)
                Fvrk(3).f = Math.Round(1.05 * fh1k * t1 * d / (2 + beta) * (Math.Sqrt(2 * beta * (1 + beta) + 4 * beta * (2 + beta) * Myk / (fh1k * d * t1 ^ 2)) - beta))
                Fvrk(4).f = Math.Round(1.15 * Math.Sqrt(2 * beta / (1 + beta)) * Math.Sqrt(2 * Myk * fh1k * d))
                Fvrk(5).f = 0
                Fvrk(6).f = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2

                'acciaio-legno e legno-acciaio
            Case tipoCollegati.AcciaioLegno
                nTagli = 1
                ' A plate thinner than half the diameter uses the two thin-plate modes, otherwise
                ' the three thick-plate modes apply; with d = 12 a plate under 6 counts as thin.
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).f = Math.Round(0.4 * fh1k * t1 * d)
                    Fvrk(2).f = Math.Round(1.15 * Math.Sqrt(2 * Myk * fh1k * d))
                    Fvrk(3).f = 0
                    Fvrk(4).f = 0
                    Fvrk(5).f = 0
                    Fvrk(6).f = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).f = Math.Round(fh1k * t1 * d)
                    Fvrk(2).f = Math.Round(fh1k * t1 * d * (Math.Sqrt(2 + (4 * Myk / (fh1k * d * t1 ^ 2))) - 1))
                    Fvrk(3).f = Math.Round(2.3 * Math.Sqrt(Myk * fh1k * d))
                    Fvrk(4).f = 0
                    Fvrk(5).f = 0
                    Fvrk(6).f = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 1
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If

            ' The outer timber members use the thick-plate formulas without checking the plate
            ' thickness, over two shear planes.
            Case tipoCollegati.LegnoAcciaioLegno
                Fvrk(1).f = Math.Round(fh1k * t1 * d)
                Fvrk(2).f = Math.Round(fh1k * t1 * d * (Math.Sqrt(2 + (4 * Myk / (fh1k * d * t1 ^ 2))) - 1))
                Fvrk(3).f = Math.Round(2.3 * Math.Sqrt(Myk * fh1k * d))
                Fvrk(4).f = 0
                Fvrk(5).f = 0
                Fvrk(6).f = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 1
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = 0
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2

            ' With steel on both sides the timber is member 2, so fh2k and t2 are used and every
            ' mode is assigned to member 2.
            Case tipoCollegati.AcciaioLegnoAcciaio
                nTagli = 1
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).f = Math.Round(0.5 * fh2k * t2 * d)
                    Fvrk(2).f = Math.Round(1.15 * Math.Sqrt(2 * Myk * fh2k * d))
                    Fvrk(3).f = 0
                    Fvrk(4).f = 0
                    Fvrk(5).f = 0
                    Fvrk(6).f = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).f = Math.Round(0.5 * fh2k * t2 * d)
                    Fvrk(2).f = Math.Round(2.3 * Math.Sqrt(Myk * fh2k * d))
                    Fvrk(3).f = 0
                    Fvrk(4).f = 0
                    Fvrk(5).f = 0
                    Fvrk(6).f = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If
        End Select


        Dim elementoMin As Short
        Dim ang As Single
        Dim cosRidotto As Single
        Dim riduzioneGruppo As Single
        Dim FvrkMinimo As Long
        ' The member that governs the smallest positive resistance decides which load angle drives
        ' the group reduction.
        elementoMin = MinOverZero(Fvrk).elemento
        'definisce angolo
        Select Case elementoMin
            Case 1
                ang = a1
            Case 2
                ang = a2
            Case tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello
        End Select
        ' riduzioneGruppo = cos² * nef/nf + sin². Along the grain (ang = 0) the reduction is
        ' nef/nf, for example 2.742/4 = 0.686. Across the grain (ang = π/2) it is 1. If elementoMin
        ' is 0, ang stays 0 and the full nef/nf reduction applies.
        cosRidotto = Math.Cos(ang) * nef / (nf)
        Dim seno As Single = Math.Sin(ang)
        riduzioneGruppo = cosRidotto * Math.Cos(ang) + seno * Math.Sin(ang)
        FvrkMinimo = MinOverZero(Fvrk).f
        FvrkMinimo = FvrkMinimo * ks1
        ' contributo_trazione caps each addition, so a mode gains min(f * aliquota_contributo,
        ' Faxrk / 4).
        contributo_trazione = Faxrk / 4
        Dim parziale As Long
        If (FvrkMinimo * aliquota_contributo) > contributo_trazione Then
            parziale = contributo_trazione
        Else
            parziale = (FvrkMinimo * aliquota_contributo)
        End If

        Select Case collegati
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                ' Timber and panel layouts add the capped amount to modes 3 to 6 while modes 1 and
                ' 2 stay pure embedment; with Faxrk = 100 and aliquota 0.25, a mode of 5000 gains
                ' 25 rather than 1250.
                If Fvrk(3).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(3).f += contributo_trazione
                Else
                    Fvrk(3).f += Fvrk(3).f * aliquota_contributo

                End If
                If Fvrk(4).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(4).f += contributo_trazione
                Else
                    Fvrk(4).f += Fvrk(4).f * aliquota_contributo

                End If
                If Fvrk(5).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(5).f += contributo_trazione
                Else
                    Fvrk(5).f += Fvrk(5).f * aliquota_contributo

                End If
                If Fvrk(6).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(6).f += contributo_trazione
                Else
                    Fvrk(6).f += Fvrk(6).f * aliquota_contributo
                End If
            ' Steel layouts add to modes 2 to 6. A mode at 0 gains 0 as long as
            ' contributo_trazione is not negative, so the modes that do not apply stay excluded
            ' from the minimum.
            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                'maxTrazione
                If Fvrk(2).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(2).f += contributo_trazione
                Else
                    Fvrk(2).f += Fvrk(2).f * aliquota_contributo

                End If
                If Fvrk(3).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(3).f += contributo_trazione
                Else
                    Fvrk(3).f += Fvrk(3).f * aliquota_contributo

                End If
                If Fvrk(4).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(4).f += contributo_trazione
                Else
                    Fvrk(4).f += Fvrk(4).f * aliquota_contributo

                End If
                If Fvrk(5).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(5).f += contributo_trazione
                Else
                    Fvrk(5).f += Fvrk(5).f * aliquota_contributo

                End If
                If Fvrk(6).f * aliquota_contributo > contributo_trazione Then
                    Fvrk(6).f += contributo_trazione
                Else
                    Fvrk(6).f += Fvrk(6).f * aliquota_contributo

                End If
        End Select

        FvarkMin = MinOverZero(Fvrk).f
        FvarkMin = FvarkMin * ks1
        ' Fvrd = round(FvarkMin * kmod / gammaM) for one shear plane: FvarkMin 4445 with kmod 0.9
        ' and gammaM 1.5 gives 2667, and two shear planes give FconnRd = 5334.
        Fvrd = Math.Round(FvarkMin * kmod_ / gammaMlegno)
        FconnRd = Fvrd * nTagli
        ' Example: riduzioneGruppo 0.686 turns 5334 into 3659. Example: 3659 * nc 2 * nf 4 gives
        ' Fvrdtot = 29272.
        FvrdtotConn = FconnRd * riduzioneGruppo
        Fvrdtot = FvrdtotConn * nc * nf
        ' fase_debug is still False while the constructor runs, so this output appears only when
        ' Calcola_resistenze is called again after the flag has been set.
        If Me.fase_debug = True Then
            ' mette dati in debug
            System.Diagnostics.Debug.WriteLine("")
            System.Diagnostics.Debug.WriteLine("")
            System.Diagnostics.Debug.WriteLine("a1 = " & a1.ToString)
            System.Diagnostics.Debug.WriteLine("a2 = " & a2.ToString)
            System.Diagnostics.Debug.WriteLine("fuk chiodi = " & Acciaio_perni.fuk.ToString)
            System.Diagnostics.Debug.WriteLine("aliquota contributo = " & aliquota_contributo.ToString)
            System.Diagnostics.Debug.WriteLine("beta = " & beta.ToString)
            System.Diagnostics.Debug.WriteLine("collegati = " & collegati.ToString)
            System.Diagnostics.Debug.WriteLine("contributo_trazione = " & contributo_trazione.ToString)
            System.Diagnostics.Debug.WriteLine("d = " & d.ToString)
            System.Diagnostics.Debug.WriteLine("dc = " & dc.ToString)
            System.Diagnostics.Debug.WriteLine("df = " & df.ToString)
            System.Diagnostics.Debug.WriteLine("Faxak = " & Faxak.ToString)
            System.Diagnostics.Debug.WriteLine("Faxk = " & Faxk.ToString)
            System.Diagnostics.Debug.WriteLine("Faxrk = " & Faxrk.ToString)
            System.Diagnostics.Debug.WriteLine("FconnRd = " & FconnRd.ToString)
            System.Diagnostics.Debug.WriteLine("ferramenta = " & ferramenta.ToString)
            System.Diagnostics.Debug.WriteLine("fh0k = " & fh0k.ToString)
            System.Diagnostics.Debug.WriteLine("fh1k = " & fh1k.ToString)
            System.Diagnostics.Debug.WriteLine("fh2k = " & fh2k.ToString)
            System.Diagnostics.Debug.WriteLine("Fheadk = " & Fheadk.ToString)
            System.Diagnostics.Debug.WriteLine("FvarkMin = " & FvarkMin.ToString)
            System.Diagnostics.Debug.WriteLine("fvrd = " & Fvrd.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrdtot = " & Fvrdtot.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrk 1 = " & Fvrk(1).f.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrk 2 = " & Fvrk(2).f.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrk 3 = " & Fvrk(3).f.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrk 4 = " & Fvrk(4).f.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrk 5 = " & Fvrk(5).f.ToString)
            System.Diagnostics.Debug.WriteLine("Fvrk 6 = " & Fvrk(6).f.ToString)
            System.Diagnostics.Debug.WriteLine("classe legno = " & Legno.materiale)
            System.Diagnostics.Debug.WriteLine("lh = " & lh.ToString)
            System.Diagnostics.Debug.WriteLine("Myk = " & Myk.ToString)
            System.Diagnostics.Debug.WriteLine("nc = " & nc.ToString)
            System.Diagnostics.Debug.WriteLine("nef = " & nef.ToString)
            System.Diagnostics.Debug.WriteLine("nTagli = " & nTagli.ToString)
            System.Diagnostics.Debug.WriteLine("spessore_acciaio = " & spessore_acciaio.ToString)
            System.Diagnostics.Debug.WriteLine("t1 = " & t1.ToString)
            System.Diagnostics.Debug.WriteLine("t2 = " & t2.ToString)
            System.Diagnostics.Debug.WriteLine("tef = " & tef.ToString)
            System.Diagnostics.Debug.WriteLine("tIN1 = " & tIN1.ToString)
            System.Diagnostics.Debug.WriteLine("tIN2 = " & tIN2.ToString)
            System.Diagnostics.Debug.WriteLine("Wplb = " & Wplb.ToString)

        End If
    End Sub

    ''' <summary>
    ''' ritorna indice minimo
    ''' </summary>
    ''' <param name="d"></param>
    ''' <returns></returns>
    Public Function MinOverZero(d() As resistenza) As resistenza
        ' Starts from d(1) without checking that it is positive and ignores index 0; later entries
        ' replace it only if they are smaller and positive. Values 9000, 7000, 5334, 6000, 0, 0
        ' return 5334 with its elemento, and a d(1).f of 0 is returned as it is.
        Dim min = d(1)
        For t As Integer = 2 To UBound(d)
            If min.f > d(t).f And d(t).f > 0 Then
                min.f = d(t).f
                min.elemento = d(t).elemento
            End If
        Next
        Return min
    End Function

    ''' <summary>
    ''' Returns b on a tie; NumeroEfficace uses it to cap nef at nf.
    ''' </summary>
    Public Function min_(a As Single, b As Single) As Single
        If a < b Then Return a Else Return b
    End Function

    Public Function max_(a As Single, b As Single) As Single
        If a > b Then Return a Else Return b
    End Function


    ''' <summary>
    ''' The parameters are untyped, so the comparison is late bound. The result is the member with
    ''' the smaller thickness, and 1 on equal thicknesses.
    ''' </summary>
    Public Function tornaNumeroMinSp(a, b) As Short
        If a < b Then
            Return 1
        ElseIf b < a Then
            Return 2
        Else
            Return 1
        End If
    End Function
End Class
