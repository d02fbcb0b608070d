<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' MsgBox e MessageBox.Show sono modali: un Timer chiude le finestre aperte mentre gira crea e
''' ne restituisce il numero.
''' </summary>
Module Finestre
    Function Avvisi(crea As Action) As Integer
        Dim n As Integer
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    f.Close()
                                    n += 1
                                Next
                            End Sub
        tm.Start()
        crea()
        tm.Stop()
        tm.Dispose()
        Return n
    End Function
End Module
