' Computes the characteristic and design shear resistance of a timber fastener connection, plus
' its axial resistance, from embedment strengths, member thicknesses, fastener diameter and yield
' moment. The connection layout is chosen by the `Comuni.tipoCollegati` values; staples
' (`Cambretta`) are the only fastener type treated differently. `CalcolaResistenze` fills six
' candidate failure-mode resistances in `Fvrk` and adds a capped axial contribution to some of
' them. It then uses `MinOverZero` to pick the smallest positive mode and scales that mode to
' design values. `MinOverZeroRk` picks the governing member, which sets the load-to-grain angle,
' and `tornaNumeroMinSp` reports which member is thinner.
Option Explicit On
Imports Materiali

Public Class Comuni


    ''' <summary>
    ''' One failure-mode resistance: `h` is the value, rounded to a whole number because it is a
    ''' `Long`. `elemento` is the governing member, 1 or 2, or 0 for a mode the layout does not use.
    ''' </summary>
    <Serializable()> Public Structure resistenza
        Public h As Long
        Public elemento As Short
    End Structure

    ''' <summary>
    ''' Result record that `CalcolaResistenze` fills and returns; every scalar field is rewritten on
    ''' each call.
    ''' </summary>
    Structure ritorno
        Public beta As Single
        ''' <summary>
        ''' Indices 1 to 6 hold the modes and index 0 is left unused, so `MinOverZero` and the loops
        ''' in `CalcolaResistenze` start at 1.
        ''' </summary>
        Public Fvrk() As resistenza
        Public FvrdtC() As Single
        Public FvarkMin As Single
        Public nSezioniResistenti As Short
        Public nTagli As Short
        Public contributo_trazione As Single
        Public Fvrd As Single
        Public FconnRd As Single
        Public FvrdtotConn As Single
        Public Fvrdtot As Single
        Public Fad As Single
        Public Faktot As Single
        Public FadTot As Single
    End Structure
    ''' <summary>
    ''' Minimum positive resistance together with its position in the array, so the same index can
    ''' be read from `FvrdtC`.
    ''' </summary>
    Structure ritornoResistenzaMin
        Public R As resistenza
        Public indice As Short
    End Structure
    ''' <summary>
    ''' Values run from 1 to 8. `CalcolaResistenze` groups them into two-member, three-member,
    ''' single steel plate, steel-timber-steel and timber-steel-timber layouts.
    ''' </summary>
    <Serializable()> Enum tipoCollegati
        LegnoLegno = 1
        AcciaioLegno
        LegnoLegnoLegno
        AcciaioLegnoAcciaio
        LegnoAcciaioLegno
        PannelloLegno
        PannelloLegnoPannello
        LegnoPannelloLegno
    End Enum
    ''' <summary>
    ''' In this code only `Cambretta` changes the result, giving two resisting sections and an
    ''' optional 0.7 reduction.
    ''' </summary>
    <Serializable()> Enum tipoFerramenta
        ChiodoLiscio = 0
        ChiodoAderenzaMigliorata = 1
        PernoAcciaio = 2
        Bullone = 3
        vite = 4
        Cambretta = 5
        BulloneCalibrato = 6
        BarraIncollata = 7
    End Enum


End Class
''' <summary>
''' The module-level `p` is reused by every call to `CalcolaResistenze`. `Return p` hands back a
''' copy of the structure, and the `ReDim` calls give each call fresh arrays.
''' </summary>
Module Resistenze
    '#########################################################################################################################
    '##  CALCOLO DELLE RESISTENZE ASSIALI E A TAGLIO DEL COLLEGAMENTO DELLA NTC 2008 E CIRCOLARE 26/2009 (PARAG.11.7.5.1)  ##
    '#########################################################################################################################
    Dim p As Comuni.ritorno
    ''' <summary>
    ''' Angles `a1` and `a2` go to `Math.Cos` and `Math.Sin`, so they are in radians. `nf` is a
    ''' divisor, and both `gammaMlegno` and `fh1k` divide too, so zero inputs give infinite or NaN
    ''' `Single` results rather than an exception.
    ''' </summary>
    Public Function CalcolaResistenze(ByVal fh1k As Single, ByVal fh2k As Single, ByVal ferramenta As Comuni.tipoFerramenta,
                                      ByVal collegati As Comuni.tipoCollegati,
                                      ByVal t1 As Single, ByVal t2 As Single, ByVal d As Single,
                                      ByVal Myk As Single, ByVal spessore_acciaio As Single,
                                      ByVal Faxrk As Single, ByVal a1 As Single, ByVal a2 As Single,
                                      ByVal nef As Single, ByVal nefe As Single, ByVal nf As Short, ByVal nc As Short,
                                      ByVal aliquota_contributo As Single, ByVal gammaMlegno As Single, ByVal kmod_ As Single,
                                      Optional ByVal flagAngGraf As Boolean = False) As Comuni.ritorno
        '###############################################
        '##  CALCOLO DELLA RESISTENZA CARPENTERIA (A)  ##
        '###############################################
        With p
            ' Ratio of the embedment strengths, for example 30 / 20 = 1.5, used throughout the
            ' mode formulas.
            .beta = fh2k / fh1k
            Dim FattoreRiduttivo As Single = 1
            ' `ReDim` clears both arrays, so modes left unassigned and every `FvrdtC` entry
            ' skipped later stay at 0.
            ReDim .Fvrk(6)
            ReDim .FvrdtC(6)
            '                                   (1)         (2)     (3)             (4)                 (5)                 (6)
            '                       Resistenza   F1rk        F2rk   F3rk      F1arkMin          F1acciaioMin     F2arkMin      F3rk
            '                                   t1          t2      
            Select Case ferramenta
                Case Comuni.tipoFerramenta.Cambretta                '   CASO DI PIASTRE A SCALARE CAMBRETTE
                    ' Only staples read flagAngGraf. The 0.7 factor is applied to the minimum and
                    ' to the group totals, not to the individual modes.
                    If flagAngGraf = True Then FattoreRiduttivo = 0.7
                    ' Staples resist through two sections, so every mode and `Faxrk` are doubled
                    ' below; every other fastener counts one.
                    .nSezioniResistenti = 2
                Case Else
                    .nSezioniResistenti = 1
            End Select

            Select Case collegati
                Case Comuni.tipoCollegati.LegnoLegno,
                     Comuni.tipoCollegati.PannelloLegno
                    ' Two-member layouts fill all six modes. Modes 1, 2, 4 and 5 are tied to a
                    ' fixed member, and modes 3 and 6 are tied to whichever member is thinner.
                    .Fvrk(1).h = fh1k * t1 * d
                    .Fvrk(2).h = fh2k * t2 * d
                    .Fvrk(3).h = fh1k * t1 * d / (1 + .beta) * (Math.Sqrt(.beta + 2 * .beta ^ 2 * (1 + t2 / t1 + (t2 / t1) ^ 2) + .beta ^ 3 * (t2 / t1) ^ 2) - .beta * (1 + t2 / t1))
                    .Fvrk(4).h = 1.05 * fh1k * t1 * d / (2 + .beta) * (Math.Sqrt(2 * .beta * (1 + .beta) + 4 * .beta * (2 + .beta) * Myk / (fh1k * d * (t1) ^ 2)) - .beta)
                    .Fvrk(5).h = 1.05 * fh1k * t2 * d / (1 + 2 * .beta) * (Math.Sqrt(2 * .beta ^ 2 * (1 + .beta) + 4 * .beta * (1 + 2 * .beta) * Myk / (fh1k * d * (t2) ^ 2)) - .beta)
                    .Fvrk(6).h = 1.15 * Math.Sqrt(2 * .beta / (1 + .beta)) * Math.Sqrt(2 * Myk * fh1k * d)
                    .Fvrk(1).elemento = 1
                    .Fvrk(2).elemento = 2
                    ' Returns 1 when `t1` ≤ `t2` and 2 otherwise, so a tie is attributed to member
                    ' 1.
                    .Fvrk(3).elemento = tornaNumeroMinSp(t1, t2)
                    .Fvrk(4).elemento = 1
                    .Fvrk(5).elemento = 2
                    .Fvrk(6).elemento = tornaNumeroMinSp(t1, t2)
                    .nTagli = 1
                Case Comuni.tipoCollegati.LegnoLegnoLegno,
                     Comuni.tipoCollegati.PannelloLegnoPannello,
                     Comuni.tipoCollegati.LegnoPannelloLegno
                    ' Three-member layouts have one shear plane per side (`nTagli` = 2) and use
                    ' only four modes; modes 5 and 6 are zero and are ignored by the minimum.
                    .Fvrk(1).h = fh1k * t1 * d
                    ' The central member's bearing is halved because it is shared by the two shear
                    ' planes.
                    .Fvrk(2).h = 0.5 * fh2k * t2 * d
                    .Fvrk(3).h = 1.05 * fh1k * t1 * d / (2 + .beta) * (Math.Sqrt(2 * .beta * (1 + .beta) + 4 * .beta * (2 + .beta) * Myk / (fh1k * d * (t1) ^ 2)) - .beta)
                    .Fvrk(4).h = 1.15 * Math.Sqrt(2 * .beta / (1 + .beta)) * Math.Sqrt(2 * Myk * fh1k * d)
                    .Fvrk(5).h = 0
                    .Fvrk(6).h = 0
                    .Fvrk(1).elemento = 1
                    .Fvrk(2).elemento = 2
                    .Fvrk(3).elemento = 1
                    .Fvrk(4).elemento = tornaNumeroMinSp(t1, t2)
                    .Fvrk(5).elemento = 0
                    .Fvrk(6).elemento = 0
                    .nTagli = 2
                Case Comuni.tipoCollegati.AcciaioLegno
                    .nTagli = 1
                    ' A steel plate thinner than half the diameter uses the thin-plate pair of
                    ' modes; for example, with d = 12 a 5 mm plate is thin because 5 < 6.
                    ' Otherwise the three thick-plate modes apply.
                    If spessore_acciaio < 0.5 * d Then
                        .Fvrk(1).h = 0.4 * fh1k * t1 * d
                        .Fvrk(2).h = 1.15 * Math.Sqrt(2 * Myk * fh1k * d)
                        .Fvrk(3).h = 0
                        .Fvrk(4).h = 0
                        .Fvrk(5).h = 0
                        .Fvrk(6).h = 0
                        .Fvrk(1).elemento = 1
                        .Fvrk(2).elemento = 1
                        .Fvrk(3).elemento = 0
                        .Fvrk(4).elemento = 0
                        .Fvrk(5).elemento = 0
                        .Fvrk(6).elemento = 0
                    Else
                        .Fvrk(1).h = fh1k * t1 * d
                        .Fvrk(2).h = fh1k * t1 * d * (Math.Sqrt(2 + 4 * Myk / (fh1k * d * (t1) ^ 2)) - 1)
                        .Fvrk(3).h = 2.3 * Math.Sqrt(Myk * fh1k * d)
                        .Fvrk(4).h = 0
                        .Fvrk(5).h = 0
                        .Fvrk(6).h = 0
                        .Fvrk(1).elemento = 1
                        .Fvrk(2).elemento = 1
                        .Fvrk(3).elemento = 1
                        .Fvrk(4).elemento = 0
                        .Fvrk(5).elemento = 0
                        .Fvrk(6).elemento = 0
                    End If
                Case Comuni.tipoCollegati.LegnoAcciaioLegno
                    .Fvrk(1).h = fh1k * t1 * d
                    .Fvrk(2).h = fh1k * t1 * d * (Math.Sqrt(2 + 4 * Myk / (fh1k * d * (t1) ^ 2)) - 1)
                    .Fvrk(3).h = 2.3 * Math.Sqrt(Myk * fh1k * d)
                    .Fvrk(4).h = 0
                    .Fvrk(5).h = 0
                    .Fvrk(6).h = 0
                    .Fvrk(1).elemento = 1
                    .Fvrk(2).elemento = 1
                    .Fvrk(3).elemento = 1
                    .Fvrk(4).elemento = 0
                    .Fvrk(5).elemento = 0
                    .Fvrk(6).elemento = 0
                    .nTagli = 2
                Case Comuni.tipoCollegati.AcciaioLegnoAcciaio
                    .nTagli = 2
                    ' With steel on both sides only the central timber (member 2) governs, so
                    ' `elemento` is 2 and `a2` becomes the angle.
                    If spessore_acciaio < 0.5 * d Then
                        .Fvrk(1).h = 0.5 * fh2k * t2 * d
                        .Fvrk(2).h = 1.15 * Math.Sqrt(2 * Myk * fh2k * d)
                        .Fvrk(3).h = 0
                        .Fvrk(4).h = 0
                        .Fvrk(5).h = 0
                        .Fvrk(6).h = 0
                        .Fvrk(1).elemento = 2
                        .Fvrk(2).elemento = 2
                        .Fvrk(3).elemento = 0
                        .Fvrk(4).elemento = 0
                        .Fvrk(5).elemento = 0
                        .Fvrk(6).elemento = 0
                    Else
                        .Fvrk(1).h = 0.5 * fh2k * t2 * d
                        .Fvrk(2).h = 2.3 * Math.Sqrt(Myk * fh2k * d)
                        .Fvrk(3).h = 0
                        .Fvrk(4).h = 0
                        .Fvrk(5).h = 0
                        .Fvrk(6).h = 0
                        .Fvrk(1).elemento = 2
                        .Fvrk(2).elemento = 2
                        .Fvrk(3).elemento = 0
                        .Fvrk(4).elemento = 0
                        .Fvrk(5).elemento = 0
                        .Fvrk(6).elemento = 0
                    End If
            End Select
            'considero se i connettori sono un chiodo doppio o chiodi a sezioni multiple
            .Fvrk(1).h *= .nSezioniResistenti
            ' The section multiplier is applied after all modes are set, so zero modes stay zero.
            ' `Faxrk` is scaled the same way before it feeds the axial contribution.
            .Fvrk(2).h *= .nSezioniResistenti
            .Fvrk(3).h *= .nSezioniResistenti
            .Fvrk(4).h *= .nSezioniResistenti
            .Fvrk(5).h *= .nSezioniResistenti
            .Fvrk(6).h *= .nSezioniResistenti
            'trovo la resistenza minima trasversale carpenteria-connettore (Fvrk)
            Faxrk = Faxrk * .nSezioniResistenti

            ' `Fvrk(1)` always carries member 1 or 2 here, so the governing member normally comes
            ' from the smallest positive mode.
            Dim elementoMin As Short = MinOverZeroRk(.Fvrk).elemento
            Dim alfa As Single
            ' If neither member matches, `alfa` keeps its default of 0, giving `cos` = 1 and `sin`
            ' = 0.
            If elementoMin = 1 Then
                alfa = a1
            ElseIf elementoMin = 2 Then
                alfa = a2
            Else

            End If
            ' `tangV` = cos²·`nef`/`nf` + sin², blending the effective-number reduction with the
            ' angle. For example, `alfa` = 0, `nef` = 3.5 and `nf` = 5 give 0.7, while `alfa` =
            ' π/2 gives 1.
            Dim cosRidotto As Single = Math.Cos(alfa) * nef / nf
            Dim seno As Single = Math.Sin(alfa)
            Dim tangV As Single = cosRidotto * Math.Cos(alfa) + seno * Math.Sin(alfa)
            Dim FvarkMin As Long = MinOverZero(.Fvrk).R.h
            FvarkMin = FvarkMin * FattoreRiduttivo
            '###############################################################
            '##  CALCOLO CONTRIBUTO ELEMENTI METALLICI CARPENTERIA (Fetc) ##
            '###############################################################
            .contributo_trazione = Faxrk / 4

            ' Each mode's axial contribution is the smaller of `aliquota_contributo` times that
            ' mode and `Faxrk` / 4. For example, 2000 × 0.25 = 500 is capped at 1600 / 4 = 400.
            ' The results are `Long`, so they are rounded.
            Dim Fetc(6) As Long
            For i = 1 To 6
                If .Fvrk(i).h * aliquota_contributo > .contributo_trazione Then 'PRENDE IL MINIMO DI TRAZIONE E LA TRAZIONE PERMESSA AL CHIODO PER EFFETTO COMBINATO TRAZIONE E TAGLIO
                    Fetc(i) = .contributo_trazione
                Else
                    Fetc(i) = .Fvrk(i).h * aliquota_contributo                      'PRENDE IL MINIMO DI TRAZIONE E LA TRAZIONE PERMESSA AL CHIODO PER EFFETTO COMBINATO TRAZIONE E TAGLIO
                End If
            Next

            Dim Fetc0 As Long
            If FvarkMin * aliquota_contributo > .contributo_trazione Then 'PRENDE IL MINIMO DI TRAZIONE E LA TRAZIONE PERMESSA AL CHIODO PER EFFETTO COMBINATO TRAZIONE E TAGLIO
                Fetc0 = .contributo_trazione
            Else
                Fetc0 = FvarkMin * aliquota_contributo                              'PRENDE IL MINIMO DI TRAZIONE E LA TRAZIONE PERMESSA AL CHIODO PER EFFETTO COMBINATO TRAZIONE E TAGLIO
            End If

            Select Case collegati
                Case Comuni.tipoCollegati.LegnoLegno,
                     Comuni.tipoCollegati.LegnoLegnoLegno,
                     Comuni.tipoCollegati.PannelloLegno,
                     Comuni.tipoCollegati.PannelloLegnoPannello,
                     Comuni.tipoCollegati.LegnoPannelloLegno
                    ' The timber modes 1 and 2 take no axial contribution. `FvrdtC` uses the
                    ' angle-reduced value before `Fetc` is added to `Fvrk`, so the contribution is
                    ' counted once in each array.
                    If .Fvrk(1).h > 0 Then .FvrdtC(1) = .Fvrk(1).h * tangV          'tolto Fetc(1)
                    If .Fvrk(2).h > 0 Then .FvrdtC(2) = .Fvrk(2).h * tangV          'tolto Fetc(2)
                    If .Fvrk(3).h > 0 Then .FvrdtC(3) = .Fvrk(3).h * tangV + Fetc(3)
                    If .Fvrk(4).h > 0 Then .FvrdtC(4) = .Fvrk(4).h * tangV + Fetc(4)
                    If .Fvrk(5).h > 0 Then .FvrdtC(5) = .Fvrk(5).h * tangV + Fetc(5)
                    If .Fvrk(6).h > 0 Then .FvrdtC(6) = .Fvrk(6).h * tangV + Fetc(6)
                    ' Adding `Fetc` after `FvrdtC` is computed matters: swapping the order would
                    ' add the contribution twice to `FvrdtC`. Zero modes stay zero, so they remain
                    ' excluded from the minimum.
                    If .Fvrk(3).h > 0 Then .Fvrk(3).h += Fetc(3)
                    If .Fvrk(4).h > 0 Then .Fvrk(4).h += Fetc(4)
                    If .Fvrk(5).h > 0 Then .Fvrk(5).h += Fetc(5)
                    If .Fvrk(6).h > 0 Then .Fvrk(6).h += Fetc(6)
                Case Comuni.tipoCollegati.AcciaioLegno,
                     Comuni.tipoCollegati.AcciaioLegnoAcciaio,
                     Comuni.tipoCollegati.LegnoAcciaioLegno
                    ' For steel layouts only mode 1 is left without the axial contribution.
                    If .Fvrk(1).h > 0 Then .FvrdtC(1) = .Fvrk(1).h * tangV          'tolto Fetc(1)
                    If .Fvrk(2).h > 0 Then .FvrdtC(2) = .Fvrk(2).h * tangV + Fetc(2)
                    If .Fvrk(3).h > 0 Then .FvrdtC(3) = .Fvrk(3).h * tangV + Fetc(3)
                    If .Fvrk(4).h > 0 Then .FvrdtC(4) = .Fvrk(4).h * tangV + Fetc(4)
                    If .Fvrk(5).h > 0 Then .FvrdtC(5) = .Fvrk(5).h * tangV + Fetc(5)
                    If .Fvrk(6).h > 0 Then .FvrdtC(6) = .Fvrk(6).h * tangV + Fetc(6)
                    If .Fvrk(2).h > 0 Then .Fvrk(2).h += Fetc(2)
                    If .Fvrk(3).h > 0 Then .Fvrk(3).h += Fetc(3)
                    If .Fvrk(4).h > 0 Then .Fvrk(4).h += Fetc(4)
                    If .Fvrk(5).h > 0 Then .Fvrk(5).h += Fetc(5)
                    If .Fvrk(6).h > 0 Then .Fvrk(6).h += Fetc(6)
            End Select
            ' The governing mode is chosen again after the contributions are added, so it may
            ' differ from the earlier choice. `IndiceRes` is the position used to read the
            ' matching angle-reduced value.
            .FvarkMin = MinOverZero(.Fvrk).R.h
            Dim IndiceRes As Short = MinOverZero(.Fvrk).indice
            .FvarkMin = .FvarkMin * FattoreRiduttivo
            ' Characteristic minimum to design value per shear plane; for example, 1000 × 0.8 /
            ' 1.5 ≈ 533.3. `FconnRd` then multiplies by the number of shear planes.
            .Fvrd = .FvarkMin * kmod_ / gammaMlegno
            .FconnRd = .Fvrd * .nTagli
            ' Uses the angle-reduced resistance of the same governing mode, so the staple factor,
            ' the shear-plane count and the `kmod_` / `gammaMlegno` scaling are applied here
            ' again.
            .FvrdtotConn = .FvrdtC(IndiceRes) * FattoreRiduttivo * .nTagli * kmod_ / gammaMlegno
            ' Group total over `nc` × `nf` fasteners. For example, 1066.7 per connector with `nc`
            ' = 2 and `nf` = 5 gives 10667.
            .Fvrdtot = .FvrdtotConn * nc * nf
            ' `Faxrk` already includes the staple section doubling. `nefe` multiplies both its
            ' characteristic and its design value.
            .Fad = Faxrk * kmod_ / gammaMlegno
            .Faktot = Faxrk * nefe
            .FadTot = .Fad * nefe
        End With
        Return p
    End Function
    ''' <summary>
    ''' Starts from entry 1 unchecked, then replaces it only with a strictly smaller positive value.
    ''' For h = {–, 500, 300, 0, 300, 800, 0} it returns 300 at index 2; the tie at index 4 keeps
    ''' the earlier index. If `d(1).h` is 0, nothing can replace it, and index 1 is returned.
    ''' </summary>
    Function MinOverZero(ByVal d() As Comuni.resistenza) As Comuni.ritornoResistenzaMin
        Dim k As Comuni.ritornoResistenzaMin
        k.R = d(1)
        k.indice = 1
        For i = 2 To UBound(d)
            If k.R.h > d(i).h And d(i).h > 0 Then
                k.R.h = d(i).h
                k.R.elemento = d(i).elemento
                k.indice = i
            End If
        Next
        Return k
    End Function
    ''' <summary>
    ''' Same scan as `MinOverZero` without the index, used only to find which member governs before
    ''' the axial contributions are added.
    ''' </summary>
    Function MinOverZeroRk(ByVal d() As Comuni.resistenza) As Comuni.resistenza
        Dim k As Comuni.resistenza = d(1)
        For i = 2 To UBound(d)
            If k.h > d(i).h And d(i).h > 0 Then
                k.h = d(i).h
                k.elemento = d(i).elemento
            End If
        Next
        Return k
    End Function
    ''' <summary>
    ''' Arguments are `Object`, so the comparison is resolved at run time on the boxed numbers. For
    ''' example, 40 and 60 give 1, 60 and 40 give 2, and equal values give 1.
    ''' </summary>
    Function tornaNumeroMinSp(ByVal a As Object, ByVal b As Object) As Short
        If a < b Then
            Return 1
        ElseIf b < a Then
            Return 2
        Else
            Return 1
        End If
    End Function
End Module
