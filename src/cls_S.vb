' Holds the properties of one structural steel grade or bolt class and loads them into Windows
' Forms controls. Choosing a class through indice_Classe or parametri_classe fills the shared
' public fields fuk, fyk, E, rk, materiale and testo_id. parametri_classeSenzaResistenza fills
' them too, but leaves fuk and fyk as they were. Both list-loading methods call parametri_classe
' for every class in turn, so they leave the fields describing Classe109.
' carica_lista_caratteristiche only reads the fields, so a class should be chosen again before it
' is called.
Imports System.Windows.Forms

<System.Serializable()> _
Public Class cls_S


    Public materiale, testo_id As String

    ''' <summary>
    ''' fuk and fyk are strengths and E a modulus, shown in N/mmq; rk is a density in Kg/mc, as
    ''' labelled in carica_lista_caratteristiche.
    ''' </summary>
    Public S, fuk, fyk, E, rk As Single

    ''' <summary>
    ''' The loaders walk members 0 to no_cl - 1, so a list index equals the enum value; a new member
    ''' needs no_cl raised and a Case in both parametri methods.
    ''' </summary>
    Public Enum classe
        S235
        S275
        S355
        S440
        Classe46
        Classe56
        Classe66
        Classe88
        Classe109
    End Enum

    Private _S As classe


    ''' <summary>
    ''' Must equal the count of classe members (nine); a smaller value leaves classes out of the
    ''' lists.
    ''' </summary>
    Const no_cl As Short = 9

    Dim indice_classe_ As classe

    ''' <summary>
    ''' Untyped, so the getter returns a boxed classe and the setter's Object is converted
    ''' implicitly to classe when passed to parametri_classe.
    ''' </summary>
    Public Property indice_Classe()
        Get
            indice_Classe = indice_classe_
        End Get
        Set(ByVal value As Object)
            parametri_classe(value)
        End Set
    End Property

    ''' <summary>
    ''' E and rk are the same for every class and are set first. A value outside the enum matches no
    ''' Case, so fuk, fyk and the texts keep their previous values.
    ''' </summary>
    Sub parametri_classe(ByVal id As classe)

        indice_classe_ = id
        _S = id

        E = 210000
        rk = 7850

        Select Case id

            Case classe.S235
                indice_classe_ = classe.S235
                fuk = 360
                fyk = 235

                materiale = "Acciaio tipo S235"
                testo_id = "Acciaio tipo S235"

            Case classe.S275

                indice_classe_ = classe.S275
                fuk = 430
                fyk = 275

                materiale = "Acciaio tipo S275"
                testo_id = "Acciaio tipo S275"

            Case classe.S355

                indice_classe_ = classe.S355
                fuk = 510
                fyk = 355

                materiale = "Acciaio tipo S355"
                testo_id = "Acciaio tipo S355"

            Case classe.S440

                indice_classe_ = classe.S440
                fuk = 550
                fyk = 440

                materiale = "Acciaio tipo S440"
                testo_id = "Acciaio tipo S440"

            ' For the x.y bolt classes fuk = x * 100 and fyk = fuk * 0.y, e.g. 4.6 gives 400 and
            ' 400 * 0.6 = 240.
            Case classe.Classe46

                indice_classe_ = classe.Classe46
                fuk = 400
                fyk = 240

                materiale = "Acciaio classe 4.6"
                testo_id = "Acciaio classe 4.6"

            Case classe.Classe56

                indice_classe_ = classe.Classe56
                fuk = 500
                fyk = 300

                materiale = "Acciaio classe 5.6"
                testo_id = "Acciaio classe 5.6"

            Case classe.Classe66

                indice_classe_ = classe.Classe66
                fuk = 600
                fyk = 360

                materiale = "Acciaio classe 6.6"
                testo_id = "Acciaio classe 6.6"

            Case classe.Classe88

                indice_classe_ = classe.Classe88
                fuk = 800
                fyk = 640 '0,80 * fuk

                materiale = "Acciaio classe 8.8"
                testo_id = "Acciaio classe 8.8"

            Case classe.Classe109

                indice_classe_ = classe.Classe109
                fuk = 1000
                fyk = 900

                materiale = "Acciaio classe 10.9"
                testo_id = "Acciaio classe 10.9"

        End Select

    End Sub
    ''' <summary>
    ''' Same selection as parametri_classe, but fuk and fyk keep whatever values they already hold.
    ''' </summary>
    Sub parametri_classeSenzaResistenza(ByVal id As classe)

        indice_classe_ = id
        _S = id

        E = 210000
        rk = 7850

        Select Case id

            Case classe.S235
                indice_classe_ = classe.S235

                materiale = "Acciaio tipo S235"
                testo_id = "Acciaio tipo S235"

            Case classe.S275

                indice_classe_ = classe.S275

                materiale = "Acciaio tipo S275"
                testo_id = "Acciaio tipo S275"

            Case classe.S355

                indice_classe_ = classe.S355

                materiale = "Acciaio tipo S355"
                testo_id = "Acciaio tipo S355"

            Case classe.S440

                indice_classe_ = classe.S440

                materiale = "Acciaio tipo S440"
                testo_id = "Acciaio tipo S440"

            Case classe.Classe46

                indice_classe_ = classe.Classe46

                materiale = "Acciaio classe 4.6"
                testo_id = "Acciaio classe 4.6"

            Case classe.Classe56

                indice_classe_ = classe.Classe56

                materiale = "Acciaio classe 5.6"
                testo_id = "Acciaio classe 5.6"

            Case classe.Classe66

                indice_classe_ = classe.Classe66

                materiale = "Acciaio classe 6.6"
                testo_id = "Acciaio classe 6.6"

            Case classe.Classe88

                indice_classe_ = classe.Classe88

                materiale = "Acciaio classe 8.8"
                testo_id = "Acciaio classe 8.8"

            Case classe.Classe109

                indice_classe_ = classe.Classe109
                materiale = "Acciaio classe 10.9"
                testo_id = "Acciaio classe 10.9"

        End Select

    End Sub
    ''' <summary>
    ''' Items are added in enum order, so item i names classe i. OwnerDrawFixed means the ListBox
    ''' shows its text only if a DrawItem handler paints each item.
    ''' </summary>
    Sub carica_lista_classi(ByVal lb As ListBox)

        With lb
            .Items.Clear()
            .DrawMode = DrawMode.OwnerDrawFixed
            .ItemHeight = 18

            For i As classe = 0 To no_cl - 1
                parametri_classe(i)
                .Items.Add(testo_id)

            Next
        End With

    End Sub

    ''' <summary>
    ''' sel must be from -1 to 8 or setting SelectedIndex throws; setting it also raises
    ''' SelectedIndexChanged.
    ''' </summary>
    Sub carica_lista_classi(ByVal lb As ComboBox, ByVal sel As Short)

        With lb
            .Items.Clear()
            .ItemHeight = 18

            For i As classe = 0 To no_cl - 1
                parametri_classe(i)
                .Items.Add(testo_id)
            Next

            .SelectedIndex = sel
        End With

    End Sub

    Sub carica_lista_caratteristiche(ByVal lv As ListView, ByVal lb As Label)

        With lv

            ' Clear removes columns as well as items, so the three columns do not pile up on
            ' repeated calls and rows 0 to 3 below are the new ones.
            .Clear()
            .View = View.Details
            .GridLines = True
            .Columns.Add("", 50, HorizontalAlignment.Left)
            .Columns.Add("", 60, HorizontalAlignment.Left)
            .Columns.Add("", 48, HorizontalAlignment.Left)

            .Items.Add("fuk")
            .Items(0).SubItems.Add(Format(fuk, "#0"))
            .Items(0).SubItems.Add("N/mmq")

            .Items.Add("fyk")
            ' Only fyk shows two decimals; the other values are rounded to whole numbers, e.g.
            ' 210000 shows as "210000".
            .Items(1).SubItems.Add(Format(fyk, "#0.00"))
            .Items(1).SubItems.Add("N/mmq")

            .Items.Add("E")
            .Items(2).SubItems.Add(Format(E, "#0"))
            .Items(2).SubItems.Add("N/mmq")

            .Items.Add("rk")
            .Items(3).SubItems.Add(Format(rk, "#0"))
            .Items(3).SubItems.Add("Kg/mc")


        End With

        With lb

            .Text = materiale

        End With

    End Sub

End Class
