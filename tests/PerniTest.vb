''' <summary>
''' Unit tests for cls_perni. Each Fact builds one 12 mm fastener joint through the shared Perni
''' helper, changing only the joint type, lengths, load angle and fastener kind. It then checks the
''' computed strengths, spacings and the Integer returned by Avvisi. Expected values are worked out
''' by hand from the formulas noted beside them, so InRange is used where single-precision rounding
''' blurs the last digit.
''' </summary>
Public Class PerniTest

    ' spinotti d 12 mm, C24, acciaio S235 (fuk 360), 2 file da 4 a 84 mm, kmod 0.8
    Private Function Perni(collegati As cls_perni.tipoCollegati, lh As Single, t2 As Single, ang As Single, ByRef avvisi_ As Integer,
                           Optional ferramenta As cls_perni.tipoFerramenta = cls_perni.tipoFerramenta.PernoAcciaio) As cls_perni
        Dim p As cls_perni = Nothing
        ' p is assigned inside the lambda passed to Avvisi, whose Integer result goes back to the
        ' caller through avvisi_; the fixed arguments carry the shared setup described above.
        avvisi_ = Avvisi(Sub() p = New cls_perni(ferramenta, 12, lh, collegati, 60, t2, 4, 2, 84, 48, cls_GL.classe.C24,
                                                 cls_S.classe.S235, 0.8, ang, ang, False, 1.5, cls_pannello.tipo_pannello.CompensatoTipo2, 500))
        Return p
    End Function

    <Fact>
    Public Sub LegnoLegno()
        Dim n As Integer
        Dim p = Perni(cls_perni.tipoCollegati.LegnoLegno, 120, 60, 0, n)
        Assert.Equal(0, n)
        ' fh,0,k = 0.082·0.88·350; My,k = 0.3·360·12^2.6
        Assert.InRange(p.fh1k, 25.25, 25.26)
        Assert.InRange(p.Myk, 69070, 69072)
        ' modo 6 senza effetto fune: 7441·0.8/1.5
        Assert.Equal(7441.0F, p.FvarkMin)
        ' Fvrd is a Long, so 7441·0.8/1.5 = 3968.5 appears as 3969.
        Assert.Equal(3969L, p.Fvrd)
    End Sub

    <Fact>
    Public Sub LegnoPannelloLegno()
        Dim n As Integer
        Dim p = Perni(cls_perni.tipoCollegati.LegnoPannelloLegno, 140, 18, 0, n)
        Assert.Equal(0, n)
        ' compensato rk 500: 0.11·(1 - 0.01·12)·500
        Assert.InRange(p.fh2k, 48.39, 48.41)
        ' modo 2: 0.5·48.4·18·12
        Assert.Equal(5227.0F, p.FvarkMin)
        Assert.Equal(2, p.nTagli)
        ' With two shear planes, the connection value is twice the single-plane Fvrd.
        Assert.Equal(2 * p.Fvrd, p.FconnRd)
    End Sub

    <Fact>
    Public Sub Distanza_di_estremita_a_180_gradi()
        Dim n As Integer
        Dim p = Perni(cls_perni.tipoCollegati.LegnoLegno, 120, 60, Math.PI, n)
        Assert.Equal(0, n)
        ' estremità scarica: max(3.5d, 40)
        Assert.Equal(42, p.da3c_1)
        Assert.Equal(42, p.da3c_2)
    End Sub

    <Fact>
    Public Sub Numero_efficace_segue_l_angolo()
        Dim n As Integer
        Dim p = Perni(cls_perni.tipoCollegati.LegnoLegno, 120, 60, Math.PI / 4, n)
        ' a 45° metà strada fra 2.98 (lungo la fibra) e nf = 4
        Assert.InRange(p.nef, 3.49, 3.5)
    End Sub

    <Fact>
    Public Sub Barra_incollata_distanze()
        Dim n As Integer
        Dim p = Perni(cls_perni.tipoCollegati.LegnoLegno, 120, 60, 0, n, cls_perni.tipoFerramenta.BarraIncollata)
        Assert.Equal(0, n)
        ' non infissa perpendicolare alla fibra: a2 = 5d, a3 = a4 = 4d
        Assert.Equal(60, p.da2_1)
        Assert.Equal(48, p.da3f_1)
        Assert.Equal(48, p.da4f_1)
    End Sub

    <Fact>
    Public Sub Rifiuti_lasciano_i_risultati_a_zero()
        Dim n As Integer
        Dim p = Perni(cls_perni.tipoCollegati.PannelloLegno, 120, 60, 0, n)
        Assert.Equal(1, n)
        Assert.Equal(0L, p.Fvrdtot)
        ' perno di 40 mm su 60 + 10: il secondo elemento resterebbe di -5 mm
        p = Perni(cls_perni.tipoCollegati.LegnoLegno, 40, 10, 0, n)
        Assert.Equal(1, n)
        Assert.Equal(0L, p.Fvrd)
    End Sub

End Class
