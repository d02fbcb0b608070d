Public Class GraffaTest

    ' graffe d 2 mm lunghe 60 mm, C24, acciaio 6.6, 2 file da 4 a 40 mm, kmod 0.8
    Private Function Graffa(collegati As cls_graffa.tipoCollegati, t1 As Single, t2 As Single, ByRef avvisi_ As Integer,
                            Optional dh As Single = 10) As cls_graffa
        Dim g As cls_graffa = Nothing
        avvisi_ = Avvisi(Sub() g = New cls_graffa(2, 60, dh, collegati, t1, t2, 4, 2, 40, 20, cls_GL.classe.C24, cls_S.classe.Classe66,
                                                  cls_pannello.tipo_pannello.OSB3, 600, 0.8, 0, 0))
        Return g
    End Function

    <Fact>
    Public Sub LegnoLegno()
        Dim n As Integer
        Dim g = Graffa(cls_graffa.tipoCollegati.LegnoLegno, 20, 40, n)
        Assert.Equal(0, n)
        ' Fax,rk = 2e-5·350²·d·tef = 2.45·2·40; My,k = 0.2·600·2³
        Assert.Equal(40.0F, g.tef)
        Assert.Equal(196.0F, g.Faxrk)
        Assert.Equal(960.0F, g.Myk)
        ' Kser delle graffe: 350^1.5·2^0.8/80
        Assert.InRange(g.Kser, 142.4, 142.6)
        ' due gambi: nef = 2nf, ogni graffa conta il doppio di Fvrd
        Assert.Equal(210L, g.Fvrd)
        Assert.Equal(2 * g.FconnRd, g.FvrdtotConn)
        Assert.Equal(g.FvrdtotConn * 8, g.Fvrdtot)
        ' testa piccola: governa il lato della testa, 2.45·2·20 + 0.00007·350²·2²
        g = Graffa(cls_graffa.tipoCollegati.LegnoLegno, 20, 40, n, 2)
        Assert.InRange(g.Faxrk, 132.2, 132.4)
    End Sub

    <Fact>
    Public Sub PannelloLegno()
        Dim n As Integer
        Dim g = Graffa(cls_graffa.tipoCollegati.PannelloLegno, 15, 45, n)
        Assert.Equal(0, n)
        ' OSB di 15 mm: fh,1,k = 65·d^-0.7·t1^0.1
        Assert.InRange(g.fh1k, 52.4, 52.5)
        Assert.InRange(g.fh2k, 23.3, 23.4)
        Assert.True(g.Fvrd > 0)
        ' regole del pannello sul pannello: a1 = 15d·0.85
        Assert.Equal(26, g.da1_1)
        Assert.Equal(30, g.da1_2)
    End Sub

    <Fact>
    Public Sub Collegamento_non_ammesso()
        Dim n As Integer
        Dim g = Graffa(cls_graffa.tipoCollegati.AcciaioLegno, 20, 40, n)
        Assert.Equal(1, n)
        Assert.Null(g.Fvrk)
        Assert.Equal(0L, g.Fvrdtot)
    End Sub

End Class
