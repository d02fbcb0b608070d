' Checks a nailed joint between timber, steel or panel members and computes its characteristic and
' design strength, all from inside the constructor. New copies the inputs and builds Legno,
' Acciaio_chiodi and Pannello from the given class codes. It then maps collegati to the material,
' rk value and steel or panel thickness of each member, and calls calcola_chiodo; only if that
' returns True does it call Calcola_resistenze with kmod_. calcola_chiodo runs the geometric
' checks, stops with a modal message and False at the first refusal, and otherwise fills the
' shared fields (tef, Faxrk, fh1k, fh2k, Myk, Kser, nef, spacings) that Calcola_resistenze reads.
' Calcola_resistenze fills Fvrk, adds a capped rope contribution, takes the smallest nonzero value
' and scales it by kmod_, gammaMlegno, shear planes, group reduction and nc·nf.
Imports System.Math

''' <summary>
''' Inputs, intermediate values and results are all public fields. Every result is computed once
''' during New, so changing a field afterwards updates nothing unless Calcola_resistenze is called
''' again.
''' </summary>
Public Class cls_chiodi
    ''' <summary>
    ''' Read only at the end of Calcola_resistenze. Since that method first runs inside New, before
    ''' a caller can set this field, the debug block sees its default False during construction.
    ''' </summary>
    Public fase_debug As Boolean = False

    ''' <summary>
    ''' ChiodoLiscio is the constructor default. With a type that has no withdrawal formula,
    ''' contributo_trazione is 0, so the rope step in Calcola_resistenze adds nothing.
    ''' </summary>
    <Serializable()> Public Enum tipoFerramenta
        ChiodoLiscio
        ChiodoAderenzaMigliorata
        PernoAcciaio
        Bullone
        vite
        Cambretta
        BulloneCalibrato
        BarraIncollata
    End Enum
    ''' <summary>
    ''' Values start at 1. New stores them in Materiale_t1 and Materiale_t2, and torna_distanze uses
    ''' acciaio and pannello to scale the spacings.
    ''' </summary>
    <Serializable()> Public Enum materiali
        legno = 1
        acciaio = 2
        pannello = 3
    End Enum
    ''' <summary>
    ''' In New each value decides which of t1 and t2 is steel, panel or timber; for example
    ''' AcciaioLegno makes t1 the timber and t2 the steel plate. A value outside the eight members
    ''' matches no Case and reaches Stop in calcola_chiodo.
    ''' </summary>
    <Serializable()> Public Enum tipoCollegati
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
    ''' One slot of Fvrk. c is an Int64, so each Single formula result is rounded when stored.
    ''' elemento names the member credited with the value: 1, 2, or 0 for an unused slot.
    ''' </summary>
    <Serializable()> Public Structure resistenza
        Dim c As Int64
        Dim elemento As Short
    End Structure
    ''' <summary>
    ''' Returned by NumeroEfficace. ret is False when df was refused, and calcola_chiodo then
    ''' returns False at once.
    ''' </summary>
    <Serializable()> Public Structure numeriEfficaci
        Dim nef As Single
        Dim ret As Boolean
    End Structure

    ''' <summary>
    ''' Result of torna_distanze for one member and angle. responso is False for an angle outside 0
    ''' to 360 degrees. The fields are Integer, so every product with d is rounded when stored.
    ''' </summary>
    Public Structure distanze_minime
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

    ''' <summary>
    ''' Set from GM, whose default is 1.5, and used as the divisor in the design values. Example:
    ''' 900 · 0.8 / 1.5 = 480.
    ''' </summary>
    Public gammaMlegno As Single
    Public calcoloOk As Boolean
    Public collegati As tipoCollegati
    ''' <summary>
    ''' Thicknesses as passed to New. t1 and t2 start as copies of these, but calcola_chiodo
    ''' overwrites one of them with tef, so only these keep the original values.
    ''' </summary>
    Private tIN1 As Integer
    Private tIN2 As Integer
    ''' <summary>
    ''' Set once in New. flagPreforo steers the drilling gate, the minimum penetration (6d against
    ''' 8d), the embedment formula, aliquota_contributo, Kser, the accepted df range and the spacing
    ''' coefficients.
    ''' </summary>
    Public flagPreforo As Boolean
    ''' <summary>
    ''' When True, NumeroEfficace returns nf unchanged, so riduzioneGruppo works out to 1.
    ''' </summary>
    Public flagSfalsatura As Boolean
    ''' <summary>
    ''' When True, estrazione becomes Faxrk directly and no withdrawal formula runs.
    ''' </summary>
    Public flagEstrazione As Boolean
    Public estrazione As Single
    Public Legno As cls_GL
    Public Acciaio_chiodi As cls_S
    Public d As Single
    Public lh As Integer
    Public dh As Integer
    Public ferramenta As tipoFerramenta
    ''' <summary>
    ''' Angles in radians, used with Sin and Cos. a1DEG and a2DEG are the degree copies passed to
    ''' NumeroEfficace.
    ''' </summary>
    Public a1 As Single
    Public a1DEG As Single
    Public a2 As Single
    Public a2DEG As Single
    ''' <summary>
    ''' nf and nc multiply the single-connector results into Fvrdtot and Fatot. df is compared with
    ''' multiples of d in NumeroEfficace.
    ''' </summary>
    Public nf As Short
    Public df As Single
    Public nc As Short
    Public dc As Single
    Public Pannello As cls_pannello
    Public beta As Single
    Public t1 As Integer
    Public t2 As Integer
    Public spessore_acciaio As Integer
    Public spessore_pannello As Integer
    ''' <summary>
    ''' Point-side penetration: lh minus the members the shank crosses first, capped at the
    ''' point-side thickness. It is then written back into t1 or t2.
    ''' </summary>
    Public tef As Single
    Public Materiale_t1 As materiali
    Public Materiale_t2 As materiali
    Public MassaVolumetrica_t1 As Single
    Public MassaVolumetrica_t2 As Single
    Public Faxrk As Single
    Public Faxk As Single
    Public Fheadk As Single
    Public Faxak As Single
    Public Fatot As Single
    Public Fadtot As Single
    Public fh1k As Single
    Public fh2k As Single
    Public fh0k As Single
    Public Myk As Single
    Public Wplb As Single
    ''' <summary>
    ''' Sized 0 to 6 by ReDim in Calcola_resistenze, and stays Nothing until that runs. Slot 0 is
    ''' never filled, and MinOverZero never reads it.
    ''' </summary>
    Public Fvrk() As resistenza
    Public FvarkMin As Single
    Public Fvrd As Int64
    Public FconnRd As Int64
    Public FvrdtotConn As Int64
    Public Fvrdtot As Int64
    ''' <summary>
    ''' Computed in calcola_chiodo from rk, d and flagPreforo, and doubled for the configurations
    ''' with steel.
    ''' </summary>
    Public Kser As Single
    Public nef1 As Single
    Public nef2 As Single
    Public nef As Single
    Public nefe As Single
    ''' <summary>
    ''' Shear planes multiplied into FconnRd. Set per collegati in Calcola_resistenze.
    ''' </summary>
    Public nTagli As Integer
    ''' <summary>
    ''' Suffix _1 holds the spacings for a1 and Materiale_t1, suffix _2 those for a2 and
    ''' Materiale_t2. Both sets are copied from torna_distanze at the end of calcola_chiodo.
    ''' </summary>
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
    Public da5_90 As Integer
    Public da6_90 As Integer
    Public da5_0 As Integer
    Public da6_0 As Integer
    ''' <summary>
    ''' contributo_trazione is Faxrk / 4. It and aliquota_contributo times the resistance are the
    ''' two caps on what the rope step may add to each Fvrk slot.
    ''' </summary>
    Public contributo_trazione As Single
    Public aliquota_contributo As Single

    ''' <summary>
    ''' Parameters arrive as Single and are narrowed into Integer or Short fields (lh, dh, t1, t2,
    ''' nf, nc), so fractional values are rounded. The material objects must exist before the Select
    ''' that reads Legno.rk and Pannello.rk. That Select must run before calcola_chiodo, which reads
    ''' spessore_acciaio and spessore_pannello.
    ''' </summary>
    Public Sub New(ByVal d_ As Single, lh_ As Single, dh_ As Single, ByVal collegati_ As tipoCollegati, tIN1_ As Single, tIN2_ As Single, ByVal nf_ As Single, nc_ As Single, df_ As Single, dc_ As Single, ByVal id As cls_GL.classe, ByVal idS As cls_S.classe, ByVal idp As cls_pannello.tipo_pannello, ByVal rkpann As Single, flagPreforo_ As Boolean, flagSfalsatura_ As Boolean, flagEstrazione_ As Boolean, estrazione_ As Single, kmod_ As Single, a1_ As Single, a2_ As Single, Optional GM As Single = 1.5, Optional ferramenta_ As tipoFerramenta = tipoFerramenta.ChiodoLiscio)
        Legno = New cls_GL
        Legno.parametri_classe(id)
        Acciaio_chiodi = New cls_S
        Acciaio_chiodi.parametri_classe(idS)
        Pannello = New cls_pannello(rkpann)
        Pannello.parametri_classe(idp)
        gammaMlegno = GM
        d = d_
        lh = lh_
        dh = dh_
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
        ' Example: a1_ = PI/2 gives a1DEG = 90. a1 and a2 stay in radians; only NumeroEfficace
        ' receives degrees.
        a1DEG = a1_ * 180 / PI
        a2DEG = a2_ * 180 / PI
        ferramenta = ferramenta_
        flagPreforo = flagPreforo_
        flagSfalsatura = flagSfalsatura_
        flagEstrazione = flagEstrazione_
        estrazione = estrazione_
        ' Sets, per configuration, the material at t1 and t2, their rk values (0 for steel) and
        ' which thickness is the plate or panel. LegnoLegno and LegnoLegnoLegno share one mapping,
        ' as do PannelloLegno and PannelloLegnoPannello.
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
                ' Steel is t2 here, so calcola_chiodo subtracts t2 from lh for tef and replaces
                ' the timber thickness t1.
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
                ' Here t1 is the steel and t2 the timber, so the steel formulas in
                ' Calcola_resistenze use fh2k and t2.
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
        ' On a refusal the constructor returns early. Calcola_resistenze is skipped, Fvrk stays
        ' Nothing, and Fvrd, Fvrdtot, Fadtot and the other results keep 0. Fields calcola_chiodo
        ' wrote before the refusal keep those values.
        If calcola_chiodo() = False Then
            Return
        End If

        Calcola_resistenze(kmod_)

    End Sub

    ''' <summary>
    ''' Runs in a fixed order: drilling gate, tef, minimum penetration, withdrawal Faxrk, embedment
    ''' fh1k and fh2k, Myk, aliquota_contributo, Kser, effective number, spacings. Each refusal
    ''' shows a modal message and returns False, leaving later fields untouched. It overwrites t1 or
    ''' t2 with tef, so a second call on the same object would start from the shortened thickness.
    ''' </summary>
    Private Function calcola_chiodo() As Boolean

        '-----------------------------------------------------------------------------------
        '---------------------------------- CONTROLLI INIZIALI   - ----------------------------
        '-----------------------------------------------------------------------------------
        If flagPreforo = False Then
            ' Without pre-drilling, a Legno.rk above 500, a d above 6 or a thin timber member is
            ' refused outright; setting flagPreforo is the only way past.
            If Legno.rk > 500 Then
                MsgBox("PREFORATURA OBBLIGATORIA PER MASSA VOLUMETRICA>500 Kg/mc")
                Return False
            End If
            If d > 6 Then
                MsgBox("PREFORATURA OBBLIGATORIA PER DIAMETRO>6 mm")
                Return False
            End If
            Select Case collegati
                Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno
                    ' The required thickness is the larger of 7d and (13d − 30) · Legno.rk / 400.
                    ' Example: d = 4 and Legno.rk = 450 give max(28, 24.75) = 28, so a 25 mm
                    ' member is refused. Both members are tested here; the panel and steel cases
                    ' below test only the timber side.
                    If t1 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Or t2 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format$(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False
                    End If
                Case tipoCollegati.PannelloLegno
                    If t2 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format$(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False
                    End If
                Case tipoCollegati.LegnoPannelloLegno
                    If t1 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format$(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False
                    End If
                Case tipoCollegati.AcciaioLegno
                    If t1 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format$(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False
                    End If
            End Select
        End If
        ' nota collects the warning for a nail longer than the available penetration. That case is
        ' not a refusal: the computation goes on with tef capped.
        Dim nota As String = ""
        Dim spTesta, spPunta As Int16
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                '   PER IL LEGNO LO SPESSORE DA CONTROLLARE è LA PROFONDITA DI MENO RISPETTO ALL'ASSE
                spTesta = t1
                ' spPunta keeps the point-side member thickness from before it is overwritten, so
                ' the penetration check can tell a too-thin member from a too-short nail.
                spPunta = t2
                ' Example: lh = 60, t1 = 25, t2 = 40 gives tef = 35, and t2 becomes 35. With lh =
                ' 70, tef = 45 is capped to 40 and nota is set. From here on t2 holds the
                ' penetration, not the thickness.
                tef = (lh - t1)
                If tef > t2 Then
                    tef = t2
                    nota = "il collegamento esce dalla parte opposta"
                End If
                t2 = tef
            Case tipoCollegati.LegnoLegnoLegno
                ' The shank crosses t1 and t2 before entering a far member that the code takes as
                ' thick as t1. Example: lh = 90, t1 = 30, t2 = 40 gives tef = 20, and t1 becomes
                ' 20.
                spTesta = t1 + t2
                spPunta = t1
                tef = (lh - t1 - t2)
                If tef > t1 Then
                    tef = t1
                    nota = "il collegamento esce dalla parte opposta"
                End If
                t1 = tef
            Case tipoCollegati.AcciaioLegno
                spTesta = t2
                spPunta = t1
                ' spessore_acciaio equals t2 from New, so this is lh − t2; the timber thickness t1
                ' is then replaced by tef.
                tef = (lh - spessore_acciaio)
                If tef > t1 Then
                    tef = t1
                    nota = "il collegamento esce dalla parte opposta"
                End If
                t1 = tef
            Case tipoCollegati.LegnoAcciaioLegno
                ' These three configurations are refused for every ferramenta value, before any
                ' strength is computed.
                MsgBox("CHIODI NON AMMESSI")
                Return False
            Case tipoCollegati.AcciaioLegnoAcciaio
                MsgBox("CHIODI NON AMMESSI")
                Return False
            Case tipoCollegati.PannelloLegno
                spTesta = t1
                spPunta = t2
                ' spessore_pannello equals t1 here, so the panel thickness is subtracted and the
                ' timber t2 is replaced by tef.
                tef = (lh - spessore_pannello)
                If tef > t2 Then
                    tef = t2
                    nota = "il collegamento esce dalla parte opposta"
                End If
                t2 = tef

            Case tipoCollegati.LegnoPannelloLegno
                spTesta = t1 + t2
                spPunta = t1
                ' The shank crosses the timber t1 and the panel t2 before entering a far member
                ' taken as thick as t1.
                tef = (lh - t1 - spessore_pannello)
                If tef > t1 Then
                    tef = t1
                    nota = "il collegamento esce dalla parte opposta"
                End If
                t1 = tef
            Case tipoCollegati.PannelloLegnoPannello
                MsgBox("CHIODI NON AMMESSI")
                Return False
            ' Reached only for a collegati value outside the eight enum members; Stop breaks into
            ' the debugger.
            Case Else
                Stop
        End Select
        If nota <> "" Then
            MessageBox.Show(nota, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If


        If flagPreforo Then
            ' tef / 6 < d means tef < 6d with pre-drilling; the other branch tests tef < 8d. Both
            ' outcomes refuse. Example without pre-drilling: d = 4, tef = 30 < 32, and with
            ' spPunta = 40 ≥ 32 the message asks for a longer nail.
            If tef / 6 < d Then
                If spPunta < 6 * d Then
                    MsgBox("Spessore lato punta minore della lunghezza minima di penetrazione ( " & Format$(6 * d, "00") & "mm (6d))")
                    Return False
                Else
                    MsgBox("LUNGHEZZA MINIMA PENETRAZIONE, " & Format$(6 * d, "00") & "mm (6d)" & vbCrLf & "CONTROLLA LA LUNGHEZZA DEL CONNETTORE")
                    Return False
                End If
            End If
        Else
            If tef / 8 < d Then
                If spPunta < 8 * d Then
                    MsgBox("Spessore lato punta minore della lunghezza minima di penetrazione ( " & Format$(8 * d, "00") & "mm (8d))")
                    Return False
                Else
                    MsgBox("LUNGHEZZA MINIMA PENETRAZIONE" & Format$(8 * d, "00") & "mm (8d)" & vbCrLf & "CONTROLLA LA LUNGHEZZA DEL CONNETTORE")
                    Return False
                End If
            End If
        End If
        '-----------------------------------------------------------------------------------
        '-------------------------------- FINE  CONTROLLI INIZIALI  °- ----------------------
        '-----------------------------------------------------------------------------------
        Dim fattorePenetrazione, Fhead As Single
        Dim ne1, ne2 As numeriEfficaci

        'CALCOLO DELLA RESISTENZA A ESTRAZIONE
        If flagEstrazione = True Then
            ' The supplied value is used as-is for both the rope contribution and Fatot.
            Faxrk = estrazione
        Else
            ' For any type other than the two nail types Faxrk stays 0 unless flagEstrazione
            ' supplies it.
            Select Case ferramenta
                Case tipoFerramenta.ChiodoAderenzaMigliorata
                    ' Faxk grows with the square of Legno.rk. Example: Legno.rk = 380 gives
                    ' 0.00002 · 144400 = 2.888.
                    Faxk = 0.00002 * Legno.rk ^ 2
                    ' Between 6d and 8d of penetration the withdrawal strength is scaled linearly:
                    ' fattorePenetrazione is 0 at tef=6d and 1 at tef=8d. Example: d=4, tef=28
                    ' gives 28/8-3 = 0.5.
                    If tef < d * 8 Then
                        fattorePenetrazione = tef / (2 * d) - 3
                    Else
                        fattorePenetrazione = 1
                    End If
                    ' Example: d = 4 and tef = 40 (at least 8d, so the factor is 1) give 2.888 · 4
                    ' · 40 ≈ 462. The penetration check already guaranteed tef ≥ 6d, so the factor
                    ' here is never negative.
                    Faxak = Faxk * d * tef * fattorePenetrazione
                    Select Case collegati
                        ' With a steel plate only the shank value counts. Otherwise head
                        ' pull-through Fhead = Fheadk · dh² caps it, with Fheadk from Pannello.rk
                        ' when the panel holds the head and from Legno.rk in every other case.
                        Case tipoCollegati.AcciaioLegno
                            Faxrk = Faxak
                        Case tipoCollegati.PannelloLegno
                            Fheadk = 0.00007 * Pannello.rk ^ 2
                            Fhead = Fheadk * dh ^ 2
                            Faxrk = min_(Faxak, Fhead)
                        Case Else
                            Fheadk = 0.00007 * Legno.rk ^ 2
                            Fhead = Fheadk * dh ^ 2
                            Faxrk = min_(Faxak, Fhead)
                    End Select
                Case tipoFerramenta.ChiodoLiscio
                    Faxk = 0.00002 * Legno.rk ^ 2
                    Dim Faxak2 As Single
                    ' For smooth nails the linear scaling runs from fattorePenetrazione=0 at tef=8d
                    ' to fattorePenetrazione=1 at tef=12d. Example: d=4, tef=40 gives 40/16-2 = 0.5.
                    If tef < d * 12 Then
                        fattorePenetrazione = tef / (4 * d) - 2
                    Else
                        fattorePenetrazione = 1
                    End If
                    Faxak = Faxk * d * tef * fattorePenetrazione
                    ' Uses the shank length outside the point-side member, lh − tef. Example: Faxk
                    ' = 2.888, d = 4, lh = 60, tef = 40 gives 2.888 · 4 · 20 ≈ 231.
                    Faxak2 = Faxk * d * (lh - tef)
                    Select Case collegati
                        Case tipoCollegati.AcciaioLegno
                            Faxrk = Faxak
                        Case tipoCollegati.PannelloLegno
                            Fheadk = 0.00007 * Pannello.rk ^ 2
                            Fhead = Fheadk * dh ^ 2
                            ' For smooth nails the head side resists with pull-through plus the
                            ' shank grip on that side. Example: Faxak = 231, Fhead = 150, Faxak2 =
                            ' 231 gives min(231, 381) = 231.
                            Faxrk = min_(Faxak, Fhead + Faxak2)
                        Case Else
                            Fheadk = 0.00007 * Legno.rk ^ 2
                            Fhead = Fheadk * dh ^ 2
                            Faxrk = min_(Faxak, Fhead + Faxak2)
                    End Select
            End Select

        End If

        ' --------------------------------------------------------------------------------------------------
        '    CALCOLO DELLE RESISTENZE LATERALI CARATTERISTICHE VEDI  DA 10.1 A 10.4 PER FUSTI LISCI
        Dim k2, k1 As Single

        ' Chooses embedment strengths member by member: panel members use the formula for
        ' Pannello.tipoGenerale, timber members the timber formula. fh0k is written only in the
        ' timber branches that need it.
        Select Case collegati
            Case tipoCollegati.PannelloLegno
                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        ' t1 is still the panel thickness here, because calcola_chiodo replaced t2
                        ' with tef. Compensato depends on Pannello.rk and d; OSB, particelle and
                        ' fibraGesso depend on d and t1, and fibraGesso also refuses d outside 2
                        ' to 3.
                        fh1k = 0.11 * Pannello.rk * d ^ -0.3
                    Case cls_pannello.tipo_GenericoPannello.OSB
                        fh1k = 65 * d ^ -0.7 * t1 ^ 0.1
                    Case cls_pannello.tipo_GenericoPannello.particelle
                        fh1k = 65 * d ^ -0.7 * t1 ^ 0.1
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        If d < 2 Or d > 3 Then
                            MsgBox("DIAMETRO CHIODI OMOLOGATI 2 mm< d <3 mm")
                            Return False
                        End If
                        fh1k = 7 * d ^ -0.7 * t1 ^ 0.9
                End Select

                ' Up to d = 8 the timber value ignores the angle. Above 8 it is divided by k ·
                ' sin² + cos². Example: d = 10 gives k = 1.5, so fh2k = fh0k / 1.5 at 90° and fh0k
                ' at 0°.
                If d <= 8 Then
                    If flagPreforo Then
                        fh2k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    Else
                        ' Example without pre-drilling: Legno.rk = 380 and d = 4 give 0.082 · 380
                        ' · 4^−0.3 ≈ 31.16 · 0.660 ≈ 20.6.
                        fh2k = 0.082 * Legno.rk * d ^ -0.3
                    End If
                Else
                    fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    k2 = 1.35 + 0.015 * d
                    fh2k = fh0k / (k2 * Sin(a2) ^ 2 + Cos(a2) ^ 2)
                End If
            Case tipoCollegati.LegnoPannelloLegno
                ' Here t1 already holds tef while t2 is still the panel thickness, which the OSB,
                ' particelle and fibraGesso formulas below read.
                If d <= 8 Then
                    If flagPreforo Then
                        fh1k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    Else
                        fh1k = 0.082 * Legno.rk * d ^ -0.3
                    End If
                Else
                    fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    k1 = 1.35 + 0.015 * d
                    fh1k = fh0k / (k1 * Sin(a1) ^ 2 + Cos(a1) ^ 2)
                End If

                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        fh2k = 0.11 * Pannello.rk * d ^ -0.3
                    Case cls_pannello.tipo_GenericoPannello.OSB
                        fh2k = 65 * d ^ -0.7 * t2 ^ 0.1
                    Case cls_pannello.tipo_GenericoPannello.particelle
                        fh2k = 65 * d ^ -0.7 * t2 ^ 0.1
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        If d < 2 Or d > 3 Then
                            MsgBox("DIAMETRO CHIODI OMOLOGATI 2 mm< d <3 mm")
                            Return False
                        End If
                        fh2k = 7 * d ^ -0.7 * t2 ^ 0.9
                End Select

            ' Reached by LegnoLegno, LegnoLegnoLegno and AcciaioLegno; the other configurations
            ' were refused earlier. With d ≤ 8 both members get the same value; above 8 each uses
            ' its own angle with the same k1.
            Case Else
                If d <= 8 Then
                    If flagPreforo Then
                        fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                        fh1k = fh0k
                        fh2k = fh0k
                    Else
                        fh0k = 0.082 * Legno.rk * d ^ -0.3
                        fh1k = fh0k
                        fh2k = fh0k
                    End If
                Else
                    fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                    k1 = 1.35 + 0.015 * d
                    fh1k = fh0k / (k1 * Sin(a1) ^ 2 + Cos(a1) ^ 2)
                    fh2k = fh0k / (k1 * Sin(a2) ^ 2 + Cos(a2) ^ 2)
                End If

        End Select

        '________________________________________________________
        '__________________________________________________________
        '   CALCOLO MOMENTO DI SNERVAMENTO
        Dim ks As Single
        ' Myk = ks · fuk · d³ / 6 with ks = 1.8 / d^0.4. Example: d = 4 gives ks ≈ 1.034 and Wplb
        ' ≈ 10.67, so Myk ≈ 11.0 · Acciaio_chiodi.fuk.
        ks = 1.8 / d ^ 0.4
        Wplb = d ^ 3 / 6
        Myk = ks * Acciaio_chiodi.fuk * Wplb
        '_________________________________________________________
        '----------------------------------------------
        '       CALCOLO DEI COEFFICIENTI MOLTIPLICATIVI
        '----------------------------------------------
        ' CALCOLO DEL COEFFICIENTE 1
        ' VERIFICARE SE HO PREFORATURA O NO IN QUANTO IL CONTRUBUTO DIMINUISCE
        If flagPreforo Then
            ' Caps the rope contribution in Calcola_resistenze at this fraction of each
            ' resistance: 0.5 with pre-drilling, 0.15 without.
            aliquota_contributo = 0.5
        Else
            aliquota_contributo = 0.15
        End If

        '--------------------------------
        'CALCOLO DEL RAGGIO CONDIZIONALE
        '--------------------------------
        ' LEGNO O LEGNO/PANNELLO O PANNELLO
        ' LEGNO
        Dim rk As Single
        ' For timber and steel configurations rk is Legno.rk. When a panel is involved it is the
        ' geometric mean with Pannello.rk; for example 600 and 380 give √228000 ≈ 477.
        Select Case collegati
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.LegnoAcciaioLegno, tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio
                rk = Legno.rk
            Case tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                rk = Sqrt(Pannello.rk * Legno.rk)
        End Select

        Dim ks_NumeroSezioni As Single
        Select Case collegati
            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                ks_NumeroSezioni = 2
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                ks_NumeroSezioni = 1
        End Select

        If flagPreforo Then
            ' Example without pre-drilling: rk = 380 and d = 4 give 380^1.5 ≈ 7408 and 4^0.8 ≈
            ' 3.03, so Kser ≈ 7408 · 3.03 / 23 ≈ 976. ks_NumeroSezioni = 2 doubles it for the
            ' steel configurations.
            Kser = rk ^ 1.5 * d / 23 * ks_NumeroSezioni
        Else
            Kser = rk ^ 1.5 * d ^ 0.8 / 23 * ks_NumeroSezioni
        End If

        ' CALCOLO DEI NUMERI EFFICACI SU DUE FILE
        ne1 = NumeroEfficace(a1DEG)
        ' A refused df stops the whole check with False before the spacings are computed.
        ' Otherwise the smaller of the two nef values is kept.
        If ne1.ret = False Then
            Return False
        End If
        ne2 = NumeroEfficace(a2DEG)
        If ne2.ret = False Then
            Return False
        End If
        nef1 = ne1.nef
        nef2 = ne2.nef
        ' Calcola il numero efficace globale
        nef = Math.Min(nef1, nef2)

        ' CALCOLO DELLE DISTANZE MINIME
        Dim dsm As distanze_minime
        ' Member 1 uses a1 and Materiale_t1, member 2 uses a2 and Materiale_t2. Only a1, a2, a3f,
        ' a3c, a4f and a4c are copied into the fields.
        dsm = torna_distanze(a1, Materiale_t1)
        da1_1 = dsm.a1
        da2_1 = dsm.a2
        da3f_1 = dsm.a3f
        da3c_1 = dsm.a3c
        da4f_1 = dsm.a4f
        da4c_1 = dsm.a4c

        dsm = torna_distanze(a2, Materiale_t2)
        da1_2 = dsm.a1
        da2_2 = dsm.a2
        da3f_2 = dsm.a3f
        da3c_2 = dsm.a3c
        da4f_2 = dsm.a4f
        da4c_2 = dsm.a4c

        Return True
    End Function

    ''' <summary>
    ''' Reads fh1k, fh2k, d, Myk, Faxrk, aliquota_contributo, nef, the angles, and t1 and t2 as
    ''' calcola_chiodo left them, so its results mean something only after that function returned
    ''' True. It fills Fvrk for collegati, finds the governing member for the group reduction, adds
    ''' the capped rope contribution, takes the smallest nonzero value, then scales it to design and
    ''' group totals.
    ''' </summary>
    Sub Calcola_resistenze(kmod_ As Single)

        ' CALCOLO DEL RAPPORTO DELLE RESISTENZE LATERALI
        beta = fh2k / fh1k
        '-------------------------------------------------------------------------
        '      CALCOLO DELLE RESISTENZE ORDINARIE - DA10.1 A 10.4 PER FUSTI LISCI
        '-------------------------------------------------------------------------
        Dim ks1 As Single
        ' Fixed at 1, so its two multiplications leave the minimum unchanged.
        ks1 = 1

        ' Slots 0 to 6. Slots that a configuration does not use are set to c = 0, so MinOverZero
        ' skips them.
        ReDim Fvrk(6)
        Select Case collegati
            ' Six formulas for single shear. Slots 1 and 2 each depend on one member's fh and
            ' thickness; the others combine beta, the t2/t1 ratio and Myk. Example: fh1k = 20.6,
            ' t1 = 25, d = 4 gives Fvrk(1) = 2060.
            Case tipoCollegati.LegnoLegno, tipoCollegati.PannelloLegno
                Fvrk(1).c = fh1k * t1 * d
                Fvrk(2).c = fh2k * t2 * d
                Fvrk(3).c = fh1k * t1 * d / (1 + beta) * (Sqrt(beta + 2 * beta ^ 2 * (1 + t2 / t1 + (t2 / t1) ^ 2) + beta ^ 3 * (t2 / t1) ^ 2) - beta * (1 + t2 / t1))
                Fvrk(4).c = 1.05 * fh1k * t1 * d / (2 + beta) * (Sqrt(2 * beta * (1 + beta) + 4 * beta * (2 + beta) * Myk / (fh1k * d * t1 ^ 2)) - beta)
                Fvrk(5).c = 1.05 * fh1k * t2 * d / (1 + 2 * beta) * (Sqrt(2 * beta ^ 2 * (1 + beta) + 4 * beta * (1 + 2 * beta) * Myk / (fh1k * d * t2 ^ 2)) - beta)
                Fvrk(6).c = 1.15 * Sqrt((2 * beta) / (1 + beta)) * Sqrt(2 * Myk * fh1k * d)
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                ' tornaNumeroMinSp credits the combined formulas to the thinner member, or to 1 on
                ' a tie. For LegnoLegno and PannelloLegno, t2 here is already tef.
                Fvrk(3).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(4).elemento = 1
                Fvrk(5).elemento = 2
                Fvrk(6).elemento = tornaNumeroMinSp(t1, t2)
                nTagli = 1
            ' Four formulas for double shear. Fvrk(2) takes half of fh2k · t2 · d, and slots 5 and
            ' 6 stay 0 so the minimum ignores them. nTagli = 2 later doubles the per-plane design
            ' value.
            Case tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                Fvrk(1).c = fh1k * t1 * d
                Fvrk(2).c = 0.5 * fh2k * t2 * d
                Fvrk(3).c = 1.05 * fh1k * t1 * d / (2 + beta) * (Sqrt(2 * beta * (1 + beta) + 4 * beta * (2 + beta) * Myk / (fh1k * d * t1 ^ 2)) - beta)
                Fvrk(4).c = 1.15 * Sqrt((2 * beta) / (1 + beta)) * Sqrt(2 * Myk * fh1k * d)
                Fvrk(5).c = 0
                Fvrk(6).c = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2
            Case tipoCollegati.AcciaioLegno
                ' CALCOLO DELLE RESISTENZE BISEZIONE NEL MONOTAGLIO CON COLLEGATO
                ' 1 IN ACCIAIO E 2 IN LEGNO
                nTagli = 1
                '               CALCOLO DELLE RESISTENZA PER SPESSORE MINORE DI 0.5*d
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).c = 0.4 * fh1k * t1 * d
                    Fvrk(2).c = 1.15 * Sqrt(2 * Myk * fh1k * d)
                    Fvrk(3).c = 0
                    Fvrk(4).c = 0
                    Fvrk(5).c = 0
                    Fvrk(6).c = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).c = fh1k * t1 * d
                    Fvrk(2).c = fh1k * t1 * d * (Sqrt(2 + 4 * Myk / (fh1k * d * t1 ^ 2)) - 1)
                    Fvrk(3).c = 2.3 * Sqrt(Myk * fh1k * d)
                    Fvrk(4).c = 0
                    Fvrk(5).c = 0
                    Fvrk(6).c = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 1
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If
            ' When reached from New this branch and AcciaioLegnoAcciaio never run, because
            ' calcola_chiodo returns False for nails in these configurations.
            Case tipoCollegati.LegnoAcciaioLegno
                Fvrk(1).c = fh1k * t1 * d
                Fvrk(2).c = fh1k * t1 * d * (Sqrt(2 + 4 * Myk / (fh1k * d * t1 ^ 2)) - 1)
                Fvrk(3).c = 2.3 * Sqrt(Myk * fh1k * d)
                Fvrk(4).c = 0
                Fvrk(5).c = 0
                Fvrk(6).c = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 1
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = 0
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2

            Case tipoCollegati.AcciaioLegnoAcciaio
                nTagli = 1

                '               CALCOLO DELLE RESISTENZA PER SPESSORE MINORE DI 0.5*d
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).c = 0.5 * fh2k * t2 * d
                    Fvrk(2).c = 1.15 * Sqrt(2 * Myk * fh2k * d)
                    Fvrk(3).c = 0
                    Fvrk(4).c = 0
                    Fvrk(5).c = 0
                    Fvrk(6).c = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).c = 0.5 * fh2k * t2 * d
                    Fvrk(2).c = 2.3 * Sqrt(Myk * fh2k * d)
                    Fvrk(3).c = 0
                    Fvrk(4).c = 0
                    Fvrk(5).c = 0
                    Fvrk(6).c = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If
        End Select

        Dim elementoMin As Short
        ' The governing member is taken from the resistances before the rope contribution is
        ' added. If no later slot is both positive and smaller, it is slot 1's member.
        elementoMin = MinOverZero(Fvrk).elemento

        '    CALCOLO DEL COEFFICIENTE CS DEL CONTRIBUTO DI FUNE
        Dim FvrkMinimo As Int64
        Dim cosRidotto, seno, riduzioneGruppo, ang As Single
        ' ang stays 0 when elementoMin is neither 1 nor 2.
        Select Case elementoMin
            Case 1
                ang = a1
            Case 2
                ang = a2
        End Select
        ' riduzioneGruppo works out to (nef/nf)·cos² + sin² of the governing member's angle, so
        ' only the along-grain share is reduced by the effective-number ratio. Example with nef/nf
        ' = 0.786: 0° gives 0.786, 30° gives 0.84, 90° gives 1.
        cosRidotto = Cos(ang) * (nef) / nf
        seno = Sin(ang)

        riduzioneGruppo = cosRidotto * Cos(ang) + seno * Sin(ang)

        FvrkMinimo = MinOverZero(Fvrk).c
        ' CONTRIBUTO DEL COEFFICIENTE 1
        FvrkMinimo = FvrkMinimo * ks1

        'CALCOLO DEL CONTRIBUTO FUNE

        contributo_trazione = Faxrk / 4
        Dim Fvr_Con_Fune As Int64
        ' Fvr_Con_Fune is the smaller of FvrkMinimo · aliquota_contributo and contributo_trazione,
        ' the same cap applied slot by slot below.
        If FvrkMinimo * aliquota_contributo > contributo_trazione Then
            Fvr_Con_Fune = contributo_trazione
        Else
            Fvr_Con_Fune = FvrkMinimo * aliquota_contributo
        End If

        ' Each combined-formula slot gains min(c · aliquota_contributo, Faxrk / 4). Example: c =
        ' 800 and aliquota 0.15 give 120, Faxrk = 400 gives 100, so c becomes 900. A slot at 0
        ' gains 0, since 0 is never above a non-negative cap, so it stays excluded. With Faxrk = 0
        ' nothing is added. Slots 1 and 2 are left as they are.
        Select Case collegati
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                If (Fvrk(3).c * aliquota_contributo) > contributo_trazione Then
                    Fvrk(3).c += contributo_trazione
                Else
                    Fvrk(3).c += Fvrk(3).c * aliquota_contributo
                End If
                If (Fvrk(4).c * aliquota_contributo) > contributo_trazione Then
                    Fvrk(4).c += contributo_trazione
                Else
                    Fvrk(4).c += Fvrk(4).c * aliquota_contributo
                End If
                If (Fvrk(5).c * aliquota_contributo) > contributo_trazione Then
                    Fvrk(5).c += contributo_trazione
                Else
                    Fvrk(5).c += Fvrk(5).c * aliquota_contributo
                End If
                If (Fvrk(6).c * aliquota_contributo) > contributo_trazione Then
                    Fvrk(6).c += contributo_trazione
                Else
                    Fvrk(6).c += Fvrk(6).c * aliquota_contributo
                End If
            ' With steel only slot 1 is left without the contribution; slots 2 to 6 get the same
            ' capped addition.
            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                If (Fvrk(2).c * aliquota_contributo > contributo_trazione) Then
                    Fvrk(2).c += contributo_trazione
                Else
                    Fvrk(2).c += Fvrk(2).c * aliquota_contributo
                End If
                If (Fvrk(3).c * aliquota_contributo > contributo_trazione) Then
                    Fvrk(3).c += contributo_trazione
                Else
                    Fvrk(3).c += Fvrk(3).c * aliquota_contributo
                End If
                If (Fvrk(4).c * aliquota_contributo > contributo_trazione) Then
                    Fvrk(4).c += contributo_trazione
                Else
                    Fvrk(4).c += Fvrk(4).c * aliquota_contributo
                End If
                If (Fvrk(5).c * aliquota_contributo > contributo_trazione) Then
                    Fvrk(5).c += contributo_trazione
                Else
                    Fvrk(5).c += Fvrk(5).c * aliquota_contributo
                End If
                If (Fvrk(6).c * aliquota_contributo > contributo_trazione) Then
                    Fvrk(6).c += contributo_trazione
                Else
                    Fvrk(6).c += Fvrk(6).c * aliquota_contributo
                End If
        End Select


        ' The minimum is taken again after the additions, so the rope contribution can change
        ' which slot governs the design value.
        FvarkMin = MinOverZero(Fvrk).c
        '                PER ORA NON ESEGUE L'INCREMENTO, SUCCESSIVAMENTE ASSUME IL NOME DI FVRK
        FvarkMin = FvarkMin * ks1
        '                CALCOLO DELLA RESISTENZA DI PROGETTO PER UN CHIODO PER UN PIANO DI TAGLIO
        Fvrd = FvarkMin * kmod_ / gammaMlegno
        'CALCOLO DELLA RESISTENZA DI PROGETTO PER UN CHIODO IN FUNZIONE DEL N° PIANI DI TAGLIO
        FconnRd = Fvrd * nTagli

        ' riduzioneGruppo comes from the governing member's angle. Example: 480 · 0.812 ≈ 390, and
        ' nc = 2 with nf = 4 gives Fvrdtot = 3120.
        FvrdtotConn = FconnRd * riduzioneGruppo
        Fvrdtot = FvrdtotConn * nc * nf
        ' Withdrawal totals use the same connector count and kmod_ / gammaMlegno scaling, but no
        ' group reduction.
        Fatot = Faxrk * nc * nf
        Fadtot = Fatot * kmod_ / gammaMlegno

        ' Debug.WriteLine calls are compiled only in builds that define DEBUG; the block changes
        ' no values.
        If fase_debug Then
            Debug.WriteLine("")
            Debug.WriteLine("")
            Debug.WriteLine("a1 = " & a1.ToString())
            Debug.WriteLine("a2 = " & a2.ToString())
            Debug.WriteLine("fuk chiodi = " & Acciaio_chiodi.fuk.ToString())
            Debug.WriteLine("aliquota contributo = " & aliquota_contributo.ToString())
            Debug.WriteLine("beta = " & beta.ToString())
            Debug.WriteLine("collegati = " & collegati.ToString())
            Debug.WriteLine("contributo_trazione = " & contributo_trazione.ToString())
            Debug.WriteLine("d = " & d.ToString())
            Debug.WriteLine("dc = " & dc.ToString())
            Debug.WriteLine("df = " & df.ToString())
            Debug.WriteLine("dh = " & dh.ToString())
            Debug.WriteLine("estrazione = " & estrazione.ToString())
            Debug.WriteLine("Faxak = " & Faxak.ToString())
            Debug.WriteLine("Faxk = " & Faxk.ToString())
            Debug.WriteLine("Faxrk = " & Faxrk.ToString())
            Debug.WriteLine("FconnRd = " & FconnRd.ToString())
            Debug.WriteLine("ferramenta = " & ferramenta.ToString())
            Debug.WriteLine("fh0k = " & fh0k.ToString())
            Debug.WriteLine("fh1k = " & fh1k.ToString())
            Debug.WriteLine("fh2k = " & fh2k.ToString())
            Debug.WriteLine("Fheadk = " & Fheadk.ToString())
            Debug.WriteLine("flagEstrazione = " & flagEstrazione.ToString())
            Debug.WriteLine("flagPreforo = " & flagPreforo.ToString())
            Debug.WriteLine("flagSfalsatura = " & flagSfalsatura.ToString())
            Debug.WriteLine("FvarkMin = " & FvarkMin.ToString())
            Debug.WriteLine("fvrd = " & Fvrd.ToString())
            Debug.WriteLine("Fvrdtot = " & Fvrdtot.ToString())
            Debug.WriteLine("Fvrk 1 = " & Fvrk(1).c.ToString())
            Debug.WriteLine("Fvrk 2 = " & Fvrk(2).c.ToString())
            Debug.WriteLine("Fvrk 3 = " & Fvrk(3).c.ToString())
            Debug.WriteLine("Fvrk 4 = " & Fvrk(4).c.ToString())
            Debug.WriteLine("Fvrk 5 = " & Fvrk(5).c.ToString())
            Debug.WriteLine("Fvrk 6 = " & Fvrk(6).c.ToString())
            Debug.WriteLine("classe legno = " & Legno.testo_id)
            Debug.WriteLine("lh = " & lh.ToString())
            Debug.WriteLine("Myk = " & Myk.ToString())
            Debug.WriteLine("nc = " & nc.ToString())
            Debug.WriteLine("nef = " & nef.ToString())
            Debug.WriteLine("nTagli = " & nTagli.ToString())
            Debug.WriteLine("spessore_acciaio = " & spessore_acciaio.ToString())
            Debug.WriteLine("t1 = " & t1.ToString())
            Debug.WriteLine("t2 = " & t2.ToString())
            Debug.WriteLine("tef = " & tef.ToString())
            Debug.WriteLine("tIN1 = " & tIN1.ToString())
            Debug.WriteLine("tIN2 = " & tIN2.ToString())
            Debug.WriteLine("Wplb = " & Wplb.ToString())
        End If
    End Sub
    ''' <summary>
    ''' Returns nef = nf^k, where k rises band by band from 0.5 at df = 4d to 1 at df = 14d. The
    ''' first matching Case wins at a shared boundary, and the adjacent bands give the same exponent
    ''' there (0.85 at 10d, 0.7 at 7d). Example: nf = 4 and df = 10d give 4^0.85 ≈ 3.25; df = 12d
    ''' gives exponent 0.925.
    ''' </summary>
    Private Function NumeroEfficace(ang As Single) As numeriEfficaci
        NumeroEfficace.ret = True


        ' A single connector per row gives nef = 1 with no spacing check.
        If nf > 1 Then
            If flagPreforo = True Then
                ' Staggered rows return nf unchanged, before df is looked at.
                If flagSfalsatura Then
                    NumeroEfficace.nef = nf
                    Return NumeroEfficace
                End If
                Select Case df
                    Case Is >= 14 * d
                        NumeroEfficace.nef = nf ^ 1
                    Case 10 * d To 14 * d
                        NumeroEfficace.nef = nf ^ (0.85 + 0.15 / (4 * d) * (df - 10 * d))
                    Case 7 * d To 10 * d
                        NumeroEfficace.nef = nf ^ (0.7 + 0.15 / (3 * d) * (df - 7 * d))
                    ' Spacings from 4d are reached only with pre-drilling. Below 4d the spacing
                    ' is refused and ret is set False so the caller stops.
                    Case 4 * d To 7 * d
                        NumeroEfficace.nef = nf ^ (0.5 + 0.2 / (3 * d) * (df - 4 * d))
                    Case Else
                        MsgBox("DISTANZA FRA ELEMENTI LUNGO FIBRA NON CONSENTITA")
                        NumeroEfficace.ret = False
                End Select
            Else
                If flagSfalsatura Then
                    NumeroEfficace.nef = nf
                    Return NumeroEfficace
                End If
                'NO PREFORATURA O E NO SFALSATO
                Select Case df
                    Case Is >= 14 * d
                        NumeroEfficace.nef = nf ^ 1
                    Case 10 * d To 14 * d
                        NumeroEfficace.nef = nf ^ (0.85 + 0.15 / (4 * d) * (df - 10 * d))
                    Case 7 * d To 10 * d
                        NumeroEfficace.nef = nf ^ (0.7 + 0.15 / (3 * d) * (df - 7 * d))

                    Case Else
                        MsgBox("DISTANZA FRA ELEMENTI LUNGO FIBRA NON CONSENTITA SENZA PREFORTURA")
                        NumeroEfficace.ret = False
                        Return NumeroEfficace
                End Select
            End If
        Else
            NumeroEfficace.nef = 1
        End If

    End Function

    ''' <summary>
    ''' Computes minimum spacings as multiples of d from an angle in radians. Coefficients are
    ''' chosen by flagPreforo and, without pre-drilling, by Legno.rk up to 420 or above it. The
    ''' results are then scaled for steel and replaced or scaled for a panel member. a3 and a4 take
    ''' their f or c value from the quadrant of the angle.
    ''' </summary>
    Private Function torna_distanze(ang As Single, materiale As cls_chiodi.materiali) As distanze_minime

        Dim angDeg As Single
        angDeg = ang * 180 / PI
        ' A negative angle or one above 360 degrees returns at once, with every spacing 0 and
        ' responso False.
        If angDeg < 0 Or angDeg > 360 Then
            torna_distanze.responso = False
            Return torna_distanze
        Else
            torna_distanze.responso = True
        End If
        If flagPreforo = True Then
            '  CALCOLO DELLA DISTANZA TRASVERSALE
            torna_distanze.a1 = (4 + Abs(Cos(ang))) * d
            torna_distanze.a2 = (3 + Abs(Sin(ang))) * d
            '  CALCOLO DELLA DISTANZA LONGITUDINALE
            torna_distanze.a3f = (7 + 5 * Abs(Cos(ang))) * d
            torna_distanze.a3c = (7) * d

            If d < 5 Then
                torna_distanze.a4f = (3 + 2 * Abs(Sin(ang))) * d
            Else
                torna_distanze.a4f = (3 + 4 * Abs(Sin(ang))) * d
            End If

            torna_distanze.a4c = (3) * d


            ' The ranges overlap at 90, 180 and 270 degrees, and the first listed range wins. So
            ' 90° takes the 0 To 90 formula here, and 180° falls in 0 To 180 for a4.
            Select Case angDeg
                Case 0 To 90, 270 To 360
                    torna_distanze.a3 = (7 + 5 * Abs(Cos(ang))) * d
                Case 90 To 270
                    torna_distanze.a3 = (7) * d
                Case Else
                    MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                    torna_distanze.responso = False
            End Select

            Select Case angDeg
                Case 0 To 180
                    If d < 5 Then
                        torna_distanze.a4 = (3 + 2 * Abs(Sin(ang))) * d
                    Else
                        torna_distanze.a4 = (3 + 4 * Abs(Sin(ang))) * d
                    End If
                Case 180 To 360
                    torna_distanze.a4 = (3) * d
                Case Else
                    MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                    torna_distanze.responso = False
            End Select

        End If
        ' Without pre-drilling the bases grow with Legno.rk: up to 420 they are 5d (10d for a3),
        ' above 420 they are 7d (15d for a3). Example: d = 4, ang = 0 and Legno.rk ≤ 420 give a1 =
        ' (5 + 5) · 4 = 40.
        If flagPreforo = False Then
            If Legno.rk <= 420 Then
                If d < 5 Then
                    torna_distanze.a1 = (5 + 5 * Abs(Cos(ang))) * d
                Else
                    torna_distanze.a1 = (5 + 7 * Abs(Cos(ang))) * d
                End If

                torna_distanze.a2 = (5) * d
                '  CALCOLO DELLA DISTANZA LONGITUDINALE
                torna_distanze.a3f = (10 + 5 * Abs(Cos(ang))) * d
                torna_distanze.a3c = (10) * d

                If d < 5 Then
                    torna_distanze.a4f = (5 + 2 * Abs(Sin(ang))) * d
                Else
                    torna_distanze.a4f = (5 + 5 * Abs(Sin(ang))) * d
                End If

                torna_distanze.a4c = (5) * d

                Select Case angDeg
                    Case 0 To 90, 270 To 360
                        torna_distanze.a3 = (10 + 5 * Abs(Cos(ang))) * d
                    Case 90 To 270
                        torna_distanze.a3 = (10) * d
                    Case Else
                        MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                        torna_distanze.responso = False
                End Select

                Select Case angDeg
                    Case 0 To 180
                        If d < 5 Then
                            torna_distanze.a4 = (5 + 2 * Abs(Sin(ang))) * d
                        Else
                            torna_distanze.a4 = (5 + 5 * Abs(Sin(ang))) * d
                        End If
                    Case 180 To 360
                        torna_distanze.a4 = (5) * d
                    Case Else
                        MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                        torna_distanze.responso = False
                End Select
            ElseIf Legno.rk > 420 Then
                ' Example: d = 6 and ang = 0 give a1 = 15 · 6 = 90 and a3f = 20 · 6 = 120.
                torna_distanze.a1 = (7 + 8 * Abs(Cos(ang))) * d
                torna_distanze.a2 = (7) * d
                '  CALCOLO DELLA DISTANZA LONGITUDINALE
                torna_distanze.a3f = (15 + 5 * Abs(Cos(ang))) * d
                torna_distanze.a3c = (15) * d

                If d < 5 Then
                    torna_distanze.a4f = (7 + 2 * Abs(Sin(ang))) * d
                Else
                    torna_distanze.a4f = (7 + 5 * Abs(Sin(ang))) * d
                End If

                torna_distanze.a4c = (7) * d

                Select Case angDeg
                    Case 0 To 90, 270 To 360
                        torna_distanze.a3 = (15 + 5 * Abs(Cos(ang))) * d
                    Case 90 To 270
                        torna_distanze.a3 = (15) * d
                    Case Else
                        MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                        torna_distanze.responso = False
                End Select

                Select Case angDeg
                    Case 0 To 180
                        If d < 5 Then
                            torna_distanze.a4 = (7 + 2 * Abs(Sin(ang))) * d
                        Else
                            torna_distanze.a4 = (7 + 5 * Abs(Sin(ang))) * d
                        End If
                    Case 180 To 360
                        torna_distanze.a4 = (7) * d
                    Case Else
                        MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                        torna_distanze.responso = False
                End Select
            End If

        End If
        'VERIFICA CON METALLO
        If (Materiale_t1 = materiali.acciaio) Or (Materiale_t2 = materiali.acciaio) Then
            ' The test reads the fields Materiale_t1 and Materiale_t2, not the materiale
            ' parameter. So when either member is steel, both calls from calcola_chiodo get the
            ' 0.7 factor on a1 and a2; for example 40 becomes 28.
            torna_distanze.a1 = torna_distanze.a1 * 0.7
            torna_distanze.a2 = torna_distanze.a2 * 0.7
        End If
        ' For a panel member only. fibraGesso keeps a1 and a2 and sets fixed multiples of d for
        ' a3f, a3c, a4f and a4c. Every other panel type scales a1 and a2 by 0.85.
        If materiale = materiali.pannello Then
            Select Case Pannello.tipoGenerale
                Case cls_pannello.tipo_GenericoPannello.fibraGesso
                    '  CALCOLO DELLA DISTANZA TRASVERSALE
                    torna_distanze.a1 = torna_distanze.a1
                    torna_distanze.a2 = torna_distanze.a2
                    '  CALCOLO DELLA DISTANZA LONGITUDINALE
                    torna_distanze.a3f = (7) * d
                    torna_distanze.a3c = (4) * d
                    torna_distanze.a4f = (7) * d

                    torna_distanze.a4c = (4) * d
                    Select Case angDeg
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = torna_distanze.a3f
                        Case 90 To 270
                            torna_distanze.a3 = torna_distanze.a3c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select

                    Select Case angDeg
                        Case 0 To 180
                            torna_distanze.a4 = torna_distanze.a4f
                        Case 180 To 360
                            torna_distanze.a4 = torna_distanze.a4c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select

                ' Compensato also replaces a3f, a3c, a4f and a4c. Example: d = 4 and ang = 0 give
                ' a3f = 28 and a3c = 12.
                Case cls_pannello.tipo_GenericoPannello.Compensato
                    torna_distanze.a1 = torna_distanze.a1 * 0.85
                    torna_distanze.a2 = torna_distanze.a2 * 0.85
                    '  CALCOLO DELLA DISTANZA LONGITUDINALE
                    torna_distanze.a3f = (4 + 3 * Abs(Cos(ang))) * d
                    torna_distanze.a3c = (3) * d

                    torna_distanze.a4f = (4 + 3 * Abs(Sin(ang))) * d

                    torna_distanze.a4c = (3) * d
                    Select Case angDeg
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = torna_distanze.a3f
                        Case 90 To 270
                            torna_distanze.a3 = torna_distanze.a3c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select

                    Select Case angDeg
                        Case 0 To 180
                            torna_distanze.a4 = torna_distanze.a3f
                        Case 180 To 360
                            torna_distanze.a4 = torna_distanze.a3c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select

                Case Else

                    torna_distanze.a1 = torna_distanze.a1 * 0.85
                    torna_distanze.a2 = torna_distanze.a2 * 0.85
                    '  CALCOLO DELLA DISTANZA LONGITUDINALE
                    torna_distanze.a3f = torna_distanze.a3f
                    torna_distanze.a3c = torna_distanze.a3c

                    torna_distanze.a4f = torna_distanze.a4f

                    torna_distanze.a4c = torna_distanze.a4c
                    Select Case angDeg
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = torna_distanze.a3f
                        Case 90 To 270
                            torna_distanze.a3 = torna_distanze.a3c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select

                    Select Case angDeg
                        Case 0 To 180
                            torna_distanze.a4 = torna_distanze.a3f
                        Case 180 To 360
                            torna_distanze.a4 = torna_distanze.a3c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
            End Select
        End If
    End Function

    ''' <summary>
    ''' Starts from slot 1 as it is, then takes any later slot whose c is positive and smaller,
    ''' keeping that slot's elemento. Ties keep the earlier slot. Example: c = 500, 300, 0, 0, 0, 0
    ''' returns 300 with slot 2's elemento. The parameter d here is the array, not the field.
    ''' </summary>
    Function MinOverZero(ByVal d() As resistenza) As resistenza
        MinOverZero = d(1)
        Dim i As Integer
        For i = 2 To UBound(d)
            If ((MinOverZero.c > d(i).c) And (d(i).c > 0)) Then
                MinOverZero.c = d(i).c
                MinOverZero.elemento = d(i).elemento
            End If
        Next
    End Function
    ''' <summary>
    ''' On equal values the second argument is returned, which is the same number.
    ''' </summary>
    Function min_(a As Single, b As Single) As Single
        If a < b Then Return a Else Return b
    End Function
    Function max_(a As Single, b As Single) As Single
        If a > b Then Return a Else Return b
    End Function

    ''' <summary>
    ''' The parameters are Object, so the comparison is resolved at run time. It returns 1 when a is
    ''' smaller or equal and 2 when b is smaller; for example t1 = 30 and t2 = 40 give 1.
    ''' </summary>
    Public Function tornaNumeroMinSp(ByVal a As Object, ByVal b As Object) As Int16
        If a < b Then
            Return 1
        ElseIf b < a Then
            Return 2
        Else
            'STESSO TIPO DI PENETRAZIONE
            Return 1
        End If
    End Function

End Class
