' Computes the design shear capacity of a group of screws joining timber, steel plates or panels,
' and does all of it inside the constructor. The constructor loads the timber, steel and panel
' classes and copies the geometry. It then sets each member's material, density and plate or panel
' thickness from the connection layout, and runs calcola_vite; only when that returns True does it
' run Calcola_resistenze. calcola_vite rejects geometry it does not accept with a message box,
' replaces the tip-side thickness in t1 or t2 with the effective penetration, and fills in
' withdrawal capacity, embedment strengths, yield moment, effective row count and minimum
' spacings. Calcola_resistenze reads those fields, builds the failure-mode capacities, adds a
' capped tension contribution, and scales the smallest positive mode to a design value per screw
' and for the group.
Imports System.Windows.Forms

''' <summary>
''' Results are meant to be read after construction. No method recalculates, so changing a public
''' input field later does not update any result field.
''' </summary>
Public Class cls_vite
    ''' <summary>
    ''' When True, Calcola_resistenze writes every input and result to the debug output at its end.
    ''' </summary>
    Public fase_debug As Boolean = False
    ''' <summary>
    ''' Partial factor for timber, set from the GM argument (1.5 by default). Calcola_resistenze
    ''' divides by it to get Fvrd, and calcola_vite multiplies the steel tensile capacity by it so
    ''' that the later division cancels out.
    ''' </summary>
    Public gammaMlegno As Single ' Resistente globale legno
    Public calcoloOk As Boolean
    ''' <summary>
    ''' Chooses the material layout in the constructor and the formula set in calcola_vite and
    ''' Calcola_resistenze. calcola_vite rejects the three layouts with steel or panel on both outer
    ''' sides or steel in the middle.
    ''' </summary>
    Public collegati As tipoCollegati ' Tipo connessione secondo TabGlulam
    Public flagPreforo As Boolean
    Public flagSfalsatura As Boolean
    Public flagEstrazione As Boolean
    Public estrazione As Single
    ''' <summary>
    ''' Input thicknesses as passed to the constructor. They stay unchanged, while t1 and t2 get
    ''' overwritten with the effective penetration.
    ''' </summary>
    Private tIN1, tIN2 As Integer ' Dimensioni di cui entra il connettore
    ' Classi 
    Public Legno As cls_GL
    Public Acciaio_viti As cls_S
    Public Pannello As cls_pannello
    ' Param. geometrici
    Public d As Single ' Diametro viti
    ''' <summary>
    ''' Core diameter, giving the core area that sets the steel tensile capacity. With its default
    ''' of 0, the core area and Fax_km are 0, so Faxrk ends at 0 unless flagEstrazione supplies a
    ''' value.
    ''' </summary>
    Private dNocciolo As Single
    ''' <summary>
    ''' Thread diameter. It is subtracted from the penetration to get tefEstr and enters the
    ''' withdrawal term as π·dFiletto·tefEstr.
    ''' </summary>
    Private dFiletto As Single
    ''' <summary>
    ''' Minimum spacings returned by torna_distanze. responso is False when the angle is outside
    ''' 0–360°. Every field is Integer, so each Single result is rounded when it is assigned.
    ''' </summary>
    Public Structure distanze_minime
        Public responso As Boolean
        Public a1 As Integer
        Public a2 As Integer
        Public a3f As Integer
        Public a3c As Integer
        Public a4f As Integer
        Public a4c As Integer
        Public a3 As Integer
        Public a4 As Integer
        Public a5_90 As Integer
        Public a6_90 As Integer
        Public a5_0 As Integer
        Public a6_0 As Integer
    End Structure
    ''' <summary>
    ''' Screw length. The constructor argument is Single and is rounded into this Integer.
    ''' Subtracting the head-side thicknesses from it gives tef.
    ''' </summary>
    Private lh As Integer ' lunghezza vite
    Private lFiletto As Single ' Lung. filetto
    ''' <summary>
    ''' Divides the core-area tensile capacity in calcola_vite.
    ''' </summary>
    Private gammaMacciaioVite As Single = 1.05
    ''' <summary>
    ''' Head diameter. Its square times Fheadk gives the head pull-through capacity.
    ''' </summary>
    Public dh As Integer ' Diametro testa
    Public ferramenta As tipoFerramenta
    ''' <summary>
    ''' In radians, as passed in. Math.Sin and Math.Cos use it directly, and torna_distanze converts
    ''' it back to degrees.
    ''' </summary>
    Public a1 As Single ' inclinazione rispetto alla fibra (trattasi) legno1
    ''' <summary>
    ''' The degree copy feeds NumeroEfficace, which checks for exactly 0 and 90.
    ''' </summary>
    Public a1DEG As Single ' inclinazione rispetto alla fibra (trattasi) legno1
    Public a2 As Single ' inclinazione rispetto alla fibra (trattasi) legno2
    Public a2DEG As Single ' inclinazione rispetto alla fibra (trattasi) legno2
    ''' <summary>
    ''' Angle in radians used in the withdrawal divisor sin² + 1.5·cos². Its default of 0 gives the
    ''' largest divisor, 1.5.
    ''' </summary>
    Public a3 As Single ' angolo carico resistente di testa rispetto alla fibra
    ''' <summary>
    ''' Screw count along one row. Above 1, NumeroEfficace reduces it; the group total multiplies by
    ''' it.
    ''' </summary>
    Public nf As Short ' Numero teste righe
    ''' <summary>
    ''' Spacing between screws along the row, compared with multiples of d in NumeroEfficace.
    ''' </summary>
    Public df As Single ' interasse righe
    ''' <summary>
    ''' Number of columns. It multiplies into Fvrdtot and into the nefe group factor, but not into
    ''' nef.
    ''' </summary>
    Public nc As Short ' Numero colonne
    Public dc As Single ' interasse colonne
    Public beta As Single ' rapporto Fhead/Fax
    ''' <summary>
    ''' Starts as the input thickness of member 1. In the three-member and steel–timber layouts,
    ''' calcola_vite overwrites it with the capped penetration tef.
    ''' </summary>
    Public t1 As Integer ' penetrazione filetto elemento 1
    ''' <summary>
    ''' Starts as the input thickness of member 2. In the timber–timber and panel–timber layouts,
    ''' calcola_vite overwrites it with the capped penetration tef.
    ''' </summary>
    Public t2 As Integer ' penetrazione filetto elemento 2
    Public spessore_acciaio As Integer ' spessore acciaio
    Public spessore_pannello As Integer ' spessore pannello
    ''' <summary>
    ''' Length of screw past the head-side members, capped at the tip-side member thickness.
    ''' </summary>
    Public tef As Single ' penetrazione efficace
    ''' <summary>
    ''' Threaded length used for withdrawal: min(tef, lFiletto) − dFiletto. For example, tef 50,
    ''' lFiletto 40 and dFiletto 6 give min(44, 34) = 34.
    ''' </summary>
    Private tefEstr As Single
    ' Dati materiali
    Public Materiale_t1 As materiali
    Public Materiale_t2 As materiali
    ''' <summary>
    ''' Density of member 1, taken from the timber or panel class. It is 0 where the member is
    ''' steel.
    ''' </summary>
    Public MassaVolumetrica_t1 As Single
    Public MassaVolumetrica_t2 As Single
    ' Parametri resistenti
    Public Faxrk As Single ' Resistenza a strappamento singola vite
    Public Faxk As Single ' valore secondo 8.7.2 (7)
    Public Fheadk As Single ' Resistenza a trazione della testa singola vite
    Public Faxak As Single ' Resistenza a strappamento singola vite inclinata
    Public fh1k As Single ' resistenza carico perpendicolare su elemento 1
    Public fh2k As Single ' resistenza carico perpendicolare su elemento 2
    Public fh0k As Single ' resistenza carico perpendicolare
    Public Myk As Single ' Resistenza a flessione modello generico
    ''' <summary>
    ''' Set only in the d ≤ 6 branch of calcola_vite.
    ''' </summary>
    Public Wplb As Single ' Wrd
    ' Resistenza allo snervamento ( scelto fra i modelli generici)
    <Serializable>
    Structure resistenza
        Dim g As Long ' postefis.gent Generica
        Dim elemento As Short
    End Structure
    ''' <summary>
    ''' After ReDim Fvrk(6), slots 1 to 6 hold the modes. Slot 0 stays default and MinOverZero never
    ''' reads it.
    ''' </summary>
    Public Fvrk() As resistenza
    ''' <summary>
    ''' Smallest positive mode after the tension contribution has been added, before kmod and the
    ''' partial factor are applied.
    ''' </summary>
    Public FvarkMin As Single
    '
    Public Fvrd As Long ' postefis.gent Generica
    ''' <summary>
    ''' Design capacity of one screw over all its shear planes (Fvrd·nTagli).
    ''' </summary>
    Public FconnRd As Long
    '
    Public FvrdtotConn As Long ' postefis.gent Generica
    Public Fvrdtot As Long
    '
    Public nef1 As Single
    Public nef2 As Single
    Public nef As Single
    ' Distanze minime
    Public nefe As Single
    ''' <summary>
    ''' Shear planes per screw, set by the layout branch in Calcola_resistenze. It multiplies Fvrd
    ''' into FconnRd.
    ''' </summary>
    Public nTagli As Integer
    ''' <summary>
    ''' Spacings copied from torna_distanze for member 1 (suffix _1) and member 2 (suffix _2).
    ''' </summary>
    Public da1_1, da2_1, da3f_1, da3c_1, da4f_1, da4c_1 As Integer
    Public da1_2, da2_2, da3f_2, da3c_2, da4f_2, da4c_2 As Integer
    ' Distanze minime carichi allineati alla fibra sDistanze minime caric inclinati rispetto alla fibra
    Public da5_90, da6_90, da5_0, da6_0 As Integer
    ''' <summary>
    ''' A quarter of Faxrk: the most any mode can gain from the tension contribution.
    ''' </summary>
    Public contributo_trazione As Single
    ''' <summary>
    ''' Set to 1 in calcola_vite, so each mode gains min(mode, contributo_trazione).
    ''' </summary>
    Public aliquota_contributo As Single
    '
    Sub New(d_ As Single, lh_ As Single, dh_ As Single, collegati_ As tipoCollegati, tIN1_ As Single, tIN2_ As Single, nf_ As Single, nc_ As Single, df_ As Single, dc_ As Single, id As cls_GL.classe, idS As cls_S.classe, flagPreforo_ As Boolean, flagSfalsatura_ As Boolean, flagEstrazione_ As Boolean, estrazione_ As Single, kmod_ As Single, a1_ As Single, a2_ As Single, Optional GM As Single = 1.5, Optional idp As cls_pannello.tipo_pannello = cls_pannello.tipo_pannello.CompensatoTipo1, Optional rkpann As Single = 0, Optional dNocciolo_ As Single = 0, Optional dFiletto_ As Single = 0, Optional lFiletto_ As Single = 0, Optional a3_ As Single = 0)
        ' Imposta legno, Ferra, i coefficienti e le res. caratteristiche
        Legno = New cls_GL
        Legno.parametri_classe(id)
        Acciaio_viti = New cls_S
        Acciaio_viti.parametri_classe(idS)
        ' rkpann goes to the panel class constructor; 0 by default.
        Pannello = New cls_pannello(rkpann)
        Pannello.parametri_classe(idp)

        gammaMlegno = GM

        d = d_
        lh = lh_
        dh = dh_
        collegati = collegati_
        tIN1 = tIN1_
        tIN2 = tIN2_
        ' Working copies that calcola_vite overwrites. tIN1 and tIN2 keep the original values.
        t1 = tIN1
        t2 = tIN2
        nf = nf_
        nc = nc_
        df = df_
        dc = dc_
        a1 = a1_
        a2 = a2_
        a1DEG = a1_ * 180 / Math.PI
        a2DEG = a2_ * 180 / Math.PI
        a3 = a3_
        dNocciolo = dNocciolo_
        dFiletto = dFiletto_
        lFiletto = lFiletto_
        flagPreforo = flagPreforo_
        flagSfalsatura = flagSfalsatura_
        flagEstrazione = flagEstrazione_
        estrazione = estrazione_
        ' Calcolo 
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                Me.Materiale_t1 = materiali.legno
                Me.Materiale_t2 = materiali.legno
                Me.MassaVolumetrica_t1 = Legno.rk
                Me.MassaVolumetrica_t2 = Legno.rk
                Me.spessore_acciaio = 0
                Me.spessore_pannello = 0

            ' Here the steel plate is member 2, so its thickness is t2 and only member 1 carries a
            ' density.
            Case tipoCollegati.AcciaioLegno
                Me.Materiale_t1 = materiali.legno
                Me.Materiale_t2 = materiali.acciaio
                Me.MassaVolumetrica_t1 = Legno.rk
                Me.MassaVolumetrica_t2 = 0
                Me.spessore_acciaio = t2
                Me.spessore_pannello = 0

            Case tipoCollegati.LegnoLegnoLegno
                Me.Materiale_t1 = materiali.legno
                Me.Materiale_t2 = materiali.legno
                Me.MassaVolumetrica_t1 = Legno.rk
                Me.MassaVolumetrica_t2 = Legno.rk
                Me.spessore_acciaio = 0
                Me.spessore_pannello = 0

            ' Steel is member 1 in this layout, so spessore_acciaio comes from t1.
            Case tipoCollegati.AcciaioLegnoAcciaio
                Me.Materiale_t1 = materiali.acciaio
                Me.Materiale_t2 = materiali.legno
                Me.MassaVolumetrica_t1 = 0
                Me.MassaVolumetrica_t2 = Legno.rk
                Me.spessore_acciaio = t1
                Me.spessore_pannello = 0

            Case tipoCollegati.LegnoAcciaioLegno
                Me.Materiale_t1 = materiali.legno
                Me.Materiale_t2 = materiali.acciaio
                Me.MassaVolumetrica_t1 = Legno.rk
                Me.MassaVolumetrica_t2 = 0
                Me.spessore_acciaio = t2
                Me.spessore_pannello = 0

            ' Panel is member 1 in this layout, so spessore_pannello is t1 and the panel density
            ' comes from the panel class.
            Case tipoCollegati.PannelloLegno
                Me.Materiale_t1 = materiali.pannello
                Me.Materiale_t2 = materiali.legno
                Me.MassaVolumetrica_t1 = Pannello.rk
                Me.MassaVolumetrica_t2 = Legno.rk
                Me.spessore_acciaio = 0
                Me.spessore_pannello = t1

            Case tipoCollegati.PannelloLegnoPannello
                Me.Materiale_t1 = materiali.pannello
                Me.Materiale_t2 = materiali.legno
                Me.MassaVolumetrica_t1 = Pannello.rk
                Me.MassaVolumetrica_t2 = Legno.rk
                Me.spessore_acciaio = 0
                Me.spessore_pannello = t1


            Case tipoCollegati.LegnoPannelloLegno
                Me.Materiale_t1 = materiali.legno
                Me.Materiale_t2 = materiali.pannello
                Me.MassaVolumetrica_t1 = Legno.rk
                Me.MassaVolumetrica_t2 = Pannello.rk
                Me.spessore_acciaio = 0
                Me.spessore_pannello = t2
        End Select

        ' Calcola_resistenze runs only when validation succeeds. Otherwise Fvrk stays unallocated
        ' and every result after the failing step stays at zero.
        If calcola_vite(kmod_) = False Then
            Exit Sub
        Else
            Calcola_resistenze(kmod_)
        End If


    End Sub
    ''' <summary>
    ''' Runs the checks and characteristic values in a fixed order: predrilling limits, penetration
    ''' per layout, minimum penetration, axial capacity, embedment, yield moment, effective number
    ''' and spacings. Every rejection shows a message box and returns False immediately, so fields
    ''' computed before that point keep their values.
    ''' </summary>
    Private Function calcola_vite(kmod_) As Boolean
        ' Without predrilling, a density above 500 or a diameter above 6 is rejected outright,
        ' before any thickness check.
        If flagPreforo = False Then
            If Legno.rk > 500 Then
                MsgBox("PREFORATURA OBBLIGATORIA PER MASSA VOLUMETRICA>500 Kg/mc")
                Return False '
            End If
            If d > 6 Then
                MsgBox("PREFORATURA OBBLIGATORIA PER DIAMETRO>6 mm")
                Return False '
            End If
            Select Case collegati
                Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno
                    ' Both members must reach max(7d, (13d − 30)·ρ/400). For d = 5 and ρ = 420
                    ' this is max(35, 36.75) = 36.75, shown in the message as 37.
                    If t1 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Or t2 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False '
                    End If
                Case tipoCollegati.PannelloLegno
                    ' For panel over timber, only the timber member 2 is checked.
                    If t2 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False '
                    End If
                Case tipoCollegati.LegnoPannelloLegno
                    ' For timber–panel–timber, only the timber outer member 1 is checked.
                    If t1 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A " & Format(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False '
                    End If
                Case tipoCollegati.AcciaioLegno
                    ' For steel over timber, the timber member is t1.
                    If t1 < max_(7 * d, (13 * d - 30) * Legno.rk / 400) Then
                        MsgBox("PREFORATURA OBBLIGATORIA PER SPESSORE INFERIORE A" & Format(max_(7 * d, (13 * d - 30) * Legno.rk / 400), "00") & " mm")
                        Return False '
                    End If
            End Select
        End If
        Dim mssg As String
        Dim spTesta, spPunta As Short ' spessori lato testa e lato punta
        ' Tipo collegati
        Select Case collegati
            Case tipoCollegati.LegnoLegno
                spTesta = t1
                spPunta = t2
                ' The tip-side penetration is what is left of the screw past member 1, capped at
                ' member 2. For example, lh 100, t1 40 and t2 50 give 60, capped to 50.
                tef = lh - t1
                If tef > t2 Then
                    tef = t2
                    mssg = "il collegamento esce dalla parte opposta"
                End If
                ' From here on, t2 means penetration, and Calcola_resistenze uses it that way.
                t2 = tef
                ' valore penetrazione filetto
                tefEstr = Math.Min(tef - dFiletto, lFiletto - dFiletto) ' asse z norme vite


            Case tipoCollegati.LegnoLegnoLegno
                ' The screw crosses an outer member and the middle member (t1 + t2) and ends in
                ' the other outer member, which is assumed to be t1 thick.
                spTesta = t1 + t2
                spPunta = t1
                tef = lh - t1 - t2
                If tef > t1 Then
                    tef = t1
                    mssg = "il collegamento esce dalla parte opposta"
                End If
                ' A screw that does not reach the last member gives tef ≤ 0 and is rejected.
                If tef <= 0 Then
                    MsgBox("il connettore deve prendere tutti i pezzi")
                    Return False '
                End If
                ' t1 now holds the penetration in the far outer member, while t2 stays the middle
                ' thickness.
                t1 = tef
                tefEstr = Math.Min(tef - dFiletto, lFiletto - dFiletto) ' asse z norme vite

            Case tipoCollegati.AcciaioLegno
                spTesta = t2
                spPunta = t1
                ' Only the plate thickness comes off the screw length, and the tip ends in the
                ' timber member t1.
                tef = lh - spessore_acciaio
                If tef > t1 Then
                    tef = t1
                    mssg = "il collegamento esce dalla parte opposta"
                End If
                t1 = tef
                ' valore penetrazione filetto
                tefEstr = Math.Min(tef - dFiletto, lFiletto - dFiletto) ' asse z norme vite


            Case tipoCollegati.LegnoAcciaioLegno
                MsgBox("CHIODI NON AMMESSI")
                Return False '


            Case tipoCollegati.AcciaioLegnoAcciaio
                MsgBox("CHIODI NON AMMESSI")
                Return False '


            Case tipoCollegati.PannelloLegno
                spTesta = t1
                spPunta = t2
                ' The panel thickness is subtracted, and the tip penetration replaces t2.
                tef = lh - spessore_pannello
                If tef > t2 Then
                    tef = t2
                    mssg = "il collegamento esce dalla parte opposta"
                End If
                t2 = tef
                ' valore penetrazione filetto
                tefEstr = Math.Min(tef - dFiletto, lFiletto - dFiletto) ' asse z norme vite

            Case tipoCollegati.LegnoPannelloLegno
                spTesta = t1 + t2
                spPunta = t1
                ' The screw crosses the first timber member and the panel, and the tip ends in the
                ' far timber member, assumed t1 thick.
                tef = lh - t1 - spessore_pannello
                If tef > t1 Then
                    tef = t1
                    mssg = "il collegamento esce dalla parte opposta"
                End If
                t1 = tef
                ' valore penetrazione filetto
                tefEstr = Math.Min(tef - dFiletto, lFiletto - dFiletto) ' asse z norme vite


            Case tipoCollegati.PannelloLegnoPannello
                MsgBox("CHIODI NON AMMESSI")
                Return False 'terminate!
            Case Else
                Debugger.Break()
        End Select
        ' Minimum penetration is 6d with predrilling and 8d without. spPunta only chooses the
        ' message: the member is too thin, or the screw is too short. For d = 6 and tef = 40, 40/6
        ' ≈ 6.7 passes, but without predrilling 40/8 = 5 fails.
        If flagPreforo = True Then
            If tef / 6 < d Then
                If spPunta < 6 * d Then
                    MsgBox("Spessore lato punta minore della lunghezza minima di penetrazione ( " & Format(6 * d, "00") & "mm (6d))")
                    Return False '
                Else
                    MsgBox("LUNGHEZZA MINIMA PENETRAZIONE, " & Format(6 * d, "00") & "mm (6d)" & vbNewLine & "CONTROLLA LA LUNGHEZZA DEL CONNETTORE")
                    Return False 'terminate!
                End If
            End If
        Else
            If tef / 8 < d Then
                If spPunta < 8 * d Then
                    MsgBox("Spessore lato punta minore della lunghezza minima di penetrazione ( " & Format(8 * d, "00") & "mm (8d))")
                    Return False '
                Else
                    MsgBox("LUNGHEZZA MINIMA PENETRAZIONE" & Format(8 * d, "00") & "mm (8d)" & vbNewLine & "CONTROLLA LA LUNGHEZZA DEL CONNETTORE")
                    Return False 'terminate!
                End If
            End If
        End If
        ' Calcolo strapamento Fax
        Dim Fax_km As Single
        ' With a user-supplied value, Faxk, Faxak, Fheadk and nefe are not computed and stay at
        ' zero.
        If flagEstrazione = True Then
            Faxrk = estrazione
        Else
            Dim areaNocciolo As Single
            ' For dNocciolo = 4 the core area is π·16/4 ≈ 12.57. Fax_km is that area times fyk
            ' divided by gammaMacciaioVite.
            areaNocciolo = Math.PI * dNocciolo ^ 2 / 4
            Fax_km = areaNocciolo * Acciaio_viti.fyk / gammaMacciaioVite


            nefe = (nf * nc) ^ 0.9
            ' For ρ = 420, Faxk ≈ 0.0036·8607 ≈ 31.0. With a3 = 0, Faxak = 31.0/1.5 ≈ 20.7.
            Faxk = 0.0036 * Legno.rk ^ 1.5
            Faxak = Faxk / (Math.Sin(a3) ^ 2 + 1.5 * Math.Cos(a3) ^ 2) ' punto 8.7.2 (4.5.4.2 eurocodice parte 1 - 1)
            ' Group factor (nf·nc)^−0.1, times (π·dFiletto·tefEstr)^0.8, times Faxak, with π
            ' written as 3.1415.
            Dim Fax_alfak As Single = nefe / (nf * nc) * (3.1415 * dFiletto * tefEstr) ^ 0.8 * Faxak
            ' The steel term is divided by kmod_ and multiplied by gammaMlegno. When
            ' Calcola_resistenze applies ·kmod/γ to the modes, it returns to the steel design
            ' value.
            Select Case collegati
                Case tipoCollegati.AcciaioLegno
                    ' With a steel plate under the head there is no head pull-through term, only
                    ' steel tension and, below, timber withdrawal.
                    Faxrk = Fax_km / kmod_ * gammaMlegno
                Case tipoCollegati.PannelloLegno
                    ' The head bears on the panel, so the panel density sets Fheadk. For ρ = 420,
                    ' Fheadk ≈ 12.35, and with dh = 12 this gives ≈ 1778.
                    Fheadk = 0.00007 * Pannello.rk ^ 2
                    Dim Fhead As Single = Fheadk * dh ^ 2
                    Faxrk = min_(Fax_km / kmod_ * gammaMlegno, Fhead) ' scorrimento non significativo
                Case Else
                    Fheadk = 0.00007 * Legno.rk ^ 2
                    Dim Fhead As Single = Fheadk * dh ^ 2
                    Faxrk = min_(Fax_km / kmod_ * gammaMlegno, Fhead)
            End Select
            ' The timber withdrawal limit applies to every computed layout.
            Faxrk = min_(Faxrk, Fax_alfak)
        End If
        ' Calcolo resistente vite
        Select Case collegati
            Case tipoCollegati.PannelloLegno
                ' Member 1 is the panel. Panel type and d > 6 choose the formula, and the OSB and
                ' particle formulas use the panel thickness t1, which is still the input value
                ' here. The fibraGesso type is accepted only for 3.5 ≤ d ≤ 6.
                Select Case d
                    Case Is > 6
                        Select Case Pannello.tipoGenerale
                            Case cls_pannello.tipo_GenericoPannello.Compensato
                                fh1k = 0.11 * (1 - 0.01 * d) * Pannello.rk
                            Case cls_pannello.tipo_GenericoPannello.OSB, cls_pannello.tipo_GenericoPannello.particelle
                                fh1k = 50 * d ^ (-0.6) * t1 ^ 0.2
                            Case cls_pannello.tipo_GenericoPannello.fibraGesso
                                MsgBox("Pannello non omologato per questi diametri")
                                Return False
                        End Select
                    Case Else
                        Select Case Pannello.tipoGenerale ' d<= 6mm
                            Case cls_pannello.tipo_GenericoPannello.Compensato
                                fh1k = 0.11 * Pannello.rk * d ^ (-0.3)
                            Case cls_pannello.tipo_GenericoPannello.OSB
                                fh1k = 65 * d ^ (-0.7) * t1 ^ 0.1
                            Case cls_pannello.tipo_GenericoPannello.particelle
                                fh1k = 65 * d ^ (-0.7) * t1 ^ 0.1
                            Case cls_pannello.tipo_GenericoPannello.fibraGesso
                                If d < 3.5 Or d > 6 Then
                                    MsgBox("Diametro vite non omulogato 3,5 mm <= d <= 6 mm")
                                    Return False
                                Else
                                    fh1k = 7 * (d ^ -0.7) * (t1 ^ 0.9)
                                End If
                        End Select
                End Select
                ' The timber tip member uses 0.082·(1 − 0.01d)·ρ with predrilling or when d > 6,
                ' and 0.082·ρ·d^−0.3 when it is not predrilled and d ≤ 6. The angle divisor
                ' k90·sin² + cos² applies only when d > 6. For d = 8 and ρ = 420, fh0k ≈ 31.68,
                ' k90 = 1.47, and at 90° fh2k ≈ 21.55.
                If flagPreforo Then
                    Select Case d
                        Case Is > 6
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            Dim k90 As Single = 1.35 + 0.015 * d
                            fh2k = fh0k / (k90 * Math.Sin(a2) ^ 2 + Math.Cos(a2) ^ 2)
                        Case Else
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            fh2k = fh0k
                    End Select
                Else
                    Select Case d
                        Case Is > 6
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            Dim k90 As Single = 1.35 + 0.015 * d
                            fh2k = fh0k / (k90 * Math.Sin(a2) ^ 2 + Math.Cos(a2) ^ 2)
                        Case Else
                            ' For example, d = 5 and ρ = 420 give 0.082·420·5^−0.3 ≈ 21.3,
                            ' whatever the angle.
                            fh0k = 0.082 * Legno.rk * d ^ (-0.3)
                            fh2k = fh0k
                    End Select
                End If
            ' Here member 1 is the timber at angle a1, and member 2 is the panel, with the formula
            ' set by panel type and t2, the input panel thickness.
            Case tipoCollegati.LegnoPannelloLegno
                If flagPreforo Then
                    Select Case d
                        Case Is > 6
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            Dim k90 As Single = 1.35 + 0.015 * d
                            fh1k = fh0k / (k90 * Math.Sin(a1) ^ 2 + Math.Cos(a1) ^ 2)
                        Case Else
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            fh1k = fh0k
                    End Select
                Else
                    Select Case d
                        Case Is > 6
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            Dim k90 As Single = 1.35 + 0.015 * d
                            fh1k = fh0k / (k90 * Math.Sin(a1) ^ 2 + Math.Cos(a1) ^ 2)
                        Case Else
                            fh0k = 0.082 * Legno.rk * d ^ (-0.3)
                            fh1k = fh0k
                    End Select
                End If
                Select Case d
                    Case Is > 6
                        Select Case Pannello.tipoGenerale
                            Case cls_pannello.tipo_GenericoPannello.Compensato
                                fh2k = 0.11 * (1 - 0.01 * d) * Pannello.rk
                            Case cls_pannello.tipo_GenericoPannello.OSB, cls_pannello.tipo_GenericoPannello.particelle
                                fh2k = 50 * d ^ (-0.6) * t2 ^ 0.2
                            Case cls_pannello.tipo_GenericoPannello.fibraGesso
                                MsgBox("Pannello non omologato per questi diametri")
                                Return False
                        End Select
                    Case Else
                        Select Case Pannello.tipoGenerale ' d<= 6mm
                            Case cls_pannello.tipo_GenericoPannello.Compensato
                                fh2k = 0.11 * Pannello.rk * d ^ (-0.3)
                            Case cls_pannello.tipo_GenericoPannello.OSB
                                fh2k = 65 * d ^ (-0.7) * t2 ^ 0.1
                            Case cls_pannello.tipo_GenericoPannello.particelle
                                fh2k = 65 * d ^ (-0.7) * t2 ^ 0.1
                            Case cls_pannello.tipo_GenericoPannello.fibraGesso
                                If d < 3.5 Or d > 6 Then
                                    MsgBox("Diametro vite non omulogato 3,5 mm <= d <= 6 mm")
                                    Return False
                                Else
                                    fh2k = 7 * (d ^ -0.7) * (t2 ^ 0.9)
                                End If
                        End Select
                End Select
            ' Every other layout treats both members as timber at their own angles, even where one
            ' member is steel. The steel formulas then read only the timber member's value.
            Case Else
                If flagPreforo Then
                    Select Case d
                        Case Is > 6
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            Dim k90 As Single = 1.35 + 0.015 * d
                            fh1k = fh0k / (k90 * Math.Sin(a1) ^ 2 + Math.Cos(a1) ^ 2)
                            fh2k = fh0k / (k90 * Math.Sin(a2) ^ 2 + Math.Cos(a2) ^ 2)
                        Case Else
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            fh1k = fh0k
                            fh2k = fh0k
                    End Select
                Else
                    Select Case d
                        Case Is > 6
                            fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                            Dim k90 As Single = 1.35 + 0.015 * d
                            fh1k = fh0k / (k90 * Math.Sin(a1) ^ 2 + Math.Cos(a1) ^ 2)
                            fh2k = fh0k / (k90 * Math.Sin(a2) ^ 2 + Math.Cos(a2) ^ 2)
                        Case Else
                            fh0k = 0.082 * Legno.rk * d ^ (-0.3)
                            fh1k = fh0k
                            fh2k = fh0k
                    End Select
                End If
        End Select
        ' Calcolo resistenze
        Dim kfu As Single
        ' Both branches compute the same Myk = 1.8·d^−0.4·fuk·d³/6; only the d ≤ 6 branch keeps
        ' Wplb. For d = 6, kfu ≈ 0.879 and Myk ≈ 31.6·fuk.
        Select Case d
            Case Is > 6
                kfu = 1.8 / d ^ 0.4
                Me.Myk = kfu * Acciaio_viti.fuk * d ^ 3 / 6
            Case Else
                kfu = 1.8 / d ^ 0.4
                Me.Wplb = d ^ 3 / 6
                Me.Myk = kfu * Acciaio_viti.fuk * Me.Wplb
        End Select
        ' verifica connettore trazione pura
        aliquota_contributo = 1 ' semplificazione del procedimento smart ???
        'Calcola numero efficace
        Dim nef_1 As numeriEfficaci
        Dim nef_2 As numeriEfficaci
        ' Nef elemento 1
        nef_1 = NumeroEfficace(Me.a1DEG)
        If nef_1.ret = False Then
            Return False
        Else
            nef_2 = NumeroEfficace(Me.a2DEG)
            If nef_2.ret = False Then
                Return False
            Else
                nef1 = nef_1.nef
                nef2 = nef_2.nef
                nef = Math.Min(nef1, nef2)
                'Calcola distanze minime
                'elemento 1----------------------
                Dim dm_1 As distanze_minime
                ' The angle goes in radians and the member's material decides whether panel rules
                ' apply. Only a1 through a4c are copied to the fields.
                dm_1 = torna_distanze(Me.a1, Materiale_t1)
                da1_1 = dm_1.a1
                da2_1 = dm_1.a2
                da3f_1 = dm_1.a3f
                da3c_1 = dm_1.a3c
                da4f_1 = dm_1.a4f
                da4c_1 = dm_1.a4c
                ' ----------------------
                Dim dm_2 As distanze_minime
                dm_2 = torna_distanze(Me.a2, Materiale_t2)
                da1_2 = dm_2.a1
                da2_2 = dm_2.a2
                da3f_2 = dm_2.a3f
                da3c_2 = dm_2.a3c
                da4f_2 = dm_2.a4f
                da4c_2 = dm_2.a4c
                Return True

            End If
        End If
    End Function
    ''' <summary>
    ''' ret = False means the row spacing was rejected.
    ''' </summary>
    <Serializable>
    Public Structure numeriEfficaci
        Dim nef As Single
        Dim ret As Boolean
    End Structure
    ''' <summary>
    ''' Gives the effective number of screws in a row for one grain angle in degrees, and returns
    ''' nef = 1 for a single row. For d ≥ 6, nef = min(nf, nf^0.9·(df/13d)^0.25) along the grain and
    ''' rises linearly to nf at 90°. For example, nf = 4, df = 65 and d = 6 give about 3.33 at 0°
    ''' and 3.66 at 45°. For d &lt; 6, staggered rows keep nf; otherwise df is banded by multiples
    ''' of d.
    ''' </summary>
    Public Function NumeroEfficace(ang As Single) As numeriEfficaci
        ' IMPOSTO CONTAINER PER NUMERI EFFICACI E DISTANZE MINIME
        NumeroEfficace.ret = True
        If nf > 1 Then
            Dim contri As Single
            If flagPreforo Then 'PREFORATO
                ' This d ≥ 6 formula is the same as the non-predrilled one. Predrilling only
                ' changes the d < 6 spacing bands.
                If d >= 6 Then 'PER D >= 6 mm
                    Select Case ang
                        Case 0
                            NumeroEfficace.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ 0.25)
                        Case 90
                            NumeroEfficace.nef = nf
                        Case Else
                            NumeroEfficace.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ 0.25)
                            ' contri is the reduction at 0°. Adding back contri·ang/90
                            ' interpolates between the along-grain and across-grain values.
                            contri = nf - NumeroEfficace.nef
                            NumeroEfficace.nef = NumeroEfficace.nef + contri * ang / 90
                    End Select
                Else 'TUTTI GLI ALTRI
                    ' With staggered screws, no reduction is applied.
                    If flagSfalsatura Then
                        NumeroEfficace.nef = nf
                    Else
                        ' The first match wins, so the bands are df ≥ 14d, 10d to 14d, 7d to 10d
                        ' and 4d to 7d; below 4d the spacing is refused. nf = 3 with df = 8d gives
                        ' 3^0.7 ≈ 2.16.
                        Select Case df
                            Case Is >= 14 * d
                                NumeroEfficace.nef = nf ^ 1
                            Case Is >= 10 * d
                                NumeroEfficace.nef = nf ^ 0.85
                            Case Is >= 7 * d
                                NumeroEfficace.nef = nf ^ 0.7
                            Case Is >= 4 * d
                                NumeroEfficace.nef = nf ^ 0.5
                            Case Else
                                MsgBox("DISTANZA FRA ELEMENTI LUNGO FIBRA NON CONSENTITA")
                                NumeroEfficace.ret = False
                        End Select
                    End If
                End If
            Else 'NON PREFORATO
                If d >= 6 Then 'PER D >= 6 mm
                    Select Case ang
                        Case 0
                            NumeroEfficace.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ 0.25)
                        Case 90
                            NumeroEfficace.nef = nf
                        Case Else
                            NumeroEfficace.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ 0.25)
                            contri = nf - NumeroEfficace.nef
                            NumeroEfficace.nef = NumeroEfficace.nef + contri * ang / 90
                    End Select
                Else 'TUTTI GLI ALTRI
                    If flagSfalsatura Then
                        NumeroEfficace.nef = nf
                    Else
                        Select Case df
                            Case Is >= 14 * d
                                NumeroEfficace.nef = nf ^ 1
                            Case Is >= 10 * d
                                NumeroEfficace.nef = nf ^ 0.85
                            Case Is >= 7 * d
                                NumeroEfficace.nef = nf ^ 0.7
                            Case Else
                                ' Without predrilling a spacing below 7d is not allowed; ret =
                                ' False makes calcola_vite return False.
                                MsgBox("DISTANZA FRA ELEMENTI LUNGO FIBRA NON CONSENTITA SENZA PREFORTURA")
                                NumeroEfficace.ret = False
                        End Select
                    End If
                End If
            End If
        Else
            ' Any nf ≤ 1, including zero, gives nef = 1.
            NumeroEfficace.nef = 1
        End If
    End Function


    ''' <summary>
    ''' Returns minimum spacings for a grain angle in radians; it converts the angle to degrees for
    ''' range checks. Outside 0–360° every distance stays zero and responso is False. The formulas
    ''' depend on d ≤ 6 with or without predrilling (non-predrilled split at ρ 420) or d &gt; 6; a
    ''' panel member then gets its own adjustments. For example, with d = 4 at 90°, not predrilled
    ''' and ρ ≤ 420, a1 = a2 = 20.
    ''' </summary>
    Public Function torna_distanze(ang As Single, materiale As materiali) As distanze_minime ' materiale
        Dim angolo As Single
        angolo = ang * 180 / Math.PI
        If angolo < 0 Or angolo > 360 Then
            torna_distanze.responso = False
            Return torna_distanze
        Else
            torna_distanze.responso = True
        End If
        If d <= 6 Then
            If flagPreforo Then
                ' Predrilled with d ≤ 6, a1 = (4 + |cos|)d. For d = 5 along the grain this is 25.
                torna_distanze.a1 = (4 + Math.Abs(Math.Cos(ang))) * d
                torna_distanze.a2 = (3 + Math.Abs(Math.Sin(ang))) * d
                torna_distanze.a3f = (7 + 5 * Math.Abs(Math.Cos(ang))) * d 'teste filettate
                torna_distanze.a3c = 7 * d ' teste non filettate
                ' Below d = 5 the sine term in a4f has coefficient 2; from 5 up it is 4.
                If d < 5 Then
                    torna_distanze.a4f = (3 + 2 * Math.Abs(Math.Sin(ang))) * d
                Else
                    torna_distanze.a4f = (3 + 4 * Math.Abs(Math.Sin(ang))) * d
                End If
                torna_distanze.a4c = 3 * d
                ' Ranges share their end points and the first matching Case wins, so exactly 90°
                ' or 270° takes the loaded-end formula.
                Select Case angolo
                    Case 0 To 90, 270 To 360
                        torna_distanze.a3 = (7 + 5 * Math.Abs(Math.Cos(ang))) * d
                    Case 90 To 270
                        torna_distanze.a3 = 7 * d
                    Case Else
                        MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                        torna_distanze.responso = False
                End Select
                Select Case angolo
                    Case 0 To 180
                        If d < 5 Then
                            torna_distanze.a4 = (3 + 2 * Math.Abs(Math.Sin(ang))) * d
                        Else
                            torna_distanze.a4 = (3 + 4 * Math.Abs(Math.Sin(ang))) * d
                        End If
                    Case 180 To 360
                        torna_distanze.a4 = 3 * d
                    Case Else
                        MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                        torna_distanze.responso = False
                End Select
            ElseIf Not flagPreforo Then
                ' Without predrilling, ρ above 420 gives the larger multiples of d.
                If Legno.rk <= 420 Then
                    If d < 5 Then
                        torna_distanze.a1 = (5 + 5 * Math.Abs(Math.Cos(ang))) * d
                    Else
                        torna_distanze.a1 = (5 + 7 * Math.Abs(Math.Cos(ang))) * d
                    End If
                    torna_distanze.a2 = 5 * d
                    torna_distanze.a3f = (10 + 5 * Math.Abs(Math.Cos(ang))) * d 'teste filettate
                    torna_distanze.a3c = 10 * d ' teste non filettate
                    If d < 5 Then
                        torna_distanze.a4f = (5 + 2 * Math.Abs(Math.Sin(ang))) * d
                    Else
                        torna_distanze.a4f = (5 + 5 * Math.Abs(Math.Sin(ang))) * d
                    End If
                    torna_distanze.a4c = 5 * d
                    Select Case angolo
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = (10 + 5 * Math.Abs(Math.Cos(ang))) * d
                        Case 90 To 270
                            torna_distanze.a3 = 10 * d
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                    Select Case angolo
                        Case 0 To 180
                            If d < 5 Then
                                torna_distanze.a4 = (5 + 2 * Math.Abs(Math.Sin(ang))) * d
                            Else
                                torna_distanze.a4 = (5 + 5 * Math.Abs(Math.Sin(ang))) * d
                            End If
                        Case 180 To 360
                            torna_distanze.a4 = 5 * d
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                ElseIf Legno.rk > 420 Then
                    ' For example, d = 4 and ρ = 450 along the grain give a1 = (7 + 8)·4 = 60.
                    torna_distanze.a1 = (7 + 8 * Math.Abs(Math.Cos(ang))) * d
                    torna_distanze.a2 = 7 * d
                    torna_distanze.a3f = (15 + 5 * Math.Abs(Math.Cos(ang))) * d 'teste filettate
                    torna_distanze.a3c = 15 * d ' teste non filettate
                    If d < 5 Then
                        torna_distanze.a4f = (7 + 2 * Math.Abs(Math.Sin(ang))) * d
                    Else
                        torna_distanze.a4f = (7 + 5 * Math.Abs(Math.Sin(ang))) * d
                    End If
                    torna_distanze.a4c = 7 * d
                    Select Case angolo
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = (15 + 5 * Math.Abs(Math.Cos(ang))) * d
                        Case 90 To 270
                            torna_distanze.a3 = 15 * d
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                    Select Case angolo
                        Case 0 To 180
                            If d < 5 Then
                                torna_distanze.a4 = (7 + 2 * Math.Abs(Math.Sin(ang))) * d
                            Else
                                torna_distanze.a4 = (7 + 5 * Math.Abs(Math.Sin(ang))) * d
                            End If
                        Case 180 To 360
                            torna_distanze.a4 = 7 * d
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                End If
            End If
        ElseIf d > 6 Then
            ' For d > 6, predrilling and density do not matter. a3f = max(7d, 80), so d = 8 gives
            ' 80 and d = 12 gives 84.
            torna_distanze.a1 = (3 + 2 * Math.Abs(Math.Cos(ang))) * d
            torna_distanze.a2 = 3 * d
            ' teste filettate
            torna_distanze.a3f = Math.Max(7 * d, 80) ' ok
            ' Between 90° and 150° (or 210° and 270°), a3c scales with |sin|. For d = 8 at 120°
            ' this is max(24, 80·0.866) ≈ 69. Outside both ranges a3c keeps zero.
            Select Case angolo ' 9.33 (4)
                Case 90 To 150, 210 To 270 'ok
                    torna_distanze.a3c = Math.Max(3 * d, torna_distanze.a3f * Math.Abs(Math.Sin(ang)))
                Case 150 To 210
                    torna_distanze.a3c = 3 * d
            End Select
            ' teste non filettate 
            torna_distanze.a4f = Math.Max(3 * d, (2 + 2 * Math.Abs(Math.Sin(ang))) * d) ' ok
            torna_distanze.a4c = 3 * d
            Select Case angolo ' 9.33 (4)
                Case 0 To 90, 270 To 360 'ok
                    torna_distanze.a3 = Math.Max(7 * d, 80)
                Case 90 To 150, 210 To 270 'ok
                    torna_distanze.a3 = Math.Max(3 * d, Math.Abs(torna_distanze.a3f * Math.Sin(ang)))
                Case 150 To 210
                    torna_distanze.a3 = 3 * d
                Case Else
                    MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                    torna_distanze.responso = False
            End Select
            Select Case angolo ' 9.33 (4)
                Case 0 To 180
                    torna_distanze.a4 = Math.Max(3 * d, (2 + 2 * Math.Abs(Math.Sin(ang))) * d)
                Case 180 To 360
                    torna_distanze.a4 = 3 * d
                Case Else
                    MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                    torna_distanze.responso = False
            End Select
        End If
        ' These four are set the same way whatever the branch, but calcola_vite does not copy them
        ' to fields.
        torna_distanze.a5_90 = 4 * d
        torna_distanze.a6_90 = 4 * d ' elementezzo in C2
        torna_distanze.a5_0 = 4 * d ' non in normativa
        torna_distanze.a6_0 = 2.5 * d

        ' Panel members override the timber values. The fibraGesso type keeps a1 and a2 and uses
        ' fixed 7d and 4d end and edge values. Compensato cuts a1 and a2 to 85% and uses its own
        ' cosine and sine formulas. Other panels cut a1 and a2 to 85% and keep the timber end and
        ' edge values. In each case a3 and a4 are re-picked from the f/c pair by angle.
        If materiale = materiali.pannello Then
            Select Case Pannello.tipoGenerale
                Case cls_pannello.tipo_GenericoPannello.fibraGesso
                    ' elemento1
                    torna_distanze.a1 = torna_distanze.a1
                    torna_distanze.a2 = torna_distanze.a2
                    torna_distanze.a3f = 7 * d
                    torna_distanze.a3c = 4 * d
                    torna_distanze.a4f = 7 * d
                    torna_distanze.a4c = 4 * d
                    Select Case angolo
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = torna_distanze.a3f 'teste filettate
                        Case 90 To 270
                            torna_distanze.a3 = torna_distanze.a3c ' teste non filettate
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                    Select Case angolo
                        Case 0 To 180
                            ' filettate
                            torna_distanze.a4 = torna_distanze.a4f
                        Case 180 To 360
                            ' non filettate
                            torna_distanze.a4 = torna_distanze.a4c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                Case cls_pannello.tipo_GenericoPannello.Compensato
                    ' elemento1
                    torna_distanze.a1 = torna_distanze.a1 * 0.85
                    torna_distanze.a2 = torna_distanze.a2 * 0.85
                    torna_distanze.a3f = (4 + 3 * Math.Abs(Math.Cos(ang))) * d
                    torna_distanze.a3c = 3 * d
                    torna_distanze.a4f = (4 + 3 * Math.Abs(Math.Sin(ang))) * d
                    torna_distanze.a4c = 3 * d
                    Select Case angolo
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = torna_distanze.a3f 'teste filettate
                        Case 90 To 270
                            torna_distanze.a3 = torna_distanze.a3c ' teste non filettate
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                    Select Case angolo
                        Case 0 To 180
                            ' filettate
                            torna_distanze.a4 = torna_distanze.a4f
                        Case 180 To 360
                            ' non filettate
                            torna_distanze.a4 = torna_distanze.a4c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                Case Else
                    torna_distanze.a1 = torna_distanze.a1 * 0.85
                    torna_distanze.a2 = torna_distanze.a2 * 0.85
                    torna_distanze.a3f = torna_distanze.a3f 'teste filettate
                    torna_distanze.a3c = torna_distanze.a3c ' teste non filettate
                    torna_distanze.a4f = torna_distanze.a4f 'teste filettate
                    torna_distanze.a4c = torna_distanze.a4c ' teste non filettate
                    Select Case angolo
                        Case 0 To 90, 270 To 360
                            torna_distanze.a3 = torna_distanze.a3f 'teste filettate
                        Case 90 To 270
                            torna_distanze.a3 = torna_distanze.a3c ' teste non filettate
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                    Select Case angolo
                        Case 0 To 180
                            ' filettate
                            torna_distanze.a4 = torna_distanze.a4f
                        Case 180 To 360
                            ' non filettate
                            torna_distanze.a4 = torna_distanze.a4c
                        Case Else
                            MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                            torna_distanze.responso = False
                    End Select
                End Select
        End If
    End Function

    ''' <summary>
    ''' Builds the failure-mode capacities for the layout from fh1k, fh2k, Myk and the penetration
    ''' values t1 and t2 left by calcola_vite. It takes the governing member from the smallest
    ''' positive mode, adds the tension contribution, and converts the result to design values per
    ''' plane, per screw and for the group. This needs calcola_vite to have succeeded.
    ''' </summary>
    Private Sub Calcola_resistenze(kmod_ As Single)
        '
        beta = fh2k / fh1k
        ' Taglio singolo nel caso malto 
        'NB non come in malto
        Dim ks1 As Single = 1 ' valori inseriti dall utente
        ' Slots set to 0 below count as absent, because MinOverZero skips values that are not
        ' positive.
        ReDim Fvrk(6)
        Select Case collegati
            ' Single shear has six modes: embedment in member 1 and in member 2, a mixed embedment
            ' mode, two modes with one hinge, and one with two hinges. The mixed modes are tagged
            ' with the thinner member via tornaNumeroMinSp.
            Case tipoCollegati.LegnoLegno, tipoCollegati.PannelloLegno

                Fvrk(1).g = fh1k * t1 * d
                Fvrk(2).g = fh2k * t2 * d
                Fvrk(3).g = (fh1k * t1 * d) / (1 + beta) * (Math.Sqrt(beta + 2 * beta ^ 2 * (1 + t2 / t1 + (t2 / t1) ^ 2) + beta ^ 3 * (t2 / t1) ^ 2) - beta * (1 + t2 / t1))
                Fvrk(4).g = 1.05 * (fh1k * t1 * d) / (2 + beta) * (Math.Sqrt(2 * beta * (1 + beta) + (4 * beta * (2 + beta) * Myk) / (fh1k * d * t1 ^ 2)) - beta)
                Fvrk(5).g = 1.05 * (fh1k * t2 * d) / (1 + 2 * beta) * (Math.Sqrt(2 * beta ^ 2 * (1 + beta) + (4 * beta * (1 + 2 * beta) * Myk) / (fh1k * d * t2 ^ 2)) - beta)
                Fvrk(6).g = 1.15 * Math.Sqrt(2 * beta / (1 + beta)) * Math.Sqrt(2 * Myk * fh1k * d)

                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(4).elemento = 1
                Fvrk(5).elemento = 2
                Fvrk(6).elemento = tornaNumeroMinSp(t1, t2)

                nTagli = 1

            ' Double-shear timber layouts: t1 is the outer member and t2 the middle one, so the
            ' middle embedment is halved. Slots 5 and 6 are zeroed so that they cannot govern.
            Case tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                Fvrk(1).g = fh1k * t1 * d
                Fvrk(2).g = 0.5 * fh2k * t2 * d
                ' Parte centrale
                Fvrk(3).g = 1.05 * (fh1k * t1 * d) / (2 + beta) * (Math.Sqrt(2 * beta * (1 + beta) + (4 * beta * (2 + beta) * Myk) / (fh1k * d * t1 ^ 2)) - beta)
                Fvrk(4).g = 1.15 * Math.Sqrt(2 * beta / (1 + beta)) * Math.Sqrt(2 * Myk * fh1k * d)

                Fvrk(5).g = 0
                Fvrk(6).g = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0

                nTagli = 2


            ' A plate thinner than 0.5d uses the thin-plate pair of modes; otherwise the
            ' thick-plate trio applies. For d = 8 the threshold is 4.
            Case tipoCollegati.AcciaioLegno ' Singolo taglio (formule 8.12 - 
                nTagli = 1
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).g = 0.4 * fh1k * t1 * d
                    Fvrk(2).g = 1.15 * Math.Sqrt(2 * Myk * fh1k * d)
                    Fvrk(3).g = 0
                    Fvrk(4).g = 0
                    Fvrk(5).g = 0
                    Fvrk(6).g = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).g = (fh1k * t1 * d)
                    Fvrk(2).g = fh1k * t1 * d * (Math.Sqrt(2 + (4 * Myk) / (fh1k * d * t1 ^ 2)) - 1)
                    Fvrk(3).g = 2.3 * Math.Sqrt((Myk * fh1k * d))
                    Fvrk(4).g = 0
                    Fvrk(5).g = 0
                    Fvrk(6).g = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 1
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If


            Case tipoCollegati.LegnoAcciaioLegno ' Due tagli ( formule 8.6, 8.8, 8.13)
                Fvrk(1).g = (fh1k * t1 * d)
                Fvrk(2).g = fh1k * t1 * d * (Math.Sqrt(2 + (4 * Myk) / (fh1k * d * t1 ^ 2)) - 1)
                Fvrk(3).g = 2.3 * Math.Sqrt((Myk * fh1k * d))
                Fvrk(4).g = 0
                Fvrk(5).g = 0
                Fvrk(6).g = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 1
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = 0
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                nTagli = 2

            Case tipoCollegati.AcciaioLegnoAcciaio ' Doppio taglio (formule 8.6 e 8.8)
                nTagli = 1
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).g = 0.5 * fh2k * t2 * d
                    Fvrk(2).g = 1.15 * Math.Sqrt(2 * Myk * fh2k * d)
                    Fvrk(3).g = 0
                    Fvrk(4).g = 0
                    Fvrk(5).g = 0
                    Fvrk(6).g = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0

                Else
                    Fvrk(1).g = 0.5 * fh2k * t2 * d
                    Fvrk(2).g = 2.3 * Math.Sqrt(Myk * fh2k * d)
                    Fvrk(3).g = 0
                    Fvrk(4).g = 0
                    Fvrk(5).g = 0
                    Fvrk(6).g = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If
        End Select
        'calcola parte flessione
        Dim elementoMin As Short = MinOverZero(Fvrk).elemento
        Dim ang As Single
        ' ang is in radians because a1 and a2 are.
        If elementoMin = 1 Then
            ang = Me.a1
        ElseIf elementoMin = 2 Then
            ang = Me.a2
        Else

        End If

        Dim cosRidotto As Single = Math.Cos(ang) * Me.nef / Me.nf
        Dim seno As Single = Math.Sin(ang)

        Dim riduzioneGruppo As Single = cosRidotto * Math.Cos(ang) + seno * Math.Sin(ang)

        ' Rounded into a Long when assigned.
        Dim FvrkMinimo As Long = MinOverZero(Fvrk).g
        FvrkMinimo = FvrkMinimo * ks1

        ' For example, Faxrk = 2000 lets any mode gain at most 500.
        Me.contributo_trazione = Me.Faxrk / 4

        Dim contributo As Long
        If FvrkMinimo * aliquota_contributo > contributo_trazione Then
            contributo = contributo_trazione
        Else
            contributo = FvrkMinimo * aliquota_contributo
        End If
        'MINIMO SINGOLO CONNETTORE
        Select Case collegati
            Case tipoCollegati.LegnoLegno, tipoCollegati.LegnoLegnoLegno, tipoCollegati.PannelloLegno, tipoCollegati.PannelloLegnoPannello, tipoCollegati.LegnoPannelloLegno
                ' Modes 1 and 2 are pure embedment and get no increment; only modes 3 to 6 do.
                ' elementoMin and FvrkMinimo above were taken from the values before these
                ' increments.
                If Fvrk(3).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(3).g += contributo_trazione
                Else
                    ' With aliquota 1 a small mode doubles. Mode 4 = 300 under a cap of 500
                    ' becomes 600, while mode 3 = 1800 becomes 2300.
                    Fvrk(3).g += Fvrk(3).g * aliquota_contributo
                End If
                If Fvrk(4).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(4).g += contributo_trazione
                Else
                    Fvrk(4).g += Fvrk(4).g * aliquota_contributo
                End If
                If Fvrk(5).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(5).g += contributo_trazione
                Else
                    Fvrk(5).g += Fvrk(5).g * aliquota_contributo
                End If
                If Fvrk(6).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(6).g += contributo_trazione
                Else
                    Fvrk(6).g += Fvrk(6).g * aliquota_contributo
                End If


            ' For steel layouts only mode 1 gets no increment. Zeroed slots stay zero because the
            ' else branch adds 0.
            Case tipoCollegati.AcciaioLegno, tipoCollegati.AcciaioLegnoAcciaio, tipoCollegati.LegnoAcciaioLegno
                If Fvrk(2).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(2).g += contributo_trazione
                Else
                    Fvrk(2).g += Fvrk(2).g * aliquota_contributo
                End If
                If Fvrk(3).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(3).g += contributo_trazione
                Else
                    Fvrk(3).g += Fvrk(3).g * aliquota_contributo
                End If
                If Fvrk(4).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(4).g += contributo_trazione
                Else
                    Fvrk(4).g += Fvrk(4).g * aliquota_contributo
                End If
                If Fvrk(5).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(5).g += contributo_trazione
                Else
                    Fvrk(5).g += Fvrk(5).g * aliquota_contributo
                End If
                If Fvrk(6).g * aliquota_contributo > contributo_trazione Then
                    Fvrk(6).g += contributo_trazione
                Else
                    Fvrk(6).g += Fvrk(6).g * aliquota_contributo
                End If

        End Select

        ' Taken again after the increments, so it can come from a different mode than the one that
        ' set elementoMin.
        FvarkMin = MinOverZero(Fvrk).g
        FvarkMin = (FvarkMin * ks1)
        ' For example, FvarkMin 2300, kmod 0.8 and γ 1.5 give 1226.67, stored as 1227.
        Fvrd = FvarkMin * kmod_ / gammaMlegno

        ' Double-shear layouts count the design value twice.
        FconnRd = Fvrd * nTagli


        ' FconnRd is scaled by nef/nf·cos² + sin² of the governing angle, since
        ' cosRidotto·cos + seno·sin reduces to that. The factor is nef/nf along the
        ' grain and 1 across it. With nef/nf = 0.8 and FconnRd = 800 along the grain, one screw
        ' counts for 640.
        FvrdtotConn = (FconnRd * riduzioneGruppo)
        ' All nf·nc screws are counted here because the nef/nf reduction already sits in
        ' riduzioneGruppo. For example, 640 × 2 columns × 4 rows gives 5120.
        Fvrdtot = (FvrdtotConn * nc * nf)
        If fase_debug Then
            Debug.WriteLine("")
            Debug.WriteLine("")
            Debug.WriteLine("a1 = " & a1.ToString)
            Debug.WriteLine("a2 = " & a2.ToString)
            Debug.WriteLine("fuk chiodi = " & Acciaio_viti.fuk.ToString)
            Debug.WriteLine("aliquota contributo = " & aliquota_contributo.ToString)
            Debug.WriteLine("beta = " & beta.ToString)
            Debug.WriteLine("collegati = " & collegati.ToString)
            Debug.WriteLine("contributo_trazione = " & contributo_trazione.ToString)
            Debug.WriteLine("d = " & d.ToString)
            Debug.WriteLine("dc = " & dc.ToString)
            Debug.WriteLine("df = " & df.ToString)
            Debug.WriteLine("dh = " & dh.ToString)
            Debug.WriteLine("estrazione = " & estrazione.ToString)
            Debug.WriteLine("Faxak = " & Faxak.ToString)
            Debug.WriteLine("Faxk = " & Faxk.ToString)
            Debug.WriteLine("Faxrk = " & Faxrk.ToString)
            Debug.WriteLine("FconnRd = " & FconnRd.ToString)
            Debug.WriteLine("ferramenta = " & ferramenta.ToString)
            Debug.WriteLine("fh0k = " & fh0k.ToString)
            Debug.WriteLine("fh1k = " & fh1k.ToString)
            Debug.WriteLine("fh2k = " & fh2k.ToString)
            Debug.WriteLine("Fheadk = " & Fheadk.ToString)
            Debug.WriteLine("flagEstrazione = " & flagEstrazione.ToString)
            Debug.WriteLine("flagPreforo = " & flagPreforo.ToString)
            Debug.WriteLine("flagSfalsatura = " & flagSfalsatura.ToString)
            Debug.WriteLine("FvarkMin = " & FvarkMin.ToString)
            Debug.WriteLine("fvrd = " & Fvrd.ToString)
            Debug.WriteLine("Fvrdtot = " & Fvrdtot.ToString)
            Debug.WriteLine("Fvrk 1 = " & Fvrk(1).g.ToString)
            Debug.WriteLine("Fvrk 2 = " & Fvrk(2).g.ToString)
            Debug.WriteLine("Fvrk 3 = " & Fvrk(3).g.ToString)
            Debug.WriteLine("Fvrk 4 = " & Fvrk(4).g.ToString)
            Debug.WriteLine("Fvrk 5 = " & Fvrk(5).g.ToString)
            Debug.WriteLine("Fvrk 6 = " & Fvrk(6).g.ToString)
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
    ''' Returns the smallest positive capacity among slots 1 to UBound, together with its member
    ''' tag. It starts from slot 1 as is, so slot 1 is returned even when it is 0 or negative,
    ''' unless a later positive value is smaller. For example, slots 500, 0, 300, 0, 0, 0 give 300.
    ''' The parameter d hides the diameter field inside this function.
    ''' </summary>
    Public Function MinOverZero(d() As resistenza) As resistenza
        Dim min As resistenza = d(1) ' come minimo metto il pimo valore
        For i = 2 To UBound(d)
            If min.g > d(i).g And d(i).g > 0 Then
                min.g = d(i).g
                min.elemento = d(i).elemento
            End If
        Next
        Return min
    End Function
    ''' <summary>
    ''' On a tie, or when either argument is NaN, the comparison is False and b is returned.
    ''' </summary>
    Public Function min_(a As Single, b As Single) As Single
        If a < b Then
            Return a
        Else
            Return b
        End If
    End Function
    ''' <summary>
    ''' As in min_, a tie or NaN returns b.
    ''' </summary>
    Public Function max_(a As Single, b As Single) As Single
        If a > b Then
            Return a
        Else
            Return b
        End If
    End Function
    ''' <summary>
    ''' Returns 1 when the first thickness is smaller or the two are equal, and 2 only when the
    ''' second is strictly smaller. The untyped parameters are compared at run time.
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
    <Serializable>
    Public Enum tipoFerramenta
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
    ''' Numbering starts at 1, so a zero collegati matches no Case and leaves every layout-dependent
    ''' field at its default.
    ''' </summary>
    <Serializable>
    Public Enum tipoCollegati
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
    ''' legno = 1, acciaio = 2 and pannello = 3. torna_distanze applies panel spacings only for
    ''' pannello.
    ''' </summary>
    <Serializable>
    Public Enum materiali
        legno = 1
        acciaio
        pannello
    End Enum
End Class
