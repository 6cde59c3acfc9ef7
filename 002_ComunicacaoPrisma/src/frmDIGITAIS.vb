' Moves fingerprint records between the local database, shown in dgvLOCAIS, and a device, whose
' list is shown in dgvEQUIP; it can list, send, receive and delete on the device, and delete
' locally. Load reads the connection settings into fields and creates objPRISMA, and it must run
' before any other method uses them. Each device operation is a task handed to ExecutaComunicacao,
' which applies those fields, connects on a worker thread, runs the task only after a successful
' connection and disconnects in Finally. Inside each task, ComunicarPeloServicoOnline selects
' either a ServicoOnline call wrapped in ExecutarNoServidor or a direct objPRISMA call.
' HabilitarBotoes switches the buttons and pnlCOMUNICANDO, and while that panel is visible the
' form refuses to close.
Imports Galnelia.Com8x
Imports System.Threading

Public Class frmDIGITAIS

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whatever instance Load assigns
    ''' from CriaObjetoPrisma.
    ''' </summary>
    Private WithEvents objPRISMA As Comunicacao8x

    Private Sub objPRISMA_FuncionarioNaoEncontrado(ByVal matricula As String) Handles objPRISMA.FuncionarioNaoEncontrado

        ' TiraZerosEsquerda trims the identifier before it is shown. In online mode, Load also
        ' attaches this handler to ClienteOnline.
        Mensagem("Funcionário '" & TiraZerosEsquerda(matricula) & "' não encontrado no banco de dados", MsgBoxStyle.Critical)

    End Sub

    Private Sub objPRISMA_Mensagem(ByVal mensagem As String) Handles objPRISMA.Mensagem

        ' The event can be raised on the worker thread of ExecutaComunicacao, so the label is set
        ' through Invoke. This does not stall, because the UI thread keeps pumping messages in the
        ' wait loop there.
        Invoke(Sub() lblINFO.Text = mensagem)

    End Sub

    Private Sub frmDIGITAIS_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' The panel is visible from HabilitarBotoes(False) to HabilitarBotoes(True), so the form
        ' cannot close while a device task or a local deletion is running.
        If pnlCOMUNICANDO.Visible Then
            e.Cancel = True
        End If

    End Sub

    Private Sub frmDIGITAIS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A model not matched here keeps the title text set in the designer.
        If ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Primme Then
            lblTITULO.Text = "Primme |"
        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.SuperFacil Then
            lblTITULO.Text = "Super Fácil |"
        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.PrimmeSuperFacil Then
            lblTITULO.Text = "Primme Super Fácil |"
        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa Then
            lblTITULO.Text = "Hexa |"
        End If

        ' A custom name replaces the model title and also the window caption.
        If NomePersonalizado <> String.Empty Then
            lblTITULO.Text = NomePersonalizado & " |"
            Text = NomePersonalizado
        End If

        ' lblTITULO.Width is read after the title text is set, so lblSTATUS lands just to the
        ' right of the final title.
        lblSTATUS.Location = New Point(lblTITULO.Location.X + lblTITULO.Width, lblSTATUS.Location.Y)

        If Not IO.File.Exists(RetornaNomeArquivoConfigs()) Then
            ' End stops the whole application, not just this form, so nothing below runs without a
            ' configuration file.
            Mensagem("Arquivo de configurações não encontrado. Antes de comunicar, é necessário configurar o equipamento.", MsgBoxStyle.Critical)
            End
        End If

        ' On a missing or invalid value, TryParse leaves porta at 0.
        UInt16.TryParse(RetornaValorConfig("PortaTCP"), porta)
        ' The comparison is case-sensitive, so only the exact text "True" turns ICMP off. For
        ' example, "true" leaves it on.
        desativarIcmp = RetornaValorConfig("DesativarICMP").Equals("True")
        usuario = RetornaValorConfig("Usuario")
        senhaUsuario = RetornaValorConfig("SenhaUsuario")

        Dim modo As Comunicacao8x.ModoTcp
        ' With no ModoTcp key, modo keeps its default value, as it does for a value that is not a
        ' number.
        If Not String.IsNullOrEmpty(RetornaValorConfig("ModoTcp")) Then
            ' Val reads a leading number, so "1x" gives 1. CByte throws for any result outside 0
            ' to 255.
            modo = CByte(Val(RetornaValorConfig("ModoTcp")))
        End If

        ' Only the AguardandoConexao mode is kept. For any other mode, m_modoTcp stays at its
        ' default and ExecutaComunicacao leaves the object's TCP mode and server IP untouched.
        If modo = Comunicacao8x.ModoTcp.AguardandoConexao Then
            m_modoTcp = modo
            m_ipServidor = RetornaValorConfig("IpServidor")
        End If

        ' Centred once here, unlike pnlCOMUNICANDO, which is recentred on every resize.
        CentralizaObjeto(pnlDEPARTAMENTOS, Me)

        ' This must come before AtualizaGridSistema, which reads objPRISMA.TipoDeBiometria.
        objPRISMA = CriaObjetoPrisma()

        AtualizaGridSistema()

        CarregarDepartamentos()

        If ComunicarPeloServicoOnline Then
            ' The online client's events go to the same handlers, so messages look the same on
            ' both paths.
            AddHandler ClienteOnline.Mensagem, AddressOf objPRISMA_Mensagem
            AddHandler ClienteOnline.FuncionarioNaoEncontrado, AddressOf objPRISMA_FuncionarioNaoEncontrado
        End If

    End Sub

    ''' <summary>
    ''' True only during the btnAPAGAR_LOCAL loop. It routes the cancel button to the local flag
    ''' instead of to device cancellation. HabilitarBotoes resets it on every call.
    ''' </summary>
    Private apagandoLocal As Boolean
    ''' <summary>
    ''' Polled after each local deletion. It is cleared before the loop starts.
    ''' </summary>
    Private cancelou As Boolean

    Private Sub frmDIGITAIS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        CentralizaObjeto(pnlCOMUNICANDO, Me)

    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click

        If apagandoLocal Then
            cancelou = True
        Else
            If ComunicarPeloServicoOnline Then
                ' The lambda returns Cancelado only to give ExecutarNoServidor a result. That
                ' result is discarded here.
                ExecutarNoServidor(Function()
                                       ServicoOnline.CancelarComunicacao(Configs.Numero)
                                       Return Comunicacao8x.ResultadoComunicacao.Cancelado
                                   End Function, False)
            Else
                objPRISMA.CancelarComunicacao()
            End If
        End If

        ' One click per run. HabilitarBotoes(False) enables the button again at the next start.
        btnCANCELAR_COMU.Enabled = False

    End Sub

    Private Sub btnLISTAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLISTAR.Click

        ' lista is captured by the lambda, so whatever ReceberListaDigitais leaves in it is what
        ' PreencheTabelaEquipamento receives.
        Dim lista() As String

        ExecutaComunicacao(Sub()

                               ' Worked out on the worker thread for each run, from the current
                               ' configuration.
                               Dim tamanhoPacote = ObterTamanhoDoPacote()

                               Dim retorno As Comunicacao8x.ResultadoComunicacao

                               Dim erroServidor As Boolean

                               If ComunicarPeloServicoOnline Then
                                   retorno = ExecutarNoServidor(Function() ServicoOnline.ReceberListaDigitais(Configs.Numero, lista, tamanhoPacote), erroServidor)
                               Else
                                   retorno = objPRISMA.ReceberListaDigitais(lista, tamanhoPacote)
                               End If

                               ' erroServidor is set only on the online path. When it is True, the
                               ' result is ignored and no message is shown.
                               If Not erroServidor Then

                                   If retorno <> Comunicacao8x.ResultadoComunicacao.Sucesso Then

                                       Mensagem(RetornaMensagemResultadoComunicacao(retorno), MsgBoxStyle.Critical)

                                   Else

                                       ' The grid is filled on the UI thread, because this lambda
                                       ' runs on the worker thread.
                                       Invoke(Sub() PreencheTabelaEquipamento(lista))

                                   End If

                               End If

                           End Sub)

    End Sub

    ''' <summary>
    ''' Picks the packet size for listing. A successful WiFi configuration gives 1. Otherwise TCP,
    ''' or a SuperFacil or PrimmeSuperFacil model, gives 5, and anything else gives 50. For example,
    ''' Hexa over TCP gives 5, and Hexa over another link type gives 50. The refreshes after sending
    ''' or deleting pass 0 instead.
    ''' </summary>
    Private Function ObterTamanhoDoPacote() As Integer

        Dim configsEquip As New ConfiguracoesEquipamento

        ' With AndAlso, if the configuration fails to load, the WiFi flag is never read and the
        ' other rules decide.
        If CarregarConfiguracoesEquipamento(configsEquip) AndAlso configsEquip.ComunicandoViaWiFi Then

            Return 1

        Else

            If Configs.TipoComu = Comunicacao8x.TipoComunicacao.TCP OrElse
               ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.SuperFacil OrElse
               ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.PrimmeSuperFacil Then

                Return 5

            Else

                Return 50

            End If

        End If

    End Function

    ''' <summary>
    ''' Runs on the UI thread and runs one query per identifier. Each found identifier gets its
    ''' employee's name, and any other identifier gets an empty name. A repeated identifier gives
    ''' repeated rows.
    ''' </summary>
    Private Sub PreencheTabelaEquipamento(lista() As String)
        Dim dTable As New DataTable
        Dim banco As New BancoDeDados
        dTable.Columns.Add("n_identificador", GetType(String))
        dTable.Columns.Add("nome", GetType(String))

        Dim nome As String
        For Each item In lista
            ' Single quotes are doubled so the identifier stays inside the SQL string literal.
            Using dtTemp As DataTable = banco.RetornaTabela("select nome from funcionarios where n_identificador = '" & Replace(item, "'", "''") & "'")
                If dtTemp.Rows.Count > 0 Then
                    nome = dtTemp.Rows(0).Item("nome").ToString
                Else
                    nome = ""
                End If
            End Using

            dTable.Rows.Add(item, nome)
            ' Keeps the form responsive while a long list is looked up one query at a time.
            Application.DoEvents()
        Next

        ' The sort is by text, so "100" comes before "20". The grid shows rows through this
        ' default view.
        dTable.DefaultView.Sort = "n_identificador asc"

        dgvEQUIP.DataSource = dTable
        dgvEQUIP.Columns.Item("n_identificador").HeaderText = "Nº Identificador"
        dgvEQUIP.Columns.Item("n_identificador").Width = 120
        dgvEQUIP.Columns.Item("nome").HeaderText = "Nome"
        dgvEQUIP.Columns.Item("nome").Width = 260

        ' The count comes from the table rows, so sorting does not affect it.
        lblT_EQUIP.Text = dTable.Rows.Count.ToString

    End Sub

    Private Sub btnENVIAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnENVIAR.Click

        Dim matricula As New List(Of String)
        Dim sucesso As Boolean
        Dim digitais() As String

        ' Hides the filter panel in case it was left open.
        pnlDEPARTAMENTOS.Visible = False

        If dgvLOCAIS.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        For Each row As DataGridViewRow In dgvLOCAIS.SelectedRows
            ' SelectedRows follows the order in which rows were selected, not the order of the
            ' grid.
            matricula.Add(row.Cells("n_identificador").Value.ToString)
        Next

        ExecutaComunicacao(Sub()

                               Dim retorno As Comunicacao8x.ResultadoComunicacao
                               Dim erroServidor As Boolean

                               If ComunicarPeloServicoOnline Then
                                   retorno = ExecutarNoServidor(Function() ServicoOnline.EnviaDigitais(Configs.Numero, matricula.ToArray()), erroServidor)
                               Else
                                   retorno = objPRISMA.EnviaDigitais(matricula.ToArray())
                               End If

                               If Not erroServidor Then

                                   If retorno = Comunicacao8x.ResultadoComunicacao.Sucesso Then

                                       sucesso = True

                                   ElseIf retorno = Comunicacao8x.ResultadoComunicacao.FuncionarioSemIdentificador Then

                                       Mensagem("Alguns funcionários não possuem Nº Identificador preenchido, portanto, não foram enviados ao equipamento", MsgBoxStyle.Exclamation)
                                       sucesso = True

                                   Else

                                       Mensagem(RetornaMensagemResultadoComunicacao(retorno), MsgBoxStyle.Critical)

                                   End If

                                   ' After a send, the device list is read again with packet size
                                   ' 0 so dgvEQUIP shows the new state.
                                   If sucesso Then

                                       If ComunicarPeloServicoOnline Then
                                           retorno = ExecutarNoServidor(Function() ServicoOnline.ReceberListaDigitais(Configs.Numero, digitais, 0), erroServidor)
                                       Else
                                           retorno = objPRISMA.ReceberListaDigitais(digitais, 0)
                                       End If

                                       If Not erroServidor Then

                                           If retorno <> Comunicacao8x.ResultadoComunicacao.Sucesso Then

                                               Mensagem(RetornaMensagemResultadoComunicacao(retorno), MsgBoxStyle.Critical)

                                           Else

                                               ' The grid is filled on the UI thread, as in the
                                               ' listing task.
                                               Invoke(Sub() PreencheTabelaEquipamento(digitais))

                                           End If

                                       End If

                                   End If

                               End If

                           End Sub)

    End Sub

    Private Sub btnRECEBER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRECEBER.Click

        Dim matricula As New List(Of String)

        If dgvEQUIP.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        For Each row As DataGridViewRow In dgvEQUIP.SelectedRows
            matricula.Add(row.Cells("n_identificador").Value.ToString)
        Next

        ExecutaComunicacao(Sub()

                               Dim retorno As Comunicacao8x.ResultadoComunicacao
                               Dim erroServidor As Boolean

                               If ComunicarPeloServicoOnline Then
                                   retorno = ExecutarNoServidor(Function() ServicoOnline.RecebeDigitais(Configs.Numero, matricula.ToArray()), erroServidor)
                               Else
                                   retorno = objPRISMA.RecebeDigitais(matricula.ToArray())
                               End If

                               ' A failure is reported only when the server call itself did not
                               ' fail. A success shows nothing.
                               If Not erroServidor AndAlso retorno <> Comunicacao8x.ResultadoComunicacao.Sucesso Then

                                   Mensagem(RetornaMensagemResultadoComunicacao(retorno), MsgBoxStyle.Critical)

                               End If

                           End Sub)

        ' This runs after the worker has finished, because ExecutaComunicacao waits for it, and it
        ' runs even if receiving failed. Unchecking clears the checked departments through
        ' CheckedChanged, so the local grid reloads unfiltered and shows what was received.
        chkATIVAR_FILTRO_DEPARTAMENTOS.Checked = False
        AplicarFiltroDepartamentos()

    End Sub

    Private Sub btnAPAGAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_EQUIP.Click

        Dim matricula As New List(Of String)
        Dim sucesso As Boolean
        Dim digitais() As String

        If dgvEQUIP.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        For Each row As DataGridViewRow In dgvEQUIP.SelectedRows
            matricula.Add(row.Cells("n_identificador").Value.ToString)
        Next

        ' Identifiers are sorted as text before they are sent for deletion, so "10" precedes "9".
        matricula.Sort()

        ExecutaComunicacao(Sub()

                               Dim retorno As Comunicacao8x.ResultadoComunicacao
                               Dim erroServidor As Boolean

                               If ComunicarPeloServicoOnline Then
                                   retorno = ExecutarNoServidor(Function() ServicoOnline.ApagarDigitais(Configs.Numero, matricula.ToArray()), erroServidor)
                               Else
                                   retorno = objPRISMA.ApagarDigitais(matricula.ToArray())
                               End If

                               If Not erroServidor Then

                                   If retorno <> Comunicacao8x.ResultadoComunicacao.Sucesso Then

                                       Mensagem(RetornaMensagemResultadoComunicacao(retorno), MsgBoxStyle.Critical)

                                   Else

                                       sucesso = True

                                   End If

                                   ' After a successful delete, the device list is refreshed the
                                   ' same way as after a send.
                                   If sucesso Then

                                       If ComunicarPeloServicoOnline Then
                                           retorno = ExecutarNoServidor(Function() ServicoOnline.ReceberListaDigitais(Configs.Numero, digitais, 0), erroServidor)
                                       Else
                                           retorno = objPRISMA.ReceberListaDigitais(digitais, 0)
                                       End If

                                       If Not erroServidor Then

                                           If retorno <> Comunicacao8x.ResultadoComunicacao.Sucesso Then

                                               Mensagem(RetornaMensagemResultadoComunicacao(retorno), MsgBoxStyle.Critical)

                                           Else

                                               Invoke(Sub() PreencheTabelaEquipamento(digitais))

                                           End If

                                       End If

                                   End If

                               End If

                           End Sub)

    End Sub

    Private Sub btnAPAGAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_LOCAL.Click

        If dgvLOCAIS.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        If Mensagem("Deseja apagar as digitais selecionadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ' apagandoLocal must be set after this call, because HabilitarBotoes clears it.
            HabilitarBotoes(False)
            lblINFO.Text = "Apagando..."
            apagandoLocal = True
            cancelou = False

            For Each row As DataGridViewRow In dgvLOCAIS.SelectedRows

                ' Runs on the UI thread, with no connection. It deletes each selected identifier
                ' for the object's current biometry type.
                objPRISMA.CadastroDigitais.ApagaDigital(row.Cells("n_identificador").Value.ToString,
                                                        Byte.MaxValue, objPRISMA.TipoDeBiometria)

                ' Lets the cancel click be handled between deletions.
                Application.DoEvents()

                ' Checked after each deletion, so the current row is always completed before the
                ' loop stops.
                If cancelou Then
                    Exit For
                End If

            Next

            ' Reloads with an empty department list, which is the same list used when the filter
            ' is off. HabilitarBotoes(True) then clears apagandoLocal.
            AtualizaGridSistema()
            HabilitarBotoes(True)

        End If

    End Sub

    Private Sub btnMARCAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMARCAR_LOCAL.Click

        ' Selection decides what btnENVIAR and btnAPAGAR_LOCAL act on.
        For Each row As DataGridViewRow In dgvLOCAIS.Rows
            row.Selected = True
        Next

    End Sub

    Private Sub btnDESMARCAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDESMARCAR_LOCAL.Click

        For Each row As DataGridViewRow In dgvLOCAIS.Rows
            row.Selected = False
        Next

    End Sub

    Private Sub btnMARCAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMARCAR_EQUIP.Click

        ' Selection decides what btnRECEBER and btnAPAGAR_EQUIP act on.
        For Each row As DataGridViewRow In dgvEQUIP.Rows
            row.Selected = True
        Next

    End Sub

    Private Sub btnDESMARCAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDESMARCAR_EQUIP.Click

        For Each row As DataGridViewRow In dgvEQUIP.Rows
            row.Selected = False
        Next

    End Sub

    ''' <summary>
    ''' Blocks the calling handler until the worker ends. Meanwhile it pumps messages every 50 ms,
    ''' so Invoke calls, events and the cancel button keep working. Code after the call in a handler
    ''' therefore runs after the task is done.
    ''' </summary>
    Private Sub ExecutaComunicacao(ByVal tarefa As ThreadStart)

        HabilitarBotoes(False)

        Application.DoEvents()

        Dim t As New Thread(New ThreadStart(Sub()

                                                Try
                                                    ' The settings read in Load are applied before every
                                                    ' connection.
                                                    objPRISMA.IPRemoto = Configs.IP
                                                    objPRISMA.PortaRemota = porta
                                                    objPRISMA.DesativarICMP = desativarIcmp
                                                    objPRISMA.Modelo = ModeloEquipamento
                                                    objPRISMA.Usuario = usuario
                                                    objPRISMA.SenhaUsuario = senhaUsuario

                                                    If m_modoTcp = Comunicacao8x.ModoTcp.AguardandoConexao Then
                                                        objPRISMA.ModoComunicacaoTcp = m_modoTcp
                                                        objPRISMA.IpServidor = m_ipServidor
                                                    End If

                                                    Dim retorno As Comunicacao8x.ResultadoConectar
                                                    Dim erroServidor As Boolean

                                                    ' Conectar uses the same erroServidor convention as
                                                    ' the tasks.
                                                    retorno = Conectar(objPRISMA, erroServidor)

                                                    ' When erroServidor comes back True, no message is
                                                    ' shown and the task is not run.
                                                    If Not erroServidor Then

                                                        If retorno <> Comunicacao8x.ResultadoConectar.Sucesso Then

                                                            Mensagem(RetornaMensagemResultadoConectar(retorno), MsgBoxStyle.Critical)

                                                        Else

                                                            ' The task runs on this worker thread, which is why
                                                            ' the tasks update grids through Invoke.
                                                            tarefa()

                                                        End If

                                                    End If

                                                Catch ex As Exception
                                                    ' Any exception from connecting or from the task is
                                                    ' logged and reported once.
                                                    GravaErro(ex)
                                                    Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
                                                Finally
                                                    ' Runs in every case, including a failed connection
                                                    ' or an exception.
                                                    Desconectar(objPRISMA)
                                                End Try

                                            End Sub))

        t.Start()

        ' The UI thread stays here until the worker is done. Reentry is limited because the
        ' buttons are already disabled.
        While t.IsAlive
            Thread.Sleep(50)
            Application.DoEvents()
        End While

        HabilitarBotoes(True)

    End Sub

    ''' <summary>
    ''' Switches all action buttons together. Disabling also shows the progress panel, enables
    ''' cancel and clears the info text.
    ''' </summary>
    Private Sub HabilitarBotoes(ByVal habilitar As Boolean)

        btnAPAGAR_LOCAL.Enabled = habilitar
        btnENVIAR.Enabled = habilitar
        btnAPAGAR_EQUIP.Enabled = habilitar
        btnLISTAR.Enabled = habilitar
        btnRECEBER.Enabled = habilitar
        btnFILTRAR.Enabled = habilitar

        If habilitar Then
            pnlCOMUNICANDO.Visible = False
        Else
            btnCANCELAR_COMU.Enabled = True
            pnlCOMUNICANDO.Visible = True
            lblINFO.Text = ""
        End If

        btnMARCAR_LOCAL.Enabled = habilitar
        btnDESMARCAR_LOCAL.Enabled = habilitar
        btnMARCAR_EQUIP.Enabled = habilitar
        btnDESMARCAR_EQUIP.Enabled = habilitar

        ' Reset on both enable and disable. Callers that need the flag must set it after this
        ' call.
        apagandoLocal = False

    End Sub

    Private Sub AtualizaGridSistema(Optional departamentosId As List(Of Integer) = Nothing)

        ' Nothing becomes an empty list, which is the list used when no department filter is
        ' active. This needs objPRISMA to be already created.
        Dim dt As DataTable = New CadastroDigitais().RetornaDadosManutencaoDigitais(Me.objPRISMA.TipoDeBiometria, If(departamentosId Is Nothing, New List(Of Integer)(), departamentosId))

        Me.dgvLOCAIS.DataSource = dt
        ' The id column is hidden but stays in the bound table.
        Me.dgvLOCAIS.Columns("funcionario_id").Visible = False
        Me.dgvLOCAIS.Columns("n_identificador").HeaderText = "Nº Identificador"
        Me.dgvLOCAIS.Columns("n_identificador").Width = 120
        Me.dgvLOCAIS.Columns("nome").HeaderText = "Nome"
        Me.dgvLOCAIS.Columns("nome").Width = 280
        Me.dgvLOCAIS.Columns("dedos").HeaderText = "Dedos"
        Me.dgvLOCAIS.Columns("dedos").Width = 60
        Me.lblT_LOCAL.Text = dt.Rows.Count.ToString()

    End Sub

    Private Sub CarregarDepartamentos()

        Dim banco As New BancoDeDados
        ' Items bind as DataRowView rows. The text shown comes from descricao, and the value from
        ' id.
        Dim dt As DataTable = banco.RetornaTabela("SELECT * FROM departamentos")

        lstDEPARTAMENTOS.DataSource = dt
        lstDEPARTAMENTOS.DisplayMember = "descricao"
        lstDEPARTAMENTOS.ValueMember = "id"

    End Sub

    Private Sub AplicarFiltroDepartamentos()

        pnlDEPARTAMENTOS.Visible = False

        Dim departamentosId As New List(Of Integer)

        ' When the filter is unchecked, an empty list is passed even if departments are still
        ' checked.
        If chkATIVAR_FILTRO_DEPARTAMENTOS.Checked Then

            For Each item As DataRowView In lstDEPARTAMENTOS.CheckedItems
                ' Each checked item is a DataRowView because the list is bound to a DataTable.
                departamentosId.Add(Integer.Parse(item("id").ToString()))
            Next

        End If

        AtualizaGridSistema(departamentosId)

    End Sub

    Private Sub btnFILTRAR_Click(sender As Object, e As EventArgs) Handles btnFILTRAR.Click

        pnlDEPARTAMENTOS.Visible = True

    End Sub

    Private Sub btnFECHAR_Click(sender As Object, e As EventArgs) Handles btnFECHAR.Click

        ' Closing the filter panel is what applies the chosen filter.
        AplicarFiltroDepartamentos()

    End Sub

    Private Sub chkATIVAR_FILTRO_DEPARTAMENTOS_CheckedChanged(sender As Object, e As EventArgs) Handles chkATIVAR_FILTRO_DEPARTAMENTOS.CheckedChanged

        lstDEPARTAMENTOS.Enabled = chkATIVAR_FILTRO_DEPARTAMENTOS.Checked

        ' Unchecking the filter clears every department, so it cannot reapply an earlier choice.
        If Not lstDEPARTAMENTOS.Enabled Then

            ' CheckedIndices shrinks as each item is unchecked, so index 0 is taken again until
            ' none are left.
            While lstDEPARTAMENTOS.CheckedItems.Count > 0
                lstDEPARTAMENTOS.SetItemChecked(lstDEPARTAMENTOS.CheckedIndices(0), False)
            End While

        End If

    End Sub

    ''' <summary>
    ''' Read in Load and applied to objPRISMA at the start of every ExecutaComunicacao run.
    ''' </summary>
    Private porta As UInt16
    Private desativarIcmp As Boolean

    Private usuario As String
    Private senhaUsuario As String

    ''' <summary>
    ''' Keeps its default unless the configuration sets AguardandoConexao. Only in that mode are
    ''' this value and m_ipServidor passed on.
    ''' </summary>
    Private m_modoTcp As Comunicacao8x.ModoTcp
    Private m_ipServidor As String

End Class
