' Giunto chiodato legno-legno: chiodi lisci d 4 mm lunghi 90 mm (testa 8 mm), elementi di 40 e 60 mm
' in C24, acciaio 6.6, 2 file da 5 chiodi a 48 mm (12d), senza preforo, kmod 0.8, forza lungo la fibra.
Module Esempio
    Sub Main()
        Dim c As New cls_chiodi(4, 90, 8, cls_chiodi.tipoCollegati.LegnoLegno, 40, 60, 5, 2, 48, 20,
                                cls_GL.classe.C24, cls_S.classe.Classe66, cls_pannello.tipo_pannello.OSB3, 0,
                                False, False, False, 0, 0.8, 0, 0)
        For i = 1 To 6
            Console.WriteLine("Fvrk(" & i & ") = " & c.Fvrk(i).c & " N (elemento " & c.Fvrk(i).elemento & ")")
        Next
        Console.WriteLine("Fvrd = " & c.Fvrd & " N, Fvrdtot = " & c.Fvrdtot & " N, nef = " & Format(c.nef, "0.00"))
        Console.WriteLine("distanze minime elemento 1: a1 = " & c.da1_1 & ", a2 = " & c.da2_1 & ", a3f = " & c.da3f_1 &
                          ", a3c = " & c.da3c_1 & ", a4f = " & c.da4f_1 & ", a4c = " & c.da4c_1 & " mm")
    End Sub
End Module
