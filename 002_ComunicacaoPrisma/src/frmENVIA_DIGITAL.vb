' Sends or deletes one employee's fingerprints on a time-clock device, using a Comunicacao8x
' object or an online service, while the form shows progress. Load reads the saved device settings
' into fields and creates objPRISMA. Shown then starts EnviarExcluirDigital on a worker thread and
' ends the application when it finishes. ExecutaComunicacao runs each task on another thread
' between Conectar and Desconectar. Device events come from outside the UI thread and are passed
' to the labels through Invoke.
Imports Galnelia.Com8x
Imports System.Threading

Public Class frmENVIA_DIGITAL

#Region "VARIÁVEIS"

    ''' <summary>
    ''' thrCOMUNICACAO is the outer worker started in Shown; FormClosing and the cancel button check
    ''' it while it is alive. _pessoaNIdentificador holds the employee identifier that is sent to
    ''' the device.
    ''' </summary>
    Private thrCOMUNICACAO As Thread, _pessoaNIdentificador As String
    ''' <summary>
    ''' Declared WithEvents so that its Mensagem and Sincronizou events reach the Handles methods at
    ''' the end of the class.
    ''' </summary>
    Private WithEvents objPRISMA As Comunicacao8x
    Private porta As UInt16
    Private desativarIcmp As Boolean
    Private usuario As String
    Private senhaUsuario As String
    ''' <summary>
    ''' Keeps its default value unless the saved mode is Servidor, and only then is it copied to
    ''' objPRISMA.
    ''' </summary>
    Private m_modoTcp As Comunicacao8x.ModoTcp
    Private m_ipServidor As String
    Private Delegate Sub EXIBE_STATUS_COMUNICACAO()

#End Region

#Region "PROPRIEDADES"

    ''' <summary>
    ''' Chooses the operation: True deletes the employee's fingerprints from the device, False sends
    ''' them.
    ''' </summary>
    Public Property Excluir As Boolean

#End Region

#Region "EVENTOS"

    Private Sub objPRISMA_Mensagem(mensagem As String) Handles objPRISMA.Mensagem

        'THREAD DO EVENTO
        Me.Invoke(New EXIBE_STATUS_COMUNICACAO(Sub() Me.lblINFO.Text = mensagem))

    End Sub

#End Region

#Region "FORMULÁRIO"

    Private Sub frmENVIA_DIGITAL_FormClosing(sender As Object, _
                                            e As System.Windows.Forms.FormClosingEventArgs) _
                                            Handles Me.FormClosing

        'CONTROLE PARA NÃO FECHAR SE AINDA ESTÁ SENDO FEITO O ENVIO DAS DIGITAIS
        If (Not thrCOMUNICACAO Is Nothing) AndAlso (thrCOMUNICACAO.IsAlive) Then

            ' Closing is blocked only while the worker is running; once Shown's loop ends, End
            ' closes the application.
            e.Cancel = True

        End If


    End Sub

    ''' <summary>
    ''' Sets the title from the device model, then reads the port, ICMP flag, credentials and TCP
    ''' mode that ExecutaComunicacao later copies to objPRISMA.
    ''' </summary>
    Private Sub frmENVIA_DIGITAL_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        'IDENTIFICA O MODELO
        If (ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Primme) Then

            Me.lblTITULO.Text = "Primme |"

        ElseIf (ModeloEquipamento = Comunicacao8x.ModeloEquipamento.SuperFacil) Then

            Me.lblTITULO.Text = "Super Fácil |"

        ElseIf (ModeloEquipamento = Comunicacao8x.ModeloEquipamento.PrimmeSuperFacil) Then

            Me.lblTITULO.Text = "Primme Super Fácil |"

        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa Then

            Me.lblTITULO.Text = "Hexa |"

        End If

        'SE TIVER UM NOME PERSONALIZADO, UTILIZA ELE.
        If NomePersonalizado <> String.Empty Then

            Me.lblTITULO.Text = NomePersonalizado & " |"
            Me.Text = NomePersonalizado

        End If

        'ARRUMA O TAMANHO DO TITULO E STATUS
        If Me.lblTITULO.Text.Length >= 23 Then

            ' A custom name of 21 characters plus " |" gives 23, so the status label is hidden and
            ' the last two characters, " |", are removed.
            Me.lblSTATUS.Visible = False

            If Me.lblTITULO.Text.EndsWith("|") Then

                Me.lblTITULO.Text = Me.lblTITULO.Text.Substring(0, Me.lblTITULO.Text.Length - 2)

            End If

        End If

        ' Places the status label right after the title, using the width the title has after any
        ' trimming.
        Me.lblSTATUS.Location = New Point(Me.lblTITULO.Location.X + Me.lblTITULO.Width,
                                          Me.lblSTATUS.Location.Y)

        'VERIFICA ARQUIVO DE CONFIGURAÇÕES
        If Not IO.File.Exists(RetornaNomeArquivoConfigs()) Then

            Mensagem("Arquivo de configurações não encontrado. Antes de comunicar, é necessário configurar o equipamento.", MsgBoxStyle.Critical)
            End

        End If

        'DEFINE QUAL TEXTO MOSTRAR
        If Configs.TipoComu = Comunicacao8x.TipoComunicacao.TCP Then

            Me.lblINFO.Text = "Sincronizando..."

        End If

        'RESGATA PORTA E ICMP SALVO
        UInt16.TryParse(RetornaValorConfig("PortaTCP"), porta)
        ' Only the exact text "True" turns ICMP off; any other value leaves it on. If the port
        ' text cannot be parsed, porta is 0.
        desativarIcmp = RetornaValorConfig("DesativarICMP").Equals("True")

        'Resgata o usuario e senha salvos
        usuario = RetornaValorConfig("Usuario")
        senhaUsuario = RetornaValorConfig("SenhaUsuario")

        'Resgata o modo de comunicação TCP
        Dim modoTcp As Comunicacao8x.ModoTcp = CByte(Val(RetornaValorConfig("ModoTcp")))
        If (modoTcp = Comunicacao8x.ModoTcp.Servidor) Then
            m_modoTcp = modoTcp
            m_ipServidor = RetornaValorConfig("IpServidor")
        End If

        ' The object must exist before Shown starts the worker, because every later step uses it.
        objPRISMA = CriaObjetoPrisma()

    End Sub

    Private Sub btnCANCELAR_COMU_Click(sender As System.Object, e As System.EventArgs) Handles btnCANCELAR_COMU.Click

        If (Not thrCOMUNICACAO Is Nothing) AndAlso
           (thrCOMUNICACAO.IsAlive) Then

            ' Only the outer worker is aborted; the message below is shown on the UI thread
            ' whether or not a worker was running.
            thrCOMUNICACAO.Abort()

        End If

        Mensagem("Processo cancelado",
                 MsgBoxStyle.Exclamation)

    End Sub

    Private Sub frmENVIA_DIGITAL_Shown(sender As Object, _
                                       e As System.EventArgs) _
                                       Handles Me.Shown

        ' The operation runs off the UI thread, and this loop keeps pumping messages so the
        ' labels, Invoke calls and the cancel button keep working.
        thrCOMUNICACAO = New Thread(AddressOf EnviarExcluirDigital)
        thrCOMUNICACAO.Start()

        'VERIFICA SE PASSOU PELO MÉTODO
        While thrCOMUNICACAO.IsAlive

            Application.DoEvents()
            Thread.Sleep(50)

        End While

        ' Ends the whole application after one operation, so the form is never reused.
        thrCOMUNICACAO = Nothing
        End

    End Sub

#End Region

#Region "MÉTODOS"

    Private Sub CarregaFuncionario()

        Dim bd As New BancoDeDados
        Dim tabela As DataTable

        tabela = bd.RetornaTabela("select n_identificador from funcionarios where id = " & FuncionarioIDBio.ToString)

        ' Reads the first row, so the query must return at least one row. A null identifier leaves
        ' the field as it was.
        If Not IsDBNull(tabela.Rows.Item(0).Item(0)) Then

            _pessoaNIdentificador = tabela.Rows.Item(0).Item(0).ToString

        End If

        tabela.Dispose()

    End Sub

    ''' <summary>
    ''' Starts a second thread for connect, task and disconnect, and waits for it here, so the
    ''' caller gets control back only when the device work is done.
    ''' </summary>
    Private Sub ExecutaComunicacao(tarefa As ThreadStart)

        Application.DoEvents()

        Dim thr As New Thread(Sub()

                                  Try

                                      objPRISMA.IPRemoto = Configs.IP
                                      objPRISMA.PortaRemota = porta
                                      objPRISMA.DesativarICMP = desativarIcmp
                                      objPRISMA.Usuario = usuario
                                      objPRISMA.SenhaUsuario = senhaUsuario
                                      objPRISMA.Modelo = ModeloEquipamento

                                      ' The server mode and server IP are set only in Servidor
                                      ' mode; otherwise objPRISMA keeps its own settings.
                                      If (Me.m_modoTcp = Comunicacao8x.ModoTcp.Servidor) Then
                                          objPRISMA.ModoComunicacaoTcp = Me.m_modoTcp
                                          objPRISMA.IpServidor = Me.m_ipServidor
                                      End If

                                      Dim resultado As Comunicacao8x.ResultadoConectar

                                      Dim erroServidor As Boolean = False
                                      resultado = Conectar(objPRISMA, erroServidor)
                                      ' When Conectar sets erroServidor, the task is skipped,
                                      ' but Desconectar in Finally still runs.
                                      If (erroServidor) Then Return

                                      ' A nonzero connect result counts as failure; its message is
                                      ' shown and the task is skipped.
                                      If resultado Then
                                          Mensagem(RetornaMensagemResultadoConectar(resultado), MsgBoxStyle.Critical)
                                          Return
                                      End If

                                      tarefa()

                                  Finally

                                      ' Runs on every way out of the Try, including the early
                                      ' returns and any exception thrown by the task.
                                      Desconectar(objPRISMA)

                                  End Try

                              End Sub)

        thr.Start()

        ' Waits for the thread in 50 ms steps and pumps messages between checks.
        While thr.IsAlive

            Thread.Sleep(50)
            Application.DoEvents()

        End While

    End Sub

    ''' <summary>
    ''' Reports whether the funcionarios_digitais table has any row for the current employee.
    ''' </summary>
    Private Function TemDigitais() As Boolean
        Dim bd As New BancoDeDados

        Return bd.RetornaConexao().TemRegistros("select id from funcionarios_digitais where funcionario_id = " & FuncionarioIDBio.ToString, 0)

    End Function

    ''' <summary>
    ''' Runs on the worker thread. It stops when no employee is selected, then builds a one-item
    ''' list with the identifier and sends it or deletes it through the online service or the
    ''' device.
    ''' </summary>
    Private Sub EnviarExcluirDigital()

        Dim lista As New List(Of String)
        Dim houveEnvio As Boolean = False

        'CARREGA FUNCIONARIO
        If FuncionarioIDBio = 0 Then Return

        CarregaFuncionario()

        ' Deleting runs even with no stored fingerprints, but sending needs at least one.
        If Not Excluir And Not TemDigitais() Then

            Mensagem("Não há digitais cadastradas para este funcionário",
                     MsgBoxStyle.Information)

            Exit Sub

        End If

        ' The list always holds exactly one identifier, which may be Nothing if the database value
        ' was null.
        lista.Add(_pessoaNIdentificador)

        ExecutaComunicacao(Sub()

                               Dim result As Comunicacao8x.ResultadoComunicacao
                               Dim erroServidor As Boolean = False

                               If Me.Excluir Then
                                   If (ComunicarPeloServicoOnline) Then
                                       result = ExecutarNoServidor(Function() ServicoOnline.ApagarDigitais(Configs.Numero, lista.ToArray()), erroServidor)
                                   Else
                                       result = objPRISMA.ApagarDigitais(lista.ToArray)
                                   End If
                               Else
                                   If (ComunicarPeloServicoOnline) Then
                                       result = ExecutarNoServidor(Function() ServicoOnline.EnviaDigitais(Configs.Numero, lista.ToArray()), erroServidor)
                                   Else
                                       result = objPRISMA.EnviaDigitais(lista.ToArray)
                                   End If
                               End If

                               ' A server error skips the result messages below.
                               If erroServidor Then Return


                               If result = Comunicacao8x.ResultadoComunicacao.OK Then

                                   houveEnvio = True

                                   Mensagem("Digitais " & If(Not Me.Excluir, "atualizadas", "excluídas") & " com êxito",
                                            MsgBoxStyle.Information)

                               ElseIf result = Comunicacao8x.ResultadoComunicacao.OperacaoNaoSuportada Then

                                   ' OperacaoNaoSuportada is treated as a partial success: a
                                   ' warning is shown instead of an error.
                                   Mensagem("Alguns funcionários não possuem Nº Identificador preenchido, portanto, não foram enviados ao equipamento",
                                            MsgBoxStyle.Exclamation)
                                   houveEnvio = True

                               Else

                                   Mensagem(RetornaMensagemResultadoComunicacao(result),
                                            MsgBoxStyle.Critical)

                               End If

                           End Sub)

    End Sub

    ''' <summary>
    ''' Returns the first nine characters of the last non-empty line of an AFD text as an integer,
    ''' or 0 when every line is empty.
    ''' </summary>
    Private Function RetornaUltimoNSR(afd As String) As Integer

        Dim NSR As Integer = 0
        ' Line feeds are removed and the text is split on carriage returns, so both CRLF and CR
        ' line endings work.
        Dim arrayLinhas() As String = afd.Replace(Chr(10), String.Empty).Split(Chr(13))

        For i As Integer = arrayLinhas.Length - 1 To 0 Step -1

            If Not String.IsNullOrEmpty(arrayLinhas(i)) Then

                ' CInt throws if the line is shorter than nine characters or does not start with
                ' digits.
                NSR = CInt(arrayLinhas(i).Substring(0, 9))
                Exit For

            End If

        Next

        Return NSR

    End Function

#End Region

    ''' <summary>
    ''' Raised when the device has synchronized; the label changes from "Sincronizando..." to the
    ''' sending text.
    ''' </summary>
    Private Sub objPRISMA_Sincronizou() Handles objPRISMA.Sincronizou
        Me.Invoke(New EXIBE_STATUS_COMUNICACAO(Sub() Me.lblINFO.Text = "Enviando dados..."))
    End Sub

End Class
