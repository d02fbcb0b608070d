Public Class ViteTest

    ' viti d 5 mm (nocciolo 3.5), C24, acciaio 8.8, 2 file da 4 a 60 mm, senza preforo, kmod 0.8
    Private Function Vite(collegati As cls_vite.tipoCollegati, lh As Single, dh As Single, t1 As Single, t2 As Single, lFiletto As Single,
                          ByRef avvisi_ As Integer) As cls_vite
        Dim v As cls_vite = Nothing
        avvisi_ = Avvisi(Sub() v = New cls_vite(5, lh, dh, collegati, t1, t2, 4, 2, 60, 25, cls_GL.classe.C24, cls_S.classe.Classe88,
                                                False, False, False, 0, 0.8, 0, 0, 1.5, cls_pannello.tipo_pannello.OSB3, 600, 3.5, 5, lFiletto, Math.PI / 2))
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
    Public Sub PannelloLegno()
        Dim n As Integer
        ' OSB di 18 mm sul lato della testa: la vite di 80 penetra 62 mm nel legno
        Dim v = Vite(cls_vite.tipoCollegati.PannelloLegno, 80, 10, 18, 80, 50, n)
        Assert.Equal(0, n)
        Assert.Equal(62.0F, v.tef)
        ' 30·5^-0.3·18^0.6 e, per la testa nel pannello, 0.00007·600²·10²
        Assert.InRange(v.fh1k, 104.8, 104.9)
        Assert.Equal(2520.0F, v.Faxrk)
        Assert.True(v.Fvrdtot > 0)
    End Sub

    <Fact>
    Public Sub Legno_acciaio_legno_non_ammesso()
        Dim n As Integer
        Dim v = Vite(cls_vite.tipoCollegati.LegnoAcciaioLegno, 100, 10, 40, 10, 60, n)
        Assert.Equal(1, n)
        Assert.Equal(0L, v.Fvrdtot)
    End Sub

End Class
