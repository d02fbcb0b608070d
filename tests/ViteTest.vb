Public Class ViteTest

    ' viti d 5 mm (nocciolo 3.5), C24, acciaio 8.8, 2 file da 4 a 60 mm, senza preforo, kmod 0.8
    Private Function Vite(collegati As cls_vite.tipoCollegati, lh As Single, dh As Single, t1 As Single, t2 As Single, lFiletto As Single,
                          ByRef avvisi_ As Integer, Optional preforo As Boolean = False, Optional ang As Single = 0) As cls_vite
        Dim v As cls_vite = Nothing
        avvisi_ = Avvisi(Sub() v = New cls_vite(5, lh, dh, collegati, t1, t2, 4, 2, 60, 25, cls_GL.classe.C24, cls_S.classe.Classe88,
                                                preforo, False, False, 0, 0.8, ang, ang, 1.5, cls_pannello.tipo_pannello.OSB3, 600, 3.5, 5, lFiletto, Math.PI / 2))
        Return v
    End Function

    <Fact>
    Public Sub Estrazione_dal_filetto()
        Dim n As Integer
        Dim v = Vite(cls_vite.tipoCollegati.LegnoLegno, 100, 25, 40, 80, 60, n)
        Assert.Equal(0, n)
        ' tef = 60, filetto efficace 55: (4·2)^0.9/8·(π·5·55)^0.8·0.0036·350^1.5 = 4278
        Assert.Equal(60.0F, v.tef)
        Assert.InRange(v.Faxrk, 4270, 4285)
        Assert.True(v.Fvrd > 0)
        ' la testa (0.00007·350²·10²) governa con una testa piccola
        v = Vite(cls_vite.tipoCollegati.LegnoLegno, 100, 10, 40, 80, 60, n)
        Assert.Equal(857.5F, v.Faxrk)
    End Sub

    <Fact>
    Public Sub Preforo_distanze()
        Dim n As Integer
        Dim v = Vite(cls_vite.tipoCollegati.LegnoLegno, 100, 25, 40, 80, 60, n, True)
        Assert.Equal(0, n)
        ' d ≤ 6 con preforo: a1 = (4 + |cos 0|)·d
        Assert.Equal(25, v.da1_1)
        ' a 270° a2 = (3 + |sin|)·d
        v = Vite(cls_vite.tipoCollegati.LegnoLegno, 100, 25, 40, 80, 60, n, True, 3 * Math.PI / 2)
        Assert.Equal(20, v.da2_1)
    End Sub

    <Fact>
    Public Sub Numero_efficace_segue_l_angolo()
        ' viti d 8 mm a 45°: nf^0.9·(df/13d)^0.25 = 3.26 lungo la fibra, a metà strada verso nf = 4
        Dim v As cls_vite = Nothing
        Assert.Equal(0, Avvisi(Sub() v = New cls_vite(8, 160, 16, cls_vite.tipoCollegati.LegnoLegno, 60, 120, 4, 2, 80, 40, cls_GL.classe.C24,
                                                      cls_S.classe.Classe88, True, False, False, 0, 0.8, Math.PI / 4, Math.PI / 4, 1.5,
                                                      cls_pannello.tipo_pannello.OSB3, 600, 5.5, 8, 80, Math.PI / 2)))
        Assert.InRange(v.nef, 3.63, 3.64)
    End Sub

    <Fact>
    Public Sub PannelloLegno()
        Dim n As Integer
        ' OSB di 18 mm sul lato della testa: la vite di 80 penetra 62 mm nel legno
        Dim v = Vite(cls_vite.tipoCollegati.PannelloLegno, 80, 10, 18, 80, 50, n)
        Assert.Equal(0, n)
        Assert.Equal(62.0F, v.tef)
        ' 65·5^-0.7·18^0.1 e, per la testa nel pannello, 0.00007·600²·10²
        Assert.InRange(v.fh1k, 28.1, 28.2)
        Assert.Equal(2520.0F, v.Faxrk)
        Assert.True(v.Fvrdtot > 0)
        ' l'elemento 1 è il pannello: a1 = (5 + 7·|cos 0|)·d ridotto a 0.85 per l'OSB, pieno nel legno
        Assert.Equal(51, v.da1_1)
        Assert.Equal(60, v.da1_2)
        ' pannello–legno–pannello non è ammesso, ma anche lì il pannello è l'elemento 1
        v = Vite(cls_vite.tipoCollegati.PannelloLegnoPannello, 80, 10, 18, 80, 50, n)
        Assert.Equal(1, n)
        Assert.Equal(cls_vite.materiali.pannello, v.Materiale_t1)
        Assert.Equal(18, v.spessore_pannello)
    End Sub

    <Fact>
    Public Sub Legno_acciaio_legno_non_ammesso()
        Dim n As Integer
        Dim v = Vite(cls_vite.tipoCollegati.LegnoAcciaioLegno, 100, 10, 40, 10, 60, n)
        Assert.Equal(1, n)
        Assert.Equal(0L, v.Fvrdtot)
    End Sub

End Class
