' Wraps a ParametriPannelliEN636_300_312 object and passes work on to it. The constructor and the
' rk property both read and write rk on that object. parametri_classe asks the object to load a
' class, then copies the results into public fields, which change only when that method runs.
Imports System.Windows.Forms
Imports Materiali

Public Class cls_pannello
    Dim classeLib As New ParametriPannelliEN636_300_312 'tipologia e parametri di calcolo a rifetimento
    Public materiale As String
    Public tipo As tipo_pannello
    Public tipoGenerale As tipo_GenericoPannello
    Public testo_id As String
    Private fc90k As Single
    Private fmk, fck, fvk As Single
    Const no_cl As Short = 10
    Public indice_classe As tipo_pannello
    'proprietà
    Public definito As Boolean


    Public Enum tipo_GenericoPannello

        none
        Compensato
        OSB
        particelle
        fibraGesso

    End Enum

    Public Enum tipo_pannello

        CompensatoTipo1
        CompensatoTipo2
        CompensatoTipo3
        OSB3
        OSB4
        particelleP4
        particelleP5
        particelleP6
        particelleP7
        fermacell

    End Enum

    ''' <summary>
    ''' Sets rk directly on the wrapped object instead of through the property, so definito stays
    ''' False even when rk_ is positive.
    ''' </summary>
    Public Sub New(rk_ As Single)
        Me.classeLib.rk = rk_
    End Sub

#Region "DEPRECATE"

    '------------------------------------------------------------------
    ' funzione che mi carica i parametri della classe di resistenza del pannello
    '------------------------------------------------------------------
    Public Sub parametri_classe(id As tipo_pannello)

        ' This call must come before the copies below, because they read the values it leaves on
        ' classeLib.
        classeLib.parametri_classe(id)

        indice_classe = classeLib.indice_classe
        tipo = classeLib.tipo

        tipoGenerale = classeLib.tipoGenerale
        materiale = classeLib.materiale
        testo_id = classeLib.testo_id

    End Sub
#End Region

    '-------------------------------------------------------------------
    'resistenza caratteristica del pannello dichiarata dal produttore
    '-------------------------------------------------------------------
    Public Property rk() As Object
        Get
            Return Me.classeLib.rk
        End Get

        Set(ByVal value As Object)
            Me.classeLib.rk = value
            ' The check reads the value after it is stored, so any value of 0 or below clears
            ' definito, while 2.5, for example, sets it to True.
            If Me.classeLib.rk > 0 Then
                definito = True
            Else
                definito = False
            End If
        End Set
    End Property


#Region "DEPRECATED"
    '---------------------------------------------------------------
    ' funzione che mi carica la lista nel comboBox
    '---------------------------------------------------------------
    Public Sub carica_lista_classi(lb As ListBox)

        ' Passes the control straight to the wrapped object, which fills it.
        classeLib.carica_lista_classi(lb)

    End Sub

    '-------------------------------------------------------------
    ' carica classi in combobox
    '-------------------------------------------------------------
    Public Sub carica_lista_classi(cb As ComboBox, sel As Short)

        classeLib.carica_lista_classi(cb, sel)

    End Sub
#End Region

End Class
