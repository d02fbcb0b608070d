' Computes the design shear capacity of a bolted joint whose members may be timber, steel plate or
' wood-based panel. The constructor loads the timber, bolt-steel and panel properties and clamps
' the member thicknesses to the bolt length. It then records each member's material and density
' and calls calcola_bullone for washer pull-through, embedment strengths, yield moment, effective
' bolt counts and minimum spacings. Those values go to Resistenze.CalcolaResistenze, whose results
' are copied back into the public fields. Calcola_resistenze computes the same kinds of result
' inside the class, and every step reads and writes the shared public fields, so the order of
' calls matters.
Imports System.Math
Imports System.Windows.Forms

Public Class cls_bullone

    ''' <summary>
    ''' Material of a member; the constructor gives t1 and t2 one of these each.
    ''' </summary>
    Public Enum materiali
        legno = 1
        acciaio = 2
        pannello = 3
    End Enum
    ''' <summary>
    ''' When True, Calcola_resistenze writes its inputs and results to the debug output.
    ''' </summary>
    Public fase_debug As Boolean = False
    Public gammaMlegno As Single
    Public calcoloOk As Boolean
    Public flagAngGraf As Boolean

    Public collegati As Comuni.tipoCollegati
    ''' <summary>
    ''' Thicknesses as entered; t1 and t2 start from these and the constructor shortens them when
    ''' they do not fit in lh.
    ''' </summary>
    Public tIN1, tIN2 As Integer
    Public Legno As cls_GL
    Public Acciaio_bulloni As cls_S
    Public Pannello As cls_pannello
    Public d As Single
    Public lh As Integer
    Public dh As Integer
    Public ferramenta As tipoFerramenta
    ''' <summary>
    ''' a1 and a2 are in radians, since Sin and Cos use them directly; a1DEG and a2DEG hold the same
    ''' angles in degrees for NumeroEfficace.
    ''' </summary>
    Public a1 As Single
    Public a1DEG As Single
    Public a2 As Single
    Public a2DEG As Single
    Public nf As Short
    Public df As Single
    Public nc As Short
    Public dc As Single

    ''' <summary>
    ''' calcola_bullone overwrites drond: it caps it at 4·d for a washer, or derives it from the
    ''' plate thickness for a plate.
    ''' </summary>
    Public drond As Integer
    Public contrasto As tipoContrasto
    Public spPia As Integer
    Public Enum tipoContrasto
        rondella = 1
        piastra = 2
    End Enum
    Public Enum tipoFerramenta
        ChiodoLiscio = 0
        ChiodoAderenzaMigliorata = 1
        PernoAcciaio = 2
        Bullone = 3
        vite = 4
        Cambretta = 5
        BulloneCalibrato = 6
        BarraIncollata = 7
    End Enum

    Public beta As Single
    ''' <summary>
    ''' Effective thicknesses used in every formula, after the constructor clamps tIN1 and tIN2 to
    ''' lh.
    ''' </summary>
    Public t1, t2 As Integer
    Public spessore_acciaio As Integer
    Public spessore_pannello As Integer
    Public tef As Single


    Public Materiale_t1 As materiali
    Public Materiale_t2 As materiali
    Public MassaVolumetrica_t1 As Single
    Public MassaVolumetrica_t2 As Single


    Public Faxrk As Single  'Pull-through failure of washers or nail head of predrilled connectors [N]
    Public Faxk As Single   'Withdrawal capacity of threaded nail [N]
    Public Fheadk As Single 'Pull-trough strength of nail head [N]
    Public Faxak As Single  'Maximum withdrawal or pull-through strength for threaded nails [N]

    Public fh1k As Single   'Embedment strength of wooden element t1 [N/mm2]
    Public fh2k As Single   'Embedment strength of wooden element t2 [N/mm2]
    Public fh0k As Single   'Embedment strength on screw axis direction [N/mm2]

    Public Myk As Single    'Characteristic yield moment of a fastener [N*mm]
    Public Wplb As Single   'Parametro [N/mm]

    ''' <summary>
    ''' Failure-mode capacities at indices 1 to 6; index 0 is never filled and MinOverZero skips it.
    ''' Each entry's elemento says which member (1 or 2) governs that mode.
    ''' </summary>
    Public Fvrk() As Comuni.resistenza
    Public FvarkMin As Single
    Public FvrdtC() As Single
    Public Fvrd As Long
    Public FconnRd As Long
    Public FvrdtotConn As Long
    Public Fvrdtot As Long
    Public Fad As Single
    Public Faktot As Single
    Public FadTot As Single

    ''' <summary>
    ''' nef1 and nef2 are the effective counts along a row for the two members' angles; nef is the
    ''' smaller of them and nefe the plain count nf·nc.
    ''' </summary>
    Public nef1 As Single
    Public nef2 As Single
    Public nef As Single
    Public nefe As Single

    Public nTagli As Integer
    Public nSezioniResistenti As Short

    ''' <summary>
    ''' Minimum spacings and edge distances in mm, copied from torna_distanze: suffix _1 uses angle
    ''' a1 and suffix _2 uses angle a2.
    ''' </summary>
    Public da1_1, da2_1, da3f_1, da3c_1, da4f_1, da4c_1 As Integer
    Public da1_2, da2_2, da3f_2, da3c_2, da4f_2, da4c_2 As Integer
    Public da5_90, da6_90 As Integer
    Public da5_0, da6_0 As Integer
    ''' <summary>
    ''' contributo_trazione is the axial pull-through share that may be added to a mode;
    ''' aliquota_contributo is the fraction of the mode's own capacity that bounds that share.
    ''' </summary>
    Public contributo_trazione As Single
    Public aliquota_contributo As Single


    ''' <summary>
    ''' Builds the material objects, stores the geometry, fits the thicknesses and runs the whole
    ''' calculation. When a check fails it returns early and the result fields keep their defaults.
    ''' Integer and Short fields receive the Single arguments by implicit conversion, which rounds.
    ''' </summary>
    Public Sub New(ByVal d_ As Single, ByVal lh_ As Single, ByVal dh_ As Single, ByVal collegati_ As Comuni.tipoCollegati, ByVal tIN1_ As Single, ByVal tIN2_ As Single, ByVal nf_ As Single, ByVal nc_ As Single, ByVal df_ As Single, ByVal dc_ As Single, ByVal id As cls_GL.classe, ByVal idS As cls_S.classe, ByVal kmod_ As Single, ByVal a1_ As Single, ByVal a2_ As Single, ByVal contr As tipoContrasto, ByVal sp As Single, Optional ByVal GM As Single = 1.5, Optional ByVal idp As cls_pannello.tipo_pannello = cls_pannello.tipo_pannello.CompensatoTipo1, Optional ByVal rkpann As Single = 0, Optional ByVal drond_ As Single = 0)

        Legno = New cls_GL
        Legno.parametri_classe(id)

        Acciaio_bulloni = New cls_S
        Acciaio_bulloni.parametri_classe(idS)
        Pannello = New cls_pannello(rkpann)
        Pannello.parametri_classe(idp)

        gammaMlegno = GM        'fattore parziale per il legno
        d = d_                  'Diametro del connettore
        lh = lh_                'Spessore legno
        dh = dh_                'Diametro del foro legno

        collegati = collegati_  'Tipologia di elementi collegati con connettore

        tIN1 = tIN1_
        tIN2 = tIN2_
        t1 = tIN1                      'Spessore laterale legno [mm]
        t2 = tIN2                      'Spessore laterale legno [mm]
        nf = nf_                'Numero di file
        nc = nc_                'Numero di colonne
        df = df_                'Distanza tra le file
        dc = dc_                'Distanza tra le colonne
        a1 = a1_                'Angolo formato tra la direzione della fibratura e la direzione della forza
        a2 = a2_                'Angolo formato tra la direzione della fibratura e la direzione della forza
        a1DEG = a1_ * 180 / Math.PI
        a2DEG = a2_ * 180 / Math.PI

        contrasto = contr       'Tipo di piastra in acciaio
        spPia = sp              'Spessore della piastra
        drond = drond_          'Diametro della rondella

        ' Clamps the thicknesses when their total exceeds the bolt length lh. Example for
        ' LegnoAcciaioLegno with lh = 100, tIN1 = 50, tIN2 = 10: 50·2 + 10 = 110 exceeds 100, so
        ' t1 becomes (100 − 10)/2 = 45 and the central plate keeps 10.
        Select Case collegati
            Case Comuni.tipoCollegati.AcciaioLegno
                'Ultimo elemento deve essere acciao (specificare anche lo spessore)
                If (tIN1 + tIN2) > lh Then t1 = lh - t2 : t2 = tIN2
            Case Comuni.tipoCollegati.AcciaioLegnoAcciaio
                'Ultimo elemento e primo elemnto sono in acciao (specificare gli spessori)
                If (tIN1 * 2 + tIN2) > lh Then MessageBox.Show("Il bullone deve essere lungo quanto la somma degli spessori (" & (tIN1 * 2 + tIN2).ToString & ")", "", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
                '----------------------------------------------------------------------------------------------
            Case Comuni.tipoCollegati.LegnoAcciaioLegno
                'Spessore del secondo elemento in acciao (specificare lo spessore)
                If (tIN1 * 2 + tIN2) > lh Then t1 = (lh - t2) / 2 : t2 = tIN2
            Case Comuni.tipoCollegati.LegnoLegno
                'Primo e ultimo elemento in legno 
                If (tIN1 + tIN2) > lh Then
                    If t1 < lh / 2 Then
                        t2 = lh - t1
                    ElseIf t2 < lh / 2 Then
                        t1 = lh - t2
                    Else
                        t1 = lh / 2
                        t2 = lh / 2
                    End If
                End If

                '------------------------------------------------------------------------------
            Case Comuni.tipoCollegati.LegnoLegnoLegno, Comuni.tipoCollegati.LegnoPannelloLegno
                'Specificare lo spessore del secondo elemento (centrale)
                If (tIN1 * 2 + tIN2) > lh Then t1 = (lh - t2) / 2 : t2 = tIN2

            Case Comuni.tipoCollegati.PannelloLegno
                'Pannellp che non viene perforato dal connettore
                If (tIN1 + tIN2) > lh Then t1 = lh - t2 : t2 = tIN2

            Case Comuni.tipoCollegati.PannelloLegnoPannello
                'Pannello centrale che non viene perforato dal connettore (specificare lo spessore del pannello centrale)
                If (tIN1 * 2 + tIN2) > lh Then MessageBox.Show("Il bulllone deve essere lungo quanto la somma degli elementi collegati", "", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        End Select

        ' Records the material of t1 and t2 and the characteristic density used for embedment,
        ' which is 0 for steel. It also sets which thickness is the steel or panel one;
        ' spessore_acciaio is later passed to the resistance routine.
        Select Case collegati
            Case Comuni.tipoCollegati.LegnoLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.legno

                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = Legno.rk

                spessore_acciaio = 0
                spessore_pannello = 0

            Case Comuni.tipoCollegati.AcciaioLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.acciaio
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = 0

                spessore_acciaio = t2
                spessore_pannello = 0

            Case Comuni.tipoCollegati.LegnoLegnoLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = Legno.rk

                spessore_acciaio = 0
                spessore_pannello = 0

            Case Comuni.tipoCollegati.AcciaioLegnoAcciaio
                Materiale_t1 = materiali.acciaio
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = 0
                MassaVolumetrica_t2 = Legno.rk

                spessore_acciaio = t1
                spessore_pannello = 0

            Case Comuni.tipoCollegati.LegnoAcciaioLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.acciaio
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = 0

                spessore_acciaio = t2
                spessore_pannello = 0

            Case Comuni.tipoCollegati.PannelloLegno
                Materiale_t1 = materiali.pannello
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Pannello.rk
                MassaVolumetrica_t2 = Legno.rk

                spessore_acciaio = 0
                spessore_pannello = t1

            Case Comuni.tipoCollegati.PannelloLegnoPannello
                Materiale_t1 = materiali.pannello
                Materiale_t2 = materiali.legno
                MassaVolumetrica_t1 = Pannello.rk
                MassaVolumetrica_t2 = Legno.rk

                spessore_acciaio = 0
                spessore_pannello = t1

            Case Comuni.tipoCollegati.LegnoPannelloLegno
                Materiale_t1 = materiali.legno
                Materiale_t2 = materiali.pannello
                MassaVolumetrica_t1 = Legno.rk
                MassaVolumetrica_t2 = Pannello.rk

                spessore_acciaio = 0
                spessore_pannello = t2
        End Select


        ' calcola_bullone must run first: it fills fh1k, fh2k, Myk, Faxrk, nef, nefe and
        ' aliquota_contributo, which the resistance call reads. A False result stops here and no
        ' resistances are computed.
        If calcola_bullone() = False Then Exit Sub
        ' Every output of the shared resistance routine is copied into this object's fields, so
        ' callers read the results from here.
        With Resistenze.CalcolaResistenze(fh1k, fh2k, ferramenta, collegati_, t1, t2, d, Myk, spessore_acciaio, Faxrk, a1, a2, nef, nefe, nf, nc, aliquota_contributo, gammaMlegno, kmod_, False)
            beta = .beta
            contributo_trazione = .contributo_trazione
            Fad = .Fad
            FadTot = .FadTot
            Faktot = .Faktot
            FconnRd = .FconnRd
            FvarkMin = .FvarkMin
            Fvrd = .Fvrd
            FvrdtC = .FvrdtC
            Fvrdtot = .Fvrdtot
            FvrdtotConn = .FvrdtotConn
            Fvrk = .Fvrk
            nSezioniResistenti = .nSezioniResistenti
            nTagli = .nTagli
        End With
    End Sub
    ''' <summary>
    ''' Derives the per-bolt inputs in order: washer or plate bearing, embedment strength per
    ''' member, bolt yield moment, effective counts and minimum spacings. Returns False when the
    ''' washer is too small, the plate thickness is not positive or the panel type is not allowed;
    ''' the washer and panel cases show a message first.
    ''' </summary>
    Private Function calcola_bullone() As Boolean
        Dim Aimp As Single
        ' Aimp is the annular bearing area under the washer or plate, the outer circle minus the
        ' hole of diameter d. With any other contrasto Aimp stays 0, and so does Faxrk.
        If contrasto = tipoContrasto.rondella Then
            If drond <= d Then MsgBox("Inserire diametro rondella") : Return False
            ' A washer wider than 4·d counts only as 4·d; a washer at or below d is refused.
            If drond > 4 * d Then
                drond = 4 * d
                Aimp = 3.1415 * (drond ^ 2 / 4 - d ^ 2 / 4)
            Else
                Aimp = 3.1415 * (drond ^ 2 / 4 - d ^ 2 / 4)
            End If
        ElseIf contrasto = tipoContrasto.piastra Then
            If spPia <= 0 Then Return False
            ' Example: spPia = 3 and d = 12 give drond = min(36, 48) = 36, so Aimp = 3.1415·(324 −
            ' 36), about 905 mm².
            drond = min_(12 * spPia, 4 * d)
            Aimp = 3.1415 * (drond ^ 2 / 4 - d ^ 2 / 4)
        End If
        ' Pull-through capacity: the bearing area times three times the timber's compression
        ' strength perpendicular to the grain.
        Faxrk = Aimp * Legno.fc90k * 3
        '--------------------------------------------------------------------------------------------------
        Select Case collegati
            ' The panel is member 1: its embedment comes from its own density (plywood) or from d
            ' and t1 (OSB, particle board), and the timber member 2 uses angle a2. tipoGenerale
            ' values not listed here leave fh1k unchanged.
            Case Comuni.tipoCollegati.PannelloLegno, Comuni.tipoCollegati.PannelloLegnoPannello
                '----------------------------------------
                '   |.rezzo| sul lato del Pannello: 
                '----------------------------------------
                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        fh1k = 0.11 * (1 - 0.01 * d) * Pannello.rk
                    Case cls_pannello.tipo_GenericoPannello.OSB, cls_pannello.tipo_GenericoPannello.particelle
                        fh1k = 50 * d ^ (-0.6) * t1 ^ (0.2)
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        MsgBox("Pannello non omologato per questi connettori")
                        Return False
                End Select

                ' Timber embedment parallel to the grain, reduced by the angle through K90.
                ' Example: d = 12 and rk = 350 give fh0k = 0.082·0.88·350 = 25.26 and K90 = 1.53.
                ' At 90 degrees fh = 25.26/1.53, about 16.5, and at 0 degrees fh = fh0k.
                fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                Dim K90 As Single = 1.35 + 0.015 * d

                fh2k = fh0k / (K90 * Sin(a2) ^ 2 + Cos(a2) ^ 2)
            ' Same as the case above, but the panel is member 2, so the OSB formula uses t2.
            Case Comuni.tipoCollegati.LegnoPannelloLegno
                '----------------------------------------
                '   |.rezzo| sul lato del Pannello: 
                '----------------------------------------
                fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                Dim K90 As Single = 1.35 + 0.015 * d
                fh1k = fh0k / (K90 * Sin(a1) ^ 2 + Cos(a1) ^ 2)
                Select Case Pannello.tipoGenerale
                    Case cls_pannello.tipo_GenericoPannello.Compensato
                        fh2k = 0.11 * (1 - 0.01 * d) * Pannello.rk
                    Case cls_pannello.tipo_GenericoPannello.OSB, cls_pannello.tipo_GenericoPannello.particelle
                        fh2k = 50 * d ^ (-0.6) * t2 ^ (0.2)
                    Case cls_pannello.tipo_GenericoPannello.fibraGesso
                        MsgBox("Pannello non omologato per questi connettori")
                        Return False
                End Select
            ' Every other configuration, steel ones included, takes the timber formula for both
            ' members, each with its own angle.
            Case Else
                '----------------------------------------
                '   |.rezzo| sul lato del legno: 
                '----------------------------------------
                fh0k = 0.082 * (1 - 0.01 * d) * Legno.rk
                Dim K90 As Single = 1.35 + 0.015 * d
                fh1k = fh0k / (K90 * Sin(a1) ^ 2 + Cos(a1) ^ 2)
                fh2k = fh0k / (K90 * Sin(a2) ^ 2 + Cos(a2) ^ 2)
        End Select

        Dim ks As Single
        ' ks * d ^ 3 / 6 equals 0.3 * d ^ 2.6, so Myk works out as 0.3 * Acciaio_bulloni.fuk * d ^ 2.6.
        ' Example: d = 12 and Acciaio_bulloni.fuk = 800 give 0.3 * 800 * 639, about 153
        ' 400 N*mm.
        ks = 1.8 / d ^ 0.4
        Myk = ks * Acciaio_bulloni.fuk * d ^ 3 / 6


        'Aliquota contributo a trazione
        aliquota_contributo = 0.25

        ' Effective counts take the angles in degrees; nef is the smaller of the two, so the more
        ' reduced member governs the group.
        Dim na1 As numeriEfficaci = NumeroEfficace(a1DEG)
        If na1.ret = False Then Return False
        Dim na2 As numeriEfficaci = NumeroEfficace(a2DEG)
        If na2.ret = False Then Return False
        nef1 = na1.nef
        nef2 = na2.nef
        nef = Math.Min(nef1, nef2)
        nefe = nf * nc

        Dim dm As distanze_minime = torna_distanze(a1)
        da1_1 = dm.a1
        da2_1 = dm.a2
        da3f_1 = dm.a3f
        da3c_1 = dm.a3c
        da4f_1 = dm.a4f
        da4c_1 = dm.a4c
        Dim dm2 As distanze_minime = torna_distanze(a2)
        da1_2 = dm2.a1
        da2_2 = dm2.a2
        da3f_2 = dm2.a3f
        da3c_2 = dm2.a3c
        da4f_2 = dm2.a4f
        da4c_2 = dm2.a4c
        Return True
    End Function
    ''' <summary>
    ''' Effective number of bolts in a row of nf, for a force at ang degrees to the grain. Along the
    ''' grain it is min(nf, nf^0.9·(df/13d)^0.25), across the grain it is nf, and between them it is
    ''' interpolated linearly. Example nf = 4, df = 84, d = 12: 3.48·0.857 gives 2.98 at 0 degrees,
    ''' 3.49 at 45 and 4 at 90. A single row gives 1.
    ''' </summary>
    Public Function NumeroEfficace(ByVal ang As Single) As numeriEfficaci
        NumeroEfficace.ret = True
        If nf > 1 Then
            Dim delta As Single
            Select Case ang
                ' Case 0 and Case 90 match only those exact Single values; any other angle takes
                ' the interpolation branch.
                Case 0
                    NumeroEfficace.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ 0.25)
                Case 90
                    NumeroEfficace.nef = nf
                Case Else
                    NumeroEfficace.nef = min_(nf, nf ^ 0.9 * (df / (13 * d)) ^ 0.25)
                    delta = nf - NumeroEfficace.nef
                    NumeroEfficace.nef = NumeroEfficace.nef + delta * ang / 90
            End Select
        Else
            NumeroEfficace.nef = 1
        End If
    End Function

    ''' <summary>
    ''' Result of NumeroEfficace: the effective count and a success flag.
    ''' </summary>
    <Serializable()>
    Public Structure numeriEfficaci
        Public nef As Single
        Public ret As Boolean
    End Structure

    ''' <summary>
    ''' Result of torna_distanze in whole mm, since the Integer fields round the computed values;
    ''' responso is False for an angle outside 0 to 360 degrees.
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
    ''' Minimum spacings and distances for a bolt loaded at angle ang, in radians, to the grain;
    ''' each one scales with d. An out-of-range angle returns at once with every distance 0.
    ''' </summary>
    Public Function torna_distanze(ByVal ang As Single) As distanze_minime
        Dim ang_grd As Single = ang * 180 / Math.PI
        If ang_grd < 0 Or ang_grd > 360 Then torna_distanze.responso = False : Exit Function
        torna_distanze.responso = True
        ' Example: d = 12 gives 60 at 0 degrees and 48 at 90 degrees.
        torna_distanze.a1 = (4 + Abs(Cos(ang))) * d
        torna_distanze.a2 = 4 * d
        ' Example d = 12: max(84, 80) = 84; the 80 floor governs only for d below about 11.43.
        torna_distanze.a3f = Math.Max(7 * d, 80)
        ' Example d = 12: at 60 degrees (1 + 6·0.866)·12 is about 74.4, stored as 74; at 30
        ' degrees both terms are 48.
        Select Case ang_grd
            Case 0 To 60
                torna_distanze.a3c = Math.Max(4 * d, (1 + 6 * Abs(Sin(ang))) * d)
            Case Else
                torna_distanze.a3c = 4 * d
        End Select

        ' With d = 12 this is max(36, 48) = 48 at 90 degrees and 36 at 0 degrees.
        torna_distanze.a4f = Math.Max(3 * d, (2 + 2 * Abs(Sin(ang))) * d)
        torna_distanze.a4c = 3 * d

        ' The ranges share their end points and Select Case takes the first match, so 90 and 270
        ' fall in the first branch and 150 and 210 in the second. A NaN angle passes the range
        ' check above and reaches Case Else.
        Select Case ang_grd
            Case 0 To 90, 270 To 360
                torna_distanze.a3 = Math.Max(7 * d, 80)
            Case 90 To 150, 210 To 270
                torna_distanze.a3 = Math.Max(4 * d, (1 + 6 * Abs(Sin(ang))) * d)
            Case 150 To 210
                torna_distanze.a3 = 4 * d
            Case Else
                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                torna_distanze.responso = False
        End Select

        ' An angle of exactly 180 falls in the first branch.
        Select Case ang_grd
            Case 0 To 180
                torna_distanze.a4 = Math.Max(3 * d, (2 + 2 * Abs(Sin(ang))) * d)
            Case 180 To 360
                torna_distanze.a4 = 3 * d
            Case Else
                MessageBox.Show("Angolo non corretto", "ERRORE!", MessageBoxButtons.OK)
                torna_distanze.responso = False
        End Select
    End Function
    ''' <summary>
    ''' Computes the characteristic capacity of each failure mode for the configuration and adds a
    ''' capped axial contribution. It then scales the weakest mode to design level and up to the
    ''' whole group. It reads fh1k, fh2k, Myk, Faxrk, nef and the thicknesses that the constructor
    ''' and calcola_bullone set.
    ''' </summary>
    Private Sub Calcola_resistenze(ByVal kmod_ As Single)
        '-----------------------------------------------------
        beta = fh2k / fh1k              'Single
        Dim kef As Single = 1           'Single
        ' ReDim gives indices 0 to 6 with every field zero. The cases fill 1 to 6, and a mode that
        ' does not apply stays 0 so MinOverZero passes over it.
        ReDim Fvrk(6)
        'Metodo EYNOLD 11.2
        Select Case collegati
            ' Single shear between two embedding members: modes 1 and 2 crush one member, mode 3
            ' crushes both, modes 4 and 5 add one plastic hinge and mode 6 has two.
            ' tornaNumeroMinSp assigns modes 3 and 6 to the thinner member.
            Case Comuni.tipoCollegati.LegnoLegno, Comuni.tipoCollegati.PannelloLegno

                Fvrk(1).h = fh1k * t1 * d
                Fvrk(2).h = fh2k * t2 * d
                Fvrk(3).h = fh1k * t1 * d / (1 + beta) * (Sqrt(beta + 2 * beta ^ 2 * (1 + t2 / t1 + (t2 / t1) ^ 2) + beta ^ 3 * (t2 / t1) ^ 2) - beta * (1 + t2 / t1))
                Fvrk(4).h = 1.05 * fh1k * t1 * d / (2 + beta) * (Sqrt(2 * beta * (1 + beta) + 4 * beta * (2 + beta) * Myk / (fh1k * d * t1 ^ 2)) - beta)
                Fvrk(5).h = 1.05 * fh1k * t2 * d / (1 + 2 * beta) * (Sqrt(2 * beta ^ 2 * (1 + beta) + 4 * beta * (1 + 2 * beta) * Myk / (fh1k * d * t2 ^ 2)) - beta)
                Fvrk(6).h = 1.15 * Sqrt(2 * beta / (1 + beta)) * Sqrt(2 * Myk * fh1k * d)

                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = tornaNumeroMinSp(t1, t2)

                Fvrk(4).elemento = 1
                Fvrk(5).elemento = 2
                Fvrk(6).elemento = tornaNumeroMinSp(t1, t2)

                nTagli = 1

            ' Double shear with outer members of thickness t1: the central member's crushing is
            ' halved per shear plane, and only four modes apply.
            Case Comuni.tipoCollegati.LegnoLegnoLegno, Comuni.tipoCollegati.PannelloLegnoPannello, Comuni.tipoCollegati.LegnoPannelloLegno

                Fvrk(1).h = fh1k * t1 * d
                Fvrk(2).h = 0.5 * fh2k * t2 * d
                Fvrk(3).h = 1.05 * fh1k * t1 * d / (2 + beta) * (Sqrt(2 * beta * (1 + beta) + 4 * beta * (2 + beta) * Myk / (fh1k * d * t1 ^ 2)) - beta)
                Fvrk(4).h = 1.15 * Sqrt(2 * beta / (1 + beta)) * Sqrt(2 * Myk * fh1k * d)
                Fvrk(5).h = 0
                Fvrk(6).h = 0

                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 2
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = tornaNumeroMinSp(t1, t2)
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0

                nTagli = 2
            Case Comuni.tipoCollegati.AcciaioLegno

                nTagli = 1
                ' A plate thinner than half the bolt diameter uses the reduced two-mode set, and a
                ' thicker plate the three-mode set. Example: with d = 12 a plate below 6 mm counts
                ' as thin.
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).h = 0.4 * fh1k * t1 * d
                    Fvrk(2).h = 1.15 * Sqrt(2 * Myk * fh1k * d)
                    Fvrk(3).h = 0
                    Fvrk(4).h = 0
                    Fvrk(5).h = 0
                    Fvrk(6).h = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).h = fh1k * t1 * d
                    Fvrk(2).h = fh1k * t1 * d * (Sqrt(2 + 4 * Myk / (fh1k * d * t1 ^ 2)) - 1)
                    Fvrk(3).h = 2.3 * Sqrt(Myk * fh1k * d)
                    Fvrk(4).h = 0
                    Fvrk(5).h = 0
                    Fvrk(6).h = 0
                    Fvrk(1).elemento = 1
                    Fvrk(2).elemento = 1
                    Fvrk(3).elemento = 1
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If

            ' Central plate between two timber sides: the thick-plate expressions for side 1, with
            ' two shear planes.
            Case Comuni.tipoCollegati.LegnoAcciaioLegno
                '---------------------
                'Tagli
                Fvrk(1).h = fh1k * t1 * d
                Fvrk(2).h = fh1k * t1 * d * (Sqrt(2 + 4 * Myk / (fh1k * d * t1 ^ 2)) - 1)
                Fvrk(3).h = 2.3 * Sqrt(Myk * fh1k * d)
                Fvrk(4).h = 0
                Fvrk(5).h = 0
                Fvrk(6).h = 0
                Fvrk(1).elemento = 1
                Fvrk(2).elemento = 1
                Fvrk(3).elemento = 1
                Fvrk(4).elemento = 0
                Fvrk(5).elemento = 0
                Fvrk(6).elemento = 0
                '---------------------
                nTagli = 2

            ' Outer steel plates: only the central timber member 2 governs, with half its crushing
            ' capacity per shear plane.
            Case Comuni.tipoCollegati.AcciaioLegnoAcciaio

                nTagli = 2
                If spessore_acciaio < 0.5 * d Then
                    Fvrk(1).h = 0.5 * fh2k * t2 * d
                    Fvrk(2).h = 1.15 * Sqrt(2 * Myk * fh2k * d)
                    Fvrk(3).h = 0
                    Fvrk(4).h = 0
                    Fvrk(5).h = 0
                    Fvrk(6).h = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                Else
                    Fvrk(1).h = 0.5 * fh2k * t2 * d
                    Fvrk(2).h = 2.3 * Sqrt(Myk * fh2k * d)
                    Fvrk(3).h = 0
                    Fvrk(4).h = 0
                    Fvrk(5).h = 0
                    Fvrk(6).h = 0
                    Fvrk(1).elemento = 2
                    Fvrk(2).elemento = 2
                    Fvrk(3).elemento = 0
                    Fvrk(4).elemento = 0
                    Fvrk(5).elemento = 0
                    Fvrk(6).elemento = 0
                End If

        End Select

        ' The member of the governing mode decides which angle drives the group reduction; if it
        ' is neither 1 nor 2, ang stays 0.
        Dim elementoMin As Short = MinOverZero(Fvrk).elemento
        Dim Fvrk05 As Long
        Dim cosRidotto, seno, riduzioneGruppo, ang As Single

        If elementoMin = 1 Then
            ang = a1
        ElseIf elementoMin = 2 Then
            ang = a2
        Else
        End If
        cosRidotto = Cos(ang) * nef / nf
        seno = Sin(ang)
        ' riduzioneGruppo = cos²·nef/nf + sin². Example nf = 4, nef = 2.98: 0.746 along the grain
        ' and 1 across it.
        riduzioneGruppo = cosRidotto * Cos(ang) + seno * Sin(ang)
        '- - - - - - - - - - - - - - - - - -
        Fvrk05 = MinOverZero(Fvrk).h
        Fvrk05 = Fvrk05 * kef
        ' The axial contribution is a quarter of the pull-through capacity Faxrk.
        contributo_trazione = Faxrk / 4
        'contributo trazione
        Dim Fvrk05T As Long
        If Fvrk05 * aliquota_contributo > contributo_trazione Then
            Fvrk05T = contributo_trazione
        Else
            Fvrk05T = Fvrk05 * aliquota_contributo
        End If
        '--------------------------------------------------

        Select Case collegati
            ' Each mode that involves bending of the bolt gains the smaller of contributo_trazione
            ' and aliquota_contributo times its own value. Example: 8000 with contributo 1500
            ' gives 0.25·8000 = 2000, which exceeds 1500, so the mode becomes 9500. Timber and
            ' panel configurations raise modes 3 to 6.
            Case Comuni.tipoCollegati.LegnoLegno, Comuni.tipoCollegati.LegnoLegnoLegno, Comuni.tipoCollegati.PannelloLegno, Comuni.tipoCollegati.PannelloLegnoPannello, Comuni.tipoCollegati.LegnoPannelloLegno
                If Fvrk(3).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(3).h += contributo_trazione
                Else
                    Fvrk(3).h += Fvrk(3).h * aliquota_contributo
                End If
                If Fvrk(4).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(4).h += contributo_trazione
                Else
                    Fvrk(4).h += Fvrk(4).h * aliquota_contributo
                End If
                If Fvrk(5).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(5).h += contributo_trazione
                Else
                    Fvrk(5).h += Fvrk(5).h * aliquota_contributo
                End If
                If Fvrk(6).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(6).h += contributo_trazione
                Else
                    Fvrk(6).h += Fvrk(6).h * aliquota_contributo
                End If
            ' Steel configurations raise modes 2 to 6; mode 1 is pure embedment and stays as it
            ' is.
            Case Comuni.tipoCollegati.AcciaioLegno, Comuni.tipoCollegati.AcciaioLegnoAcciaio, Comuni.tipoCollegati.LegnoAcciaioLegno
                If Fvrk(2).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(2).h += contributo_trazione
                Else
                    Fvrk(2).h += Fvrk(2).h * aliquota_contributo
                End If
                If Fvrk(3).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(3).h += contributo_trazione
                Else
                    Fvrk(3).h += Fvrk(3).h * aliquota_contributo
                End If
                If Fvrk(4).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(4).h += contributo_trazione
                Else
                    Fvrk(4).h += Fvrk(4).h * aliquota_contributo
                End If
                If Fvrk(5).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(5).h += contributo_trazione
                Else
                    Fvrk(5).h += Fvrk(5).h * aliquota_contributo
                End If
                If Fvrk(6).h * aliquota_contributo > contributo_trazione Then
                    Fvrk(6).h += contributo_trazione
                Else
                    Fvrk(6).h += Fvrk(6).h * aliquota_contributo
                End If
        End Select

        ' Design value per shear plane: the weakest positive mode times kmod, divided by the
        ' partial factor, and rounded by the Long field.
        FvarkMin = MinOverZero(Fvrk).h
        FvarkMin *= kef
        Fvrd = FvarkMin * kmod_ / gammaMlegno

        ' Multiplied by the shear planes, then the group reduction, then rows times columns.
        ' Example: FvarkMin 9500, kmod 0.8 and gammaMlegno 1.5 give Fvrd = 5067 and FconnRd =
        ' 10134 in double shear; ×0.746 gives about 7560, and ×12 bolts gives 90720.
        FconnRd = Fvrd * nTagli
        FvrdtotConn = FconnRd * riduzioneGruppo
        Fvrdtot = FvrdtotConn * nc * nf

        If fase_debug Then
            Debug.WriteLine("")
            Debug.WriteLine("")
            Debug.WriteLine("a1 = " & a1.ToString)
            Debug.WriteLine("a2 = " & a2.ToString)
            Debug.WriteLine("fuk chiodi = " & Acciaio_bulloni.fuk.ToString)
            Debug.WriteLine("aliquota contributo = " & aliquota_contributo.ToString)
            Debug.WriteLine("beta = " & beta.ToString)
            Debug.WriteLine("collegati = " & collegati.ToString)
            Debug.WriteLine("contrasto = " & contrasto.ToString)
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
            Debug.WriteLine("Fheadk = " & Fheadk.ToString)
            Debug.WriteLine("FvarkMin = " & FvarkMin.ToString)
            Debug.WriteLine("fvrd = " & Fvrd.ToString)
            Debug.WriteLine("Fvrdtot = " & Fvrdtot.ToString)
            Debug.WriteLine("Fvrk 1 = " & Fvrk(1).h.ToString)
            Debug.WriteLine("Fvrk 2 = " & Fvrk(2).h.ToString)
            Debug.WriteLine("Fvrk 3 = " & Fvrk(3).h.ToString)
            Debug.WriteLine("Fvrk 4 = " & Fvrk(4).h.ToString)
            Debug.WriteLine("Fvrk 5 = " & Fvrk(5).h.ToString)
            Debug.WriteLine("Fvrk 6 = " & Fvrk(6).h.ToString)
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
    ''' Returns the smallest strictly positive h from index 1 upward, together with its elemento.
    ''' Index 0 is ignored and a tie keeps the earlier entry. The parameter d hides the field d.
    ''' </summary>
    Public Function MinOverZero(ByVal d() As Comuni.resistenza) As Comuni.resistenza
        MinOverZero = d(1)
        Dim i As Integer
        For i = 2 To UBound(d)
            If MinOverZero.h > d(i).h And d(i).h > 0 Then
                MinOverZero.h = d(i).h
                MinOverZero.elemento = d(i).elemento
            End If
        Next
    End Function

    Public Enum ClasseServ
        classe1 = 1
        classe2 = 2
        classe3 = 3
    End Enum
    Public Enum classeCar
        permanente = 1
        lunga = 2
        media = 3
        breve = 4
        istantaneo = 5
    End Enum

    ''' <summary>
    ''' On equal values both min_ and max_ return b.
    ''' </summary>
    Function min_(ByVal a As Single, ByVal b As Single) As Single
        If a < b Then
            min_ = a
        Else
            min_ = b
        End If
    End Function
    Function max_(ByVal a As Single, ByVal b As Single) As Single
        If a > b Then
            max_ = a
        Else
            max_ = b
        End If
    End Function

    ''' <summary>
    ''' Returns the index (1 or 2) of the thinner member, or 1 on a tie; the untyped parameters are
    ''' compared late-bound.
    ''' </summary>
    Function tornaNumeroMinSp(ByVal a, ByVal b) As Short
        If a < b Then Return 1
        If a > b Then Return 2
        Return 1
    End Function

End Class
