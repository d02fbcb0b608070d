''' <summary>
''' Checks the material classes behind the connection calculations: timber and glulam (cls_GL),
''' steel (cls_S) and panels (cls_pannello). Each test picks a class by calling parametri_classe or
''' by assigning indice_Classe, then compares strengths, densities and labels with fixed values. The
''' list tests fill WinForms controls and check the item count, the selected index and that the
''' selected text equals testo_id of the matching class. Every test builds its own instances, so
''' nothing is shared between tests.
''' </summary>
Public Class MaterialiTest

    <Fact>
    Public Sub Classi_di_legno()
        Dim l As New cls_GL
        l.parametri_classe(cls_GL.classe.C24)
        Assert.Equal(24.0F, l.fmk)
        Assert.Equal(4.0F, l.fvk)
        Assert.Equal(11000.0F, l.E0mean)
        Assert.Equal(350.0F, l.rk)
        Assert.Equal(0.2F, l.beta_c)
        Assert.Contains("C24", l.testo_id)
        ' Assigning indice_Classe alone reloads the parameters, since the next asserts read GL24h
        ' values with no call to parametri_classe.
        l.indice_Classe = cls_GL.classe.GL24h
        Assert.Equal(cls_GL.classe.GL24h, l.indice_Classe)
        Assert.Equal(19.2F, l.ft0k)
        Assert.Equal(9600.0F, l.E005)
        Assert.Equal(385.0F, l.rk)
        Assert.Equal(0.1F, l.beta_c)
        Assert.Equal("GL24h", l.testoSintetico)
    End Sub

    <Fact>
    Public Sub Liste_di_legno()
        Dim l As New cls_GL
        Dim lb As New ListBox
        l.carica_lista_classi(lb)
        Assert.Equal(26, lb.Items.Count)
        l.parametri_classe(cls_GL.classe.GL20h)
        ' Item 0 is the GL20h text, so the list starts with GL20h.
        Assert.Equal(l.testo_id, lb.Items(0))
        Dim cb As New ComboBox
        ' The second argument is the index to select; index 19 is C24, as the last assert shows.
        l.carica_lista_classi(cb, 19)
        Assert.Equal(26, cb.Items.Count)
        Assert.Equal(19, cb.SelectedIndex)
        l.parametri_classe(cls_GL.classe.C24)
        Assert.Equal(l.testo_id, cb.SelectedItem)
    End Sub

    <Fact>
    Public Sub Classi_di_acciaio()
        Dim s As New cls_S
        s.parametri_classe(cls_S.classe.S355)
        Assert.Equal(510.0F, s.fuk)
        Assert.Equal(355.0F, s.fyk)
        s.indice_Classe = cls_S.classe.Classe88
        Assert.Equal(cls_S.classe.Classe88, s.indice_Classe)
        ' 640 = 0.8·800, with the 800 of class 8.8 shown below as fuk.
        Assert.Equal(640.0F, s.fyk)
        ' classe 6.6: fyk = 0.6·600
        s.indice_Classe = cls_S.classe.Classe66
        Assert.Equal(360.0F, s.fyk)
        s.indice_Classe = cls_S.classe.Classe88
        ' cambia nome ma tiene le resistenze della 8.8
        s.parametri_classeSenzaResistenza(cls_S.classe.S235)
        Assert.Equal("Acciaio tipo S235", s.materiale)
        Assert.Equal(800.0F, s.fuk)
        Assert.Equal(640.0F, s.fyk)
    End Sub

    <Fact>
    Public Sub Liste_di_acciaio()
        Dim s As New cls_S
        Dim lb As New ListBox
        s.carica_lista_classi(lb)
        ' Nine steel classes, with 10.9 last at index 8.
        Assert.Equal(9, lb.Items.Count)
        Assert.Equal("Acciaio classe 10.9", lb.Items(8))
        Dim cb As New ComboBox
        ' Index 2 is S355.
        s.carica_lista_classi(cb, 2)
        Assert.Equal("Acciaio tipo S355", cb.SelectedItem)
        s.parametri_classe(cls_S.classe.S355)
        Dim lv As New ListView
        Dim lab As New Label
        s.carica_lista_caratteristiche(lv, lab)
        ' Four rows; row 0 holds fuk as text in subitem 1, row 3 is rk, and the label gets the
        ' material name.
        Assert.Equal(4, lv.Items.Count)
        Assert.Equal("510", lv.Items(0).SubItems(1).Text)
        Assert.Equal("rk", lv.Items(3).Text)
        Assert.Equal("Acciaio tipo S355", lab.Text)
    End Sub

    <Fact>
    Public Sub Pannelli()
        ' The constructor argument is the density, kept through every later class change.
        Dim p As New cls_pannello(600)
        Assert.Equal(600.0F, CSng(p.rk))
        Dim generale = {cls_pannello.tipo_GenericoPannello.Compensato, cls_pannello.tipo_GenericoPannello.Compensato,
                        cls_pannello.tipo_GenericoPannello.Compensato, cls_pannello.tipo_GenericoPannello.OSB,
                        cls_pannello.tipo_GenericoPannello.OSB, cls_pannello.tipo_GenericoPannello.particelle,
                        cls_pannello.tipo_GenericoPannello.particelle, cls_pannello.tipo_GenericoPannello.particelle,
                        cls_pannello.tipo_GenericoPannello.particelle, cls_pannello.tipo_GenericoPannello.fibraGesso}
        Dim nomi As New HashSet(Of String)
        ' Casts 0 to 9 to each panel type in turn, with generale giving the expected family at the
        ' same index.
        For i = 0 To 9
            p.parametri_classe(CType(i, cls_pannello.tipo_pannello))
            Assert.Equal(CType(i, cls_pannello.tipo_pannello), p.tipo)
            Assert.Equal(generale(i), p.tipoGenerale)
            Assert.False(String.IsNullOrEmpty(p.materiale))
            nomi.Add(p.testo_id)
        Next
        ' All ten types have distinct testo_id texts.
        Assert.Equal(10, nomi.Count)
        ' la densità resta quella dichiarata
        Assert.Equal(600.0F, CSng(p.rk))
        ' definito follows rk: true at 650, false at 0.
        p.rk = 650
        Assert.True(p.definito)
        p.rk = 0
        Assert.False(p.definito)
    End Sub

    <Fact>
    Public Sub Liste_di_pannelli()
        Dim p As New cls_pannello(600)
        Dim lb As New ListBox
        p.carica_lista_classi(lb)
        Assert.Equal(10, lb.Items.Count)
        Dim cb As New ComboBox
        p.carica_lista_classi(cb, 3)
        Assert.Equal(10, cb.Items.Count)
        Assert.Equal(3, cb.SelectedIndex)
        p.parametri_classe(cls_pannello.tipo_pannello.OSB3)
        Assert.Equal(p.testo_id, cb.SelectedItem)
    End Sub

End Class
