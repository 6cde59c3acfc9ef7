Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports Galnelia.Com8x

''' <summary>
''' The on-line service (Online) as its clients see it. The operations that ComunicacaoPrisma calls with the
''' equipment code take that code first.
''' </summary>
<ServiceContract(CallbackContract:=GetType(IComunicacaoCallback), SessionMode:=SessionMode.Required)>
Public Interface IServidorComunicacao

    ''' <summary>
    ''' Every operation here is request-reply, so the caller waits until the service's method
    ''' returns. The required session carries the callback contract on the same duplex channel.
    ''' </summary>
    <OperationContract()> Sub AdicionarClienteContexto()
    <OperationContract()> Sub LiberarAcesso(nIdentificador As String, equipamentoId As Integer)
    <OperationContract()> Sub Cancelar()

    <OperationContract()> Sub IniciarEnviarDataHora(CodigoEquipamento As String)
    ''' <summary>
    ''' DataTable arguments travel serialized inside one message. ClienteWcfOnline raises
    ''' MaxBufferSize to 50 times its default (65,536 × 50 = 3,276,800 bytes) and lifts the reader
    ''' quotas, so large tables such as Pessoas fit.
    ''' </summary>
    <OperationContract()> Sub IniciarEnviarListaAcesso(CodigoEquipamento As String, Pessoas As DataTable, Horarios As DataTable, Periodos As DataTable)
    <OperationContract()> Sub IniciarEnviarSirenes(CodigoEquipamento As String, Sirenes As DataTable)
    <OperationContract()> Sub IniciarEnviarFeriados(CodigoEquipamento As String, Feriados As DataTable)
    <OperationContract()> Sub IniciarEnviarMensagensEspecificas(CodigoEquipamento As String, Mensagens As DataTable)
    <OperationContract()> Sub IniciarEnviarFuncoes(CodigoEquipamento As String, Funcoes As DataTable)
    <OperationContract()> Sub IniciarReceberRegistros(CodigoEquipamento As String)
    <OperationContract()> Sub IniciarListarDigitais(CodigoEquipamento As String)
    <OperationContract()> Sub IniciarApagarTodasDigitais(CodigoEquipamento As String)
    <OperationContract()> Sub IniciarApagarDigitais(CodigoEquipamento As String, Lista As DataTable)
    <OperationContract()> Sub IniciarReceberDigitais(CodigoEquipamento As String, Lista As DataTable)
    <OperationContract()> Sub IniciarEnviarDigitais(CodigoEquipamento As String, Lista As DataTable)
    <OperationContract()> Sub IniciarEnviarEmpregadorOrion6(CodigoEquipamento As String, Empregador As DataTable)
    <OperationContract()> Sub IniciarEnviarFuncionariosOrion6(CodigoEquipamento As String, Funcionarios As DataTable)
    <OperationContract()> Sub IniciarReceberRegistrosOrion6(CodigoEquipamento As String, Data As Date)
    ''' <summary>
    ''' Takes the numeric equipment id, not the equipment code string that the Iniciar operations
    ''' take.
    ''' </summary>
    <OperationContract()> Function RetornaStatusComunicacao(EquipamentoId As Integer) As Boolean

    ''' <summary>
    ''' With AsyncPattern, WCF pairs this Begin method with EndCapturarUmaDigital by name and calls
    ''' the wire operation CapturarUmaDigital. That is why the End method has no attribute of its
    ''' own and why the synchronous declaration below can stand beside it.
    ''' </summary>
    <OperationContract(AsyncPattern:=True)> Function BeginCapturarUmaDigital(templateComparar As Byte(), fazerCadastramento As Boolean, callback As AsyncCallback, estado As Object) As IAsyncResult
    Function EndCapturarUmaDigital(resultado As IAsyncResult) As BiometriaSecullum.TemplateScanner
    <OperationContract()> Function CapturarUmaDigital(templateComparar() As Byte, fazerCadastramento As Boolean) As BiometriaSecullum.TemplateScanner
    <OperationContract()> Sub CancelarCapturarUmaDigital()
    <OperationContract()> Function RetornarConfiguracaoSecBio() As String
    <OperationContract()> Function ConferirDigital(template() As Byte, digitalId As Integer) As Boolean

    <OperationContract()> Function Conectar(configuracao As String) As Comunicacao8x.ResultadoConectar
    <OperationContract()> Sub Desconectar(codigo As String)
    <OperationContract()> Function EnviarDataHora(codigo As String, dados As Comunicacao8x.sDadosDataHora) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function EnviarListaFuncionarios(codigo As String, listaEnvio() As Comunicacao8x.sDadosUsuario, ByRef listaErro As List(Of String)) As Comunicacao8x.ResultadoComunicacao
    ''' <summary>
    ''' The value the service leaves in a ByRef parameter, such as status here, is sent back and
    ''' seen by the caller once the call returns.
    ''' </summary>
    <OperationContract()> Function ReceberStatus(codigo As String, consulta As Comunicacao8x.TipoStatus, ByRef status As String) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function ReceberRegistros(codigo As String, QuantReceber As Integer, valor As Integer, tipo As Comunicacao8x.TipoRecebimento, SomenteRegistrosPonto As Boolean, ByRef Registros As String, ByRef Fim As Boolean) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function EnviarEmpregador(codigo As String, ByRef dados As Comunicacao8x.sDadosEmpregador) As Comunicacao8x.ResultadoComunicacao
    ''' <summary>
    ''' The Optional default helps only Visual Basic callers of this interface; a value is always
    ''' sent on the wire.
    ''' </summary>
    <OperationContract()> Function ReceberListaDigitais(codigo As String, ByRef lista() As String, Optional quantidadeDePacotesPorVez As Integer = 0) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function EnviaDigitais(codigo As String, lista() As String) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function RecebeDigitais(codigo As String, lista() As String) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function ApagarDigitais(codigo As String, ArrayDigitais() As String) As Comunicacao8x.ResultadoComunicacao
    ''' <summary>
    ''' ExcluirUsuario, EnviaConfiguracoes, RecebeConfiguracoes and ReceberDataHora take no
    ''' equipment code, unlike the operations around them.
    ''' </summary>
    <OperationContract()> Function ExcluirUsuario(usuario As Comunicacao8x.DadosUsuarioHexa) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function EnviaConfiguracoes(ByRef dados As Comunicacao8x.sDadosConfigs) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Function RecebeConfiguracoes(ByRef dados As Comunicacao8x.sDadosConfigs) As Comunicacao8x.ResultadoComunicacao
    <OperationContract()> Sub CancelarComunicacao(codigo As String)
    <OperationContract()> Function ReceberDataHora(ByRef dados As Comunicacao8x.sDadosDataHora) As Comunicacao8x.ResultadoComunicacao

End Interface

''' <summary>
''' What the service sends back to its client; no call waits for an answer.
''' </summary>
Public Interface IComunicacaoCallback

    ''' <summary>
    ''' Every callback is a one-way Sub, so the service's send does not wait for the client's
    ''' handler and gets no result or fault back. ClienteWcfOnline takes them concurrently on any
    ''' thread and raises events only for Mensagem, FuncionarioNaoEncontrado and Sincronizou.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub AcessoOnline(dadosAcesso As DadosAcessoOnline)
    <OperationContract(IsOneWay:=True)> Sub Progresso(mensagem As String, atual As Integer, total As Integer)
    <OperationContract(IsOneWay:=True)> Sub LinhaDadosRetorno(celulas As DadosCelula())
    <OperationContract(IsOneWay:=True)> Sub FimComunicacao(resposta As RespostaComunicacao)
    <OperationContract(IsOneWay:=True)> Sub Mensagem(mensagem As String)
    <OperationContract(IsOneWay:=True)> Sub FuncionarioNaoEncontrado(matricula As String)
    <OperationContract(IsOneWay:=True)> Sub Sincronizou()

End Interface

''' <summary>
''' Data members take their property names on the wire. Renaming a property therefore leaves clients
''' built against the old name with that member at its default.
''' </summary>
<DataContract()>
Public Class DadosAcessoOnline
    <DataMember()> Public Property NIdentificador As String
    <DataMember()> Public Property PIS As String
    <DataMember()> Public Property Data As Date
    <DataMember()> Public Property Hora As String
    <DataMember()> Public Property Mensagem As String
    <DataMember()> Public Property Negado As Boolean
    <DataMember()> Public Property EquipamentoId As Integer
End Class

<DataContract()>
Public Class RespostaComunicacao
    <DataMember()> Public Property Erro As Boolean
    <DataMember()> Public Property Mensagem As String
End Class

''' <summary>
''' One cell of a returned row: String, Date, Boolean, a number, Byte() or DBNull.
''' </summary>
<DataContract(), KnownType(GetType(DBNull))>
Public Class DadosCelula
    <DataMember()> Public Property NomeColuna As String
    ''' <summary>
    ''' DataContractSerializer already knows String, Date, Boolean, numbers and Byte() for an Object
    ''' member, but not DBNull. Without the KnownType on this class, a null database cell could not
    ''' be serialized.
    ''' </summary>
    <DataMember()> Public Property ValorColuna As Object
End Class
