''' <summary>
''' An equipment the service keeps on-line: it reports each event as an AFD line and its connection
''' state, and lends its connection to a Com8x session while paused.
''' </summary>
Public MustInherit Class EquipamentoOnline

    Public Event RecebeuEvento(codigoEquipamento As String, linhaAfd As String)
    Public Event MudouEstadoConexao(codigoEquipamento As String, conectado As Boolean)
    Public Event GerouException(codigoEquipamento As String, excecao As Exception)

    Public MustOverride Sub IniciarOnline()
    Public MustOverride Sub PararOnline()
    Public MustOverride Sub PausarOnline()
    Public MustOverride Sub ContinuarOnline()
    Public MustOverride ReadOnly Property Conectado As Boolean
    Public MustOverride ReadOnly Property Stream As System.IO.Stream

    Protected Sub InformaEvento(codigoEquipamento As String, linhaAfd As String)
        RaiseEvent RecebeuEvento(codigoEquipamento, linhaAfd)
    End Sub

    Protected Sub InformaEstadoConexao(codigoEquipamento As String, conectado As Boolean)
        RaiseEvent MudouEstadoConexao(codigoEquipamento, conectado)
    End Sub

    Protected Sub InformaException(codigoEquipamento As String, excecao As Exception)
        RaiseEvent GerouException(codigoEquipamento, excecao)
    End Sub

End Class
