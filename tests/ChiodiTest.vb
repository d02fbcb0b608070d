Public Class ChiodiTest

    ' chiodi d 4 mm con testa 8 mm, C24, acciaio 6.6 (fuk 600), 2 file da 5, kmod 0.8, forza lungo la fibra
    Private Function Chiodi(lh As Single, collegati As cls_chiodi.tipoCollegati, df As Single, ByRef avvisi_ As Integer,
                            Optional ferramenta As cls_chiodi.tipoFerramenta = cls_chiodi.tipoFerramenta.ChiodoLiscio,
                            Optional preforo As Boolean = False) As cls_chiodi
        Dim c As cls_chiodi = Nothing
        avvisi_ = Avvisi(Sub() c = New cls_chiodi(4, lh, 8, collegati, 40, 60, 5, 2, df, 20, cls_GL.classe.C24, cls_S.classe.Classe66,
                                                  cls_pannello.tipo_pannello.OSB3, 600, preforo, False, False, 0, 0.8, 0, 0, 1.5, ferramenta))
        Return c
    End Function

    <Fact>
    Public Sub LegnoLegno_valori_di_progetto()
        Dim n As Integer
        Dim c = Chiodi(90, cls_chiodi.tipoCollegati.LegnoLegno, 48, n)
        Assert.Equal(0, n)
        ' fh,k = 0.082·350·4^-0.3 = 18.93; My,k = 0.3·600·4^2.6 = 6616.5
        Assert.InRange(c.fh1k, 18.93, 18.94)
        Assert.InRange(c.Myk, 6616, 6617)
        ' la punta penetra 90 - 40 = 50 mm
        Assert.Equal(50, c.t2)
        ' modo 6: 1.15·√(2·My,k·fh,k·d) = 1151, più Fax,rk/4 = 490/4 = 122.5
        Assert.Equal(490.0F, c.Faxrk)
        Assert.Equal(1274L, c.Fvrk(6).c)
        Assert.Equal(1274.0F, c.FvarkMin)
        ' 1274·0.8/1.5 = 679; nef = 5^0.925 = 4.43, 679·4.43/5 = 602 per chiodo, per 10 chiodi
        Assert.Equal(679L, c.Fvrd)
        Assert.InRange(c.nef, 4.43, 4.44)
        Assert.Equal(602L, c.FvrdtotConn)
        Assert.Equal(6020L, c.Fvrdtot)
        ' distanze senza preforo, rk <= 420, d < 5: a1 = 10d, a3f = 15d
        Assert.Equal(40, c.da1_1)
        Assert.Equal(60, c.da3f_2)
    End Sub

    <Fact>
    Public Sub Rifiuti_lasciano_i_risultati_a_zero()
        Dim n As Integer
        Dim c = Chiodi(90, cls_chiodi.tipoCollegati.LegnoAcciaioLegno, 48, n)
        Assert.Equal(1, n)
        Assert.Null(c.Fvrk)
        Assert.Equal(0L, c.Fvrd)
        Assert.Equal(0L, c.Fvrdtot)
        ' interasse 20 mm < 7d senza preforo
        c = Chiodi(90, cls_chiodi.tipoCollegati.LegnoLegno, 20, n)
        Assert.Equal(1, n)
        Assert.Equal(0L, c.Fvrd)
        Assert.Equal(0L, c.Fvrdtot)
    End Sub

    <Fact>
    Public Sub Aderenza_migliorata_estrazione()
        ' tef = 40 mm = 10d: il chiodo liscio vale metà (fattorePenetrazione 0.5), quello ad aderenza migliorata intero
        Dim n As Integer
        Dim liscio = Chiodi(80, cls_chiodi.tipoCollegati.LegnoLegno, 48, n)
        Dim migliorato = Chiodi(80, cls_chiodi.tipoCollegati.LegnoLegno, 48, n, cls_chiodi.tipoFerramenta.ChiodoAderenzaMigliorata)
        Assert.Equal(196.0F, liscio.Faxrk)
        Assert.Equal(392.0F, migliorato.Faxrk)
    End Sub

    <Fact>
    Public Sub Preforo_distanze()
        Dim n As Integer
        Dim c = Chiodi(90, cls_chiodi.tipoCollegati.LegnoLegno, 48, n, preforo:=True)
        Assert.Equal(0, n)
        ' con preforo a1 = (4 + |cos 0|)·d
        Assert.Equal(20, c.da1_1)
    End Sub

    <Fact>
    Public Sub Pannello_OSB_legno()
        Dim n As Integer
        Dim c = Chiodi(100, cls_chiodi.tipoCollegati.PannelloLegno, 48, n)
        Assert.Equal(0, n)
        ' OSB di 40 mm: 65·4^-0.7·40^0.1
        Assert.InRange(c.fh1k, 35.6, 35.7)
        Assert.True(c.Fvrd > 0)
    End Sub

End Class
