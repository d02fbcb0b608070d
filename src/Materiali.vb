Namespace Global.Materiali

    '------------------------------------------------------------------
    ' valori caratteristici del legno lamellare (EN 14080) e massiccio (EN 338 / EN 14081)
    ' resistenze e moduli in N/mm², densità in Kg/mc
    '------------------------------------------------------------------
    <System.Serializable()> Public Class ParametriLegno_EN14080_EN14081

        ''' <summary>
        ''' The three text fields are rebuilt on every call to parametri_classe. testo_id is always
        ''' materiale, a space, then testoSintetico.
        ''' </summary>
        Public materiale, testo_id, testoSintetico As String
        ''' <summary>
        ''' valori fills these from each table row. An id with no row leaves them as they were: zero
        ''' on a new object, or the previous class's values on a reused one.
        ''' </summary>
        Public fmk, ft0k, ft90k, fc0k, fc90k, fvk As Single
        ''' <summary>
        ''' beta_c is set only at the end of parametri_classe, from the material family. It never
        ''' comes from the table row. rk is the density in kg/m³; C24, for example, gives 350.
        ''' </summary>
        Public E0mean, E005, E90mean, Gmean, rk, beta_c As Single

        ''' <summary>
        ''' The Select has no Case Else. The strings and beta_c are still rewritten below for any
        ''' id, even one with no table row.
        ''' </summary>
        Public Sub parametri_classe(ByVal id As cls_GL.classe)

            Select Case id
                ' Each row passes arguments in valori's parameter order: fmk, ft0k, ft90k, fc0k,
                ' fc90k, fvk, E0mean, E005, E90mean, Gmean, rk. All are Single, so two swapped
                ' columns would compile and be stored silently.
                Case cls_GL.classe.GL20h : valori(20, 16, 0.5, 20, 2.5, 3.5, 8400, 7000, 300, 650, 340)
                Case cls_GL.classe.GL20c : valori(20, 15, 0.5, 18.5, 2.5, 3.5, 10400, 8600, 300, 650, 355)
                Case cls_GL.classe.GL22h : valori(22, 17.6, 0.5, 22, 2.5, 3.5, 10500, 8800, 300, 650, 370)
                Case cls_GL.classe.GL22c : valori(22, 16, 0.5, 20, 2.5, 3.5, 10400, 8600, 300, 650, 355)
                Case cls_GL.classe.GL24h : valori(24, 19.2, 0.5, 24, 2.5, 3.5, 11500, 9600, 300, 650, 385)
                Case cls_GL.classe.GL24c : valori(24, 17, 0.5, 21.5, 2.5, 3.5, 11000, 9100, 300, 650, 365)
                Case cls_GL.classe.GL26h : valori(26, 20.8, 0.5, 26, 2.5, 3.5, 12100, 10100, 300, 650, 405)
                Case cls_GL.classe.GL26c : valori(26, 19, 0.5, 23.5, 2.5, 3.5, 12000, 10000, 300, 650, 385)
                Case cls_GL.classe.GL28h : valori(28, 22.3, 0.5, 28, 2.5, 3.5, 12600, 10500, 300, 650, 425)
                Case cls_GL.classe.GL28c : valori(28, 19.5, 0.5, 24, 2.5, 3.5, 12500, 10400, 300, 650, 390)
                Case cls_GL.classe.GL30h : valori(30, 24, 0.5, 30, 2.5, 3.5, 13600, 11300, 300, 650, 430)
                Case cls_GL.classe.GL30c : valori(30, 19.5, 0.5, 24.5, 2.5, 3.5, 13000, 10800, 300, 650, 390)
                Case cls_GL.classe.GL32h : valori(32, 25.6, 0.5, 32, 2.5, 3.5, 14200, 11800, 300, 650, 440)
                Case cls_GL.classe.GL32c : valori(32, 19.5, 0.5, 24.5, 2.5, 3.5, 13500, 11200, 300, 650, 400)

                ' The C rows take the StartsWith("C") branch below, so they are labelled softwood
                ' solid timber and get beta_c 0.2.
                Case cls_GL.classe.C14 : valori(14, 7.2, 0.4, 16, 2.0, 3.0, 7000, 4700, 230, 440, 290)
                Case cls_GL.classe.C16 : valori(16, 8.5, 0.4, 17, 2.2, 3.2, 8000, 5400, 270, 500, 310)
                Case cls_GL.classe.C18 : valori(18, 10, 0.4, 18, 2.2, 3.4, 9000, 6000, 300, 560, 320)
                Case cls_GL.classe.C20 : valori(20, 11.5, 0.4, 19, 2.3, 3.6, 9500, 6400, 320, 590, 330)
                Case cls_GL.classe.C22 : valori(22, 13, 0.4, 20, 2.4, 3.8, 10000, 6700, 330, 630, 340)
                Case cls_GL.classe.C24 : valori(24, 14.5, 0.4, 21, 2.5, 4.0, 11000, 7400, 370, 690, 350)
                Case cls_GL.classe.C27 : valori(27, 16.5, 0.4, 22, 2.5, 4.0, 11500, 7700, 380, 720, 360)
                Case cls_GL.classe.C30 : valori(30, 19, 0.4, 24, 2.7, 4.0, 12000, 8000, 400, 750, 380)
                Case cls_GL.classe.C35 : valori(35, 22.5, 0.4, 25, 2.7, 4.0, 13000, 8700, 430, 810, 390)
                Case cls_GL.classe.C40 : valori(40, 26, 0.4, 27, 2.8, 4.0, 14000, 9400, 470, 880, 400)
                Case cls_GL.classe.C45 : valori(45, 30, 0.4, 29, 2.9, 4.0, 15000, 10000, 500, 940, 410)
                Case cls_GL.classe.C50 : valori(50, 33.5, 0.4, 30, 3.0, 4.0, 16000, 10700, 530, 1000, 430)

                ' The D rows match neither prefix test, so the Else branch labels them hardwood
                ' solid timber.
                Case cls_GL.classe.D18 : valori(18, 11, 0.6, 18, 4.8, 3.5, 9500, 8000, 630, 590, 475)
                Case cls_GL.classe.D24 : valori(24, 14, 0.6, 21, 4.9, 3.7, 10000, 8400, 670, 620, 485)
                Case cls_GL.classe.D27 : valori(27, 16, 0.6, 22, 5.1, 3.8, 10500, 8800, 700, 660, 510)
                Case cls_GL.classe.D30 : valori(30, 18, 0.6, 24, 5.3, 3.9, 11000, 9200, 730, 690, 530)
                Case cls_GL.classe.D35 : valori(35, 21, 0.6, 25, 5.4, 4.1, 12000, 10100, 800, 750, 540)
                Case cls_GL.classe.D40 : valori(40, 24, 0.6, 27, 5.5, 4.2, 13000, 10900, 870, 810, 550)
                Case cls_GL.classe.D45 : valori(45, 27, 0.6, 29, 5.8, 4.4, 13500, 11300, 900, 840, 580)
                Case cls_GL.classe.D50 : valori(50, 30, 0.6, 30, 6.2, 4.5, 14000, 11800, 930, 880, 620)
                Case cls_GL.classe.D55 : valori(55, 33, 0.6, 32, 6.6, 4.7, 15500, 13000, 1030, 970, 660)
                Case cls_GL.classe.D60 : valori(60, 36, 0.6, 33, 10.5, 4.8, 17000, 14300, 1130, 1060, 700)
                Case cls_GL.classe.D65 : valori(65, 39, 0.6, 35, 11.3, 5.0, 18500, 15500, 1230, 1160, 750)
                Case cls_GL.classe.D70 : valori(70, 42, 0.6, 36, 12.0, 5.0, 20000, 16800, 1330, 1250, 800)
                Case cls_GL.classe.D75 : valori(75, 45, 0.6, 37, 12.8, 5.0, 22000, 18500, 1470, 1380, 850)
                Case cls_GL.classe.D80 : valori(80, 48, 0.6, 38, 13.5, 5.0, 24000, 20200, 1600, 1500, 900)

                ' id.ToString() gives "GL70lat" here, which also starts with "GL". This is why it
                ' is tested on its own first below.
                Case cls_GL.classe.GL70lat : valori(70, 55, 0.6, 49.9, 12.3, 3.8, 16700, 15300, 470, 850, 730)
            End Select

            ' lamellare: beta_c 0.1, massiccio: beta_c 0.2
            testoSintetico = id.ToString()
            ' This test must come before StartsWith("GL"). Otherwise GL70lat would be labelled
            ' glued laminated timber and keep the text "GL70lat".
            If id = cls_GL.classe.GL70lat Then
                testoSintetico = "GL70"
                materiale = "Legno lamellare di latifoglia"
            ElseIf testoSintetico.StartsWith("GL") Then
                materiale = "Legno lamellare incollato"
            ElseIf testoSintetico.StartsWith("C") Then
                materiale = "Legno massiccio di conifera"
            Else
                materiale = "Legno massiccio di latifoglia"
            End If
            ' The choice follows the materiale prefix. Both laminated labels, GL70lat included,
            ' give 0.1, and the C and D classes give 0.2. For example GL24h gives 0.1 and C24
            ' gives 0.2.
            beta_c = If(materiale.StartsWith("Legno lamellare"), 0.1, 0.2)
            ' For example C24 gives "Legno massiccio di conifera C24".
            testo_id = materiale & " " & testoSintetico

        End Sub

        ''' <summary>
        ''' valori sets only the eleven numeric fields taken from the table. beta_c and the strings
        ''' are left to parametri_classe.
        ''' </summary>
        Private Sub valori(fmk_ As Single, ft0k_ As Single, ft90k_ As Single, fc0k_ As Single, fc90k_ As Single, fvk_ As Single,
                           E0mean_ As Single, E005_ As Single, E90mean_ As Single, Gmean_ As Single, rk_ As Single)
            fmk = fmk_
            ft0k = ft0k_
            ft90k = ft90k_
            fc0k = fc0k_
            fc90k = fc90k_
            fvk = fvk_
            E0mean = E0mean_
            E005 = E005_
            E90mean = E90mean_
            Gmean = Gmean_
            rk = rk_
        End Sub

    End Class

    '------------------------------------------------------------------
    ' pannelli a base di legno: compensato (EN 636), OSB (EN 300), particelle (EN 312), gessofibra
    ' la densità rk è quella dichiarata dal produttore e la imposta il chiamante
    '------------------------------------------------------------------
    Public Class ParametriPannelliEN636_300_312

        ''' <summary>
        ''' Nothing in this class writes rk; it keeps whatever the caller has stored.
        ''' </summary>
        Public rk As Single
        Public materiale, testo_id As String
        ''' <summary>
        ''' parametri_classe sets indice_classe and tipo to the same id.
        ''' </summary>
        Public indice_classe, tipo As cls_pannello.tipo_pannello
        Public tipoGenerale As cls_pannello.tipo_GenericoPannello

        Public Sub parametri_classe(id As cls_pannello.tipo_pannello)

            indice_classe = id
            tipo = id

            Select Case id
                Case cls_pannello.tipo_pannello.CompensatoTipo1, cls_pannello.tipo_pannello.CompensatoTipo2, cls_pannello.tipo_pannello.CompensatoTipo3
                    tipoGenerale = cls_pannello.tipo_GenericoPannello.Compensato
                    materiale = "Pannello di compensato"
                    ' The suffix is the offset from CompensatoTipo1 plus 1. So CompensatoTipo1
                    ' gives "Compensato EN 636-1".
                    testo_id = "Compensato EN 636-" & (id - cls_pannello.tipo_pannello.CompensatoTipo1 + 1)
                Case cls_pannello.tipo_pannello.OSB3, cls_pannello.tipo_pannello.OSB4
                    tipoGenerale = cls_pannello.tipo_GenericoPannello.OSB
                    materiale = "Pannello OSB"
                    ' The suffix is the offset from OSB3 plus 3. So OSB3 gives "OSB/3 EN 300".
                    testo_id = "OSB/" & (id - cls_pannello.tipo_pannello.OSB3 + 3) & " EN 300"
                Case cls_pannello.tipo_pannello.fermacell
                    tipoGenerale = cls_pannello.tipo_GenericoPannello.fibraGesso
                    materiale = "Lastra in gessofibra"
                    testo_id = "Lastra in gessofibra"
                ' Any id not named above is treated as a particle board. Its suffix is the offset
                ' from particelleP4 plus 4, so particelleP4 gives "Particelle P4 EN 312".
                Case Else
                    tipoGenerale = cls_pannello.tipo_GenericoPannello.particelle
                    materiale = "Pannello di particelle"
                    testo_id = "Particelle P" & (id - cls_pannello.tipo_pannello.particelleP4 + 4) & " EN 312"
            End Select

        End Sub

        ''' <summary>
        ''' Each integer id from CompensatoTipo1 up to fermacell becomes one row, in numeric order.
        ''' parametri_classe is called for each, so afterwards the object's fields describe
        ''' fermacell, not any earlier selection.
        ''' </summary>
        Public Sub carica_lista_classi(ByVal lb As ListBox)
            lb.Items.Clear()
            ' With OwnerDrawFixed the ListBox does not paint its items. Each 18-pixel row is drawn
            ' by the DrawItem event.
            lb.DrawMode = DrawMode.OwnerDrawFixed
            lb.ItemHeight = 18

            Dim id As cls_pannello.tipo_pannello = cls_pannello.tipo_pannello.CompensatoTipo1
            ' The test sits at the bottom of the loop, so the first id is always added before any
            ' comparison.
            Do
                parametri_classe(id)
                lb.Items.Add(testo_id)
                id += 1
            Loop Until id > cls_pannello.tipo_pannello.fermacell
        End Sub

        ''' <summary>
        ''' List position i holds id CompensatoTipo1 + i, so sel is a position and not an enum
        ''' value. This overload also leaves the fields set for fermacell.
        ''' </summary>
        Public Sub carica_lista_classi(ByVal cb As ComboBox, ByVal sel As Short)
            cb.Items.Clear()

            Dim id As cls_pannello.tipo_pannello = cls_pannello.tipo_pannello.CompensatoTipo1
            Do
                parametri_classe(id)
                cb.Items.Add(testo_id)
                id += 1
            Loop Until id > cls_pannello.tipo_pannello.fermacell
            ' Setting SelectedIndex raises SelectedIndexChanged. A value of -1 clears the
            ' selection, and a value at or past the item count throws.
            cb.SelectedIndex = sel
        End Sub

    End Class

End Namespace
