<System.Serializable()> Public Class cls_GL

#Region " ENUM & PAROLE"


    Private _GL As classe
    Private Const no_cl As Short = 26
    Private indice_classe_ As classe

    Public Sub parametri_classe(ByVal id As classe)

        ' The library lookup must run before the copy below, which reads the values it has just
        ' loaded.
        classeLib.parametri_classe(id)

        indice_classe_ = id
        _GL = id
        With classeLib
            Me.fmk = .fmk
            Me.ft0k = .ft0k
            Me.ft90k = .ft90k
            Me.fc0k = .fc0k
            Me.fc90k = .fc90k
            Me.fvk = .fvk
            Me.E0mean = .E0mean
            Me.E005 = .E005
            Me.E90mean = .E90mean
            Me.Gmean = .Gmean
            Me.rk = .rk
            Me.beta_c = .beta_c
            Me.materiale = .materiale
            Me.testo_id = .testo_id
            Me.testoSintetico = .testoSintetico

        End With

    End Sub

    Public Sub carica_lista_classi(ByVal lb As ListBox)
        lb.Items.Clear()
        lb.DrawMode = DrawMode.OwnerDrawFixed
        lb.ItemHeight = 18

        With lb
            ' This lists only GL20h to C50, which is 26 entries. The D grades and later values are
            ' left out, and list position equals the enum value.
            Dim id As classe = classe.GL20h
            Do
                parametri_classe(id)
                .Items.Add(testo_id)
                ' This walk through the grades overwrites every field, so afterwards the object
                ' holds the C50 values, not the earlier selection.
                id += 1
            Loop Until id > classe.C50
        End With

    End Sub

    Public Sub carica_lista_classi(ByVal cb As ComboBox, ByVal sel As Short)
        cb.Items.Clear()

        With cb
            Dim id As classe = classe.GL20h
            Do
                parametri_classe(id)
                .Items.Add(testo_id)
                id += 1
            Loop Until id > classe.C50
            ' sel must lie between 0 and 25, or setting SelectedIndex throws.
            .SelectedIndex = sel
        End With
    End Sub

#End Region

#Region "VARIABILI PUBBLICHE"
    Public materiale As String
    Public tipo As tipo_legno
    <System.Serializable()> Public Enum tipo_legno
        Massiccio
        lamellare
    End Enum


    Public testo_id As String
    Public testoSintetico As String

    '###############################################################################
    '  Valori caratteristici
    '###############################################################################

    '   resistenza

    Public fmk As Single             'resistenza per flessione [N/mm²]

    Public ft0k As Single            'resistenza per trazione parallela [N/mm²]

    Public ft90k As Single           '....      .....   .....
    '   perpendicolari alle fibre [N/mm²]

    Public fc0k As Single            'resistenza per compressione parallela [N/mm²]

    Public fc90k As Single
    Public fvk As Single

    '   modulo di elasticità

    Public E0mean As Single          'modulo di elasticità parallela medio [N/mm²]
    Public E005 As Single
    Public E90mean As Single         'modulo di elasticità medio perpendicolare
    '         alle fibre [N/mm²]

    '   modulo di elasticità tangenziale
    Public Gmean As Single           'modulo di elasticità tangenziale medio [N/mm²]

    Public rk As Single              'densità caratteristica [kg/m³]
    Public rm As Single

    '   coefficienti di calcolo
    Public beta_c As Single          'ripresa di umidità    [-]

    Public Property indice_Classe As Object
        Get
            indice_Classe = indice_classe_

        End Get


        Set(ByVal value As Object)
            ' value must convert to an integer or the conversion throws. Integers outside the enum
            ' are not rejected here.
            parametri_classe(value)
        End Set


    End Property


#End Region

    Private classeLib As New Materiali.ParametriLegno_EN14080_EN14081

    ''' <summary>
    ''' The list index depends on this order, so inserting a member at or before C50 shifts the
    ''' saved selection indices.
    ''' </summary>
    Public Enum classe
        GL20h
        GL20c
        GL22h
        GL22c
        GL24h
        GL24c
        GL26h
        GL26c
        GL28h
        GL28c
        GL30h
        GL30c
        GL32h
        GL32c

        C14
        C16
        C18
        C20
        C22
        C24
        C27
        C30
        C35
        C40
        C45
        C50

        D30
        D35
        D40
        D50
        D60
        D70
        D24

        GL70lat
        D18
        D27
        D45
        D55
        D65
        D75
        D80
    End Enum
End Class
