' Stand-in for the maker's business library Ponto4DLL, over the same database (psec.dat in CaminhoAplicacao, an
' SQLite file here): the access check decides from the employees (funcionarios), and imported punches go to a
' table of its own, ponto4_batidas; a punch whose employee is not found is rejected.
Imports Galnelia.DBA

Namespace Ponto4DLL

    Public Enum TipoCampoImportacao
        Numero_Cracha
        Pis
    End Enum

    Friend Module Banco

        Public Caminho As String = ""

        Function Conexao() As IDBConnection
            Return New clsACCESS("Data Source=" & Caminho & "psec.dat")
        End Function

        ''' <summary>
        ''' The employee whose badge (or PIS) is numero, leading zeros aside; Nothing when there is none.
        ''' </summary>
        Function Funcionario(funcionarios As DataTable, campo As TipoCampoImportacao, numero As String) As DataRow
            Dim coluna As String = If(campo = TipoCampoImportacao.Pis, "pis", "n_identificador")
            For Each dr As DataRow In funcionarios.Rows
                If Galnelia.Com8x.TiraZerosEsquerda(dr(coluna).ToString) = Galnelia.Com8x.TiraZerosEsquerda(numero) Then Return dr
            Next
            Return Nothing
        End Function

    End Module

    Public Class clsP4_PRINCIPAL

        Public Property CaminhoAplicacao As String
            Get
                Return Caminho
            End Get
            Set(value As String)
                Caminho = value
            End Set
        End Property

        Public Function Inicializar(servico As Boolean) As Boolean
            Conexao.RetornaTabela("select count(*) from funcionarios", 0).Dispose()
            Return True
        End Function

        ''' <summary>
        ''' "" when the database answers again, else what went wrong.
        ''' </summary>
        Public Function ReconectarBancoDeDados() As String
            Try
                Inicializar(True)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' True when the badge belongs to a visible employee. mensagem is the display's two lines of 16 characters.
        ''' </summary>
        Public Function ConsultaAcessoFuncionario(matricula As String, saida As Boolean, master As Boolean, equipamentoId As Integer, funcao As Byte, teclado As Boolean, ByRef mensagem As String, dataHora As Date) As Boolean
            Dim f As DataRow
            Try
                Using dt As DataTable = Conexao.RetornaTabela("select * from funcionarios", 0)
                    f = Funcionario(dt, TipoCampoImportacao.Numero_Cracha, matricula)
                End Using
            Catch ex As Exception
                mensagem = " Falha processo    do servidor  "
                Return False
            End Try

            If f Is Nothing Then
                mensagem = Display("Acesso negado", "Nao cadastrado")
                Return False
            ElseIf CBool(f("invisivel")) Then
                mensagem = Display("Acesso negado", "Inativo")
                Return False
            End If
            mensagem = Display(f("nome").ToString, If(saida, "Saida liberada", "Entrada liberada"))
            Return True
        End Function

        Private Function Display(linha1 As String, linha2 As String) As String
            Return Left(linha1, 16).PadRight(16) & Left(linha2, 16).PadRight(16)
        End Function

    End Class

    Public Class clsREGS_OFFLINE

        Private Structure sRegistro
            Dim Data As Date
            Dim Hora As String
            Dim Cracha As String
            Dim EquipamentoId As Integer
            Dim Saida As Boolean
            Dim Funcao As String
            Dim Nsr As String
            Dim Campo As TipoCampoImportacao
        End Structure

        Private registros As New List(Of sRegistro)
        Private rejeitados As New List(Of String)

        Public Sub IncluirRegistro(data As Date, hora As String, cracha As String, equipamentoId As Integer, saida As Boolean, funcao As String, nsr As String, campo As TipoCampoImportacao, complemento As Integer, dado1 As Object, dado2 As Object, dado3 As Object)
            registros.Add(New sRegistro With {.Data = data, .Hora = hora, .Cracha = cracha, .EquipamentoId = equipamentoId, .Saida = saida, .Funcao = funcao, .Nsr = nsr, .Campo = campo})
        End Sub

        ''' <summary>
        ''' Imports the punches kept so far; those of no employee become rejected ("nsr;ddMMyy;badge;HH:mm;equipment").
        ''' </summary>
        Public Sub ImportaBatidas(automatico As Boolean)
            Dim bd As IDBConnection = Conexao()
            bd.RetornaTabela("create table if not exists ponto4_batidas (id integer primary key, funcionario_id integer, data varchar(10), hora varchar(5), equipamento_id integer, saida integer, funcao varchar(3), nsr varchar(9))", 0)
            Using funcionarios As DataTable = bd.RetornaTabela("select * from funcionarios", 0)
                For Each r As sRegistro In registros
                    Dim f As DataRow = Funcionario(funcionarios, r.Campo, r.Cracha)
                    If f Is Nothing Then
                        rejeitados.Add(r.Nsr & ";" & r.Data.ToString("ddMMyy") & ";" & r.Cracha & ";" & r.Hora & ";" & r.EquipamentoId.ToString)
                        Continue For
                    End If
                    bd.Inicia_Insert("ponto4_batidas")
                    bd.Insere_Campo("funcionario_id", f("id"), TiposCampos.Inteiro)
                    bd.Insere_Campo("data", r.Data.ToString("yyyy-MM-dd"), TiposCampos.TextoComTam)
                    bd.Insere_Campo("hora", r.Hora, TiposCampos.TextoComTam)
                    bd.Insere_Campo("equipamento_id", r.EquipamentoId, TiposCampos.Inteiro)
                    bd.Insere_Campo("saida", r.Saida, TiposCampos.Logico)
                    bd.Insere_Campo("funcao", r.Funcao, TiposCampos.TextoComTam)
                    bd.Insere_Campo("nsr", r.Nsr, TiposCampos.TextoComTam)
                    bd.Atualiza()
                Next
            End Using
            registros.Clear()
        End Sub

        Public ReadOnly Property TotalRejeitados As Integer
            Get
                Return rejeitados.Count
            End Get
        End Property

        Public Function Rejeitado(indice As Integer) As String
            Return rejeitados(indice)
        End Function

    End Class

    ''' <summary>
    ''' What a model (equipamentos.tipo), firmware version and kind of link can do on-line: the models the service
    ''' keeps on-line report their events; a GPRS link (tipo_com 4) keeps itself synchronised.
    ''' </summary>
    Public Class clsEQUIPAMENTO

        Private modelo As Integer
        Private versao As Integer
        Private comunicacao As Integer

        Public Sub InformaModelo(modelo As Integer)
            Me.modelo = modelo
        End Sub

        Public Sub InformaVersao(versao As Integer)
            Me.versao = versao
        End Sub

        Public Sub InformaComunicacao(comunicacao As Integer)
            Me.comunicacao = comunicacao
        End Sub

        Public ReadOnly Property ReportarEventosOnline As Boolean
            Get
                Return New Integer() {3, 10, 15, 18, 19, 25, 26}.Contains(modelo) OrElse (modelo = 1 AndAlso versao = 7)
            End Get
        End Property

        Public ReadOnly Property ManterSincronizado As Boolean
            Get
                Return comunicacao = 4
            End Get
        End Property

    End Class

End Namespace
