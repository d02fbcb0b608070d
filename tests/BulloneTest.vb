Public Class BulloneTest

    ' bulloni d 12 mm, lh 140, C24, acciaio 8.8, 2 file da 4 a 84 mm (7d), kmod 0.8
    Private Function Bullone(collegati As Comuni.tipoCollegati, t1 As Single, ang As Single, contr As cls_bullone.tipoContrasto,
                             ByRef avvisi_ As Integer, Optional drond As Single = 0) As cls_bullone
        Dim b As cls_bullone = Nothing
        avvisi_ = Avvisi(Sub() b = New cls_bullone(12, 140, 13, collegati, t1, 80, 4, 2, 84, 48, cls_GL.classe.C24, cls_S.classe.Classe88, 0.8,
                                                   ang, ang, contr, 5, 1.5, cls_pannello.tipo_pannello.OSB3, 600, drond))
        Return b
    End Function

    <Fact>
    Public Sub Piastra()
        Dim n As Integer
        Dim b = Bullone(Comuni.tipoCollegati.LegnoLegno, 60, 0, cls_bullone.tipoContrasto.piastra, n)
        Assert.Equal(0, n)
        ' piastra 5 mm: diametro di appoggio min(12·5, 4d) = 48; Fax,rk = π(48² - 12²)/4·fc90k·3
        Assert.Equal(48, b.drond)
        Assert.InRange(b.Faxrk, 12722, 12724)
        ' modo 4: 8815 più 0.25·8815 (sotto Fax,rk/4); 11019·0.8/1.5
        Assert.Equal(11019.0F, b.FvarkMin)
        Assert.Equal(5877L, b.Fvrd)
        ' nef = 4^0.9·(84/156)^0.25 = 2.98
        Assert.InRange(b.nef, 2.98, 2.99)
        ' a1 = (4 + |cos 0|)·d, a2 = 4d
        Assert.Equal(60, b.da1_1)
        Assert.Equal(48, b.da2_1)
    End Sub

    <Fact>
    Public Sub Rondella()
        Dim n As Integer
        Dim b = Bullone(Comuni.tipoCollegati.LegnoLegno, 60, 0, cls_bullone.tipoContrasto.rondella, n, 36)
        Assert.Equal(0, n)
        ' π(36² - 12²)/4·2.5·3
        Assert.InRange(b.Faxrk, 6785, 6786)
        Assert.True(b.Fvrd > 0)
        ' a trazione lavorano tutti gli 8 bulloni
        Assert.Equal(8 * b.Fad, b.FadTot, 1)
        Assert.Equal(8 * b.Faxrk, b.Faktot, 1)
        ' senza diametro della rondella il calcolo si ferma
        b = Bullone(Comuni.tipoCollegati.LegnoLegno, 60, 0, cls_bullone.tipoContrasto.rondella, n)
        Assert.Equal(1, n)
        Assert.Equal(0L, b.Fvrd)
    End Sub

    <Fact>
    Public Sub PannelloLegno()
        Dim n As Integer
        Dim b = Bullone(Comuni.tipoCollegati.PannelloLegno, 18, 0, cls_bullone.tipoContrasto.piastra, n)
        Assert.Equal(0, n)
        ' OSB di 18 mm: 50·12^-0.6·18^0.2
        Assert.InRange(b.fh1k, 20.0, 20.1)
        ' il pannello è l'elemento 1: sono suoi materiale, massa volumetrica e spessore
        Assert.Equal(cls_bullone.materiali.pannello, b.Materiale_t1)
        Assert.Equal(600.0F, b.MassaVolumetrica_t1)
        Assert.Equal(18, b.spessore_pannello)
        Assert.True(b.Fvrd > 0)
        Assert.True(b.Fvrdtot > 0)
    End Sub

    <Fact>
    Public Sub Numero_efficace_segue_l_angolo()
        Dim n As Integer
        Dim b = Bullone(Comuni.tipoCollegati.LegnoLegno, 60, Math.PI / 4, cls_bullone.tipoContrasto.piastra, n)
        Assert.Equal(45.0F, b.a1DEG, 3)
        ' a 45° metà strada fra 2.98 (lungo la fibra) e nf = 4
        Assert.InRange(b.nef, 3.49, 3.5)
    End Sub

End Class
