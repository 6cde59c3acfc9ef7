' Lets the user capture, save, replace and delete biometric templates for the funcionarios row
' whose id is FuncionarioIDBio. On load, the form creates objPRISMA and enables the include and
' alter buttons only for permitted biometric types. It then fills the grid with the stored
' records. Include or alter opens the capture panel, where each capture goes through the Suprema
' scanner on the UI thread or through BioMiniAdv on a worker thread. Every capture adds a sample
' to _templates and keeps the best one in _melhorTemplate. Confirming saves _melhorTemplate
' through CadastroDigitais, as an insert when _digitalID is 0 and as an update otherwise, and then
' reloads the grid.
Imports Galnelia.Com8x

Public Class frmFUNCIONARIO_DIGITAIS

#Region "Variáveis Globais"

    Private _pessoaNIdentificador As String

    ''' <summary>
    ''' Sample with the highest quality so far, ties going to the latest. SalvaDigital saves its
    ''' Template, and FazCaptura passes that Template to the scanner as a reference.
    ''' </summary>
    Private _melhorTemplate As Comunicacao8x.TemplateScanner
    Private _tmpAntes As Comunicacao8x.TemplateScanner

    ''' <summary>
    ''' Samples captured in the current session, in capture order. ListaDigitais draws one entry per
    ''' item, and btnAPAGAR_ULTIMA removes items from the end.
    ''' </summary>
    Dim _templates As New List(Of Comunicacao8x.TemplateScanner)
    ''' <summary>
    ''' 0 means SalvaDigital calls IncluirDigital. Any other value is the ID of the grid row being
    ''' altered and is passed to AlterarDigital.
    ''' </summary>
    Dim _digitalID As Integer
    ''' <summary>
    ''' Finger letter, 65 plus the finger number: with 3 grid rows, RetornaNomeDedo gives "D", and
    ''' SalvaDigital turns it back into finger 3.
    ''' </summary>
    Dim _dedo As Char

    ''' <summary>
    ''' Compared with the string read from the HenryModeloHamster setting. Only HENRY_BIOMINI_ADV
    ''' picks the threaded path; every other value, "0" included, uses FazCaptura.
    ''' </summary>
    Const HENRY_BIOMINI = "0"
    Const HENRY_BIOMINI_ADV = "1"

    ''' <summary>
    ''' Created on Load when Nothing. Its TipoDeBiometria chooses which records Atualiza_Grade
    ''' loads, the type saved with each digital and whether registering is allowed.
    ''' </summary>
    Private WithEvents objPRISMA As Comunicacao8x

    ''' <summary>
    ''' Used only from the capture thread started in cmdCAPTURAR_Click.
    ''' </summary>
    Private m_BioMiniAdv As New BioMiniAdv()

#End Region

    ''' <summary>
    ''' Inclui uma nova digital.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnINCLUIR_Click(sender As Object, e As EventArgs) Handles btnINCLUIR.Click

        ' TestarLimiteDeDigitais refuses once the grid already has 10 rows.
        If TestarLimiteDeDigitais() Then

            ' Resets to insert mode. The finger letter comes from the grid row count before the
            ' session is cleared.
            _digitalID = 0
            _dedo = RetornaNomeDedo()

            LimparDigitais()
            IniciaCaptura()

        End If

    End Sub

    Private Function TestarLimiteDeDigitais() As Boolean

        ' With 10 rows the message is shown and False is returned, so the include button does
        ' nothing.
        If (dgvGRADE.Rows.Count >= 10) Then

            Mensagem("Não é possível incluir biometrias, pois o limite máximo permitido pelo equipamento foi atingido",
                        MsgBoxStyle.Exclamation)
            Return False

        End If

        Return True

    End Function

    Private Sub IniciaCaptura()

        'Centraliza o painel de captura e mostra ele.
        CentralizaObjeto(pnlCAPTURA, Me)

        'Limpar painel de última digital que foi capturada.
        If (_digitalID) <> 0 Then
            LimparDigitais()
        End If

        pnlCAPTURA.Visible = True
        pnlCAPTURA.BringToFront()

    End Sub

    Private Sub cmdCAPTURAR_Click(sender As Object, e As EventArgs) Handles cmdCAPTURAR.Click

        ' Disabled while a capture runs, so a second click cannot start a second capture.
        cmdCAPTURAR.Enabled = False

        Dim banco As BancoDeDados = New BancoDeDados()
        ' The setting is read again on each click, so a change takes effect without reopening the
        ' form.
        Dim tipoBiometriaBanco As String = banco.CarregaConfig("HenryModeloHamster")

        If tipoBiometriaBanco = HENRY_BIOMINI_ADV Then
            ' The BioMini Adv capture blocks until a finger is read, so it runs on its own thread.
            ' Every control access in it goes through Me.Invoke, and the button is enabled again
            ' when the thread ends. A form closed meanwhile has nothing left to show the capture on.
            Dim threadCaputura As New System.Threading.Thread(Sub()
                                                                  Try
                                                                      CapturarBioMiniAdv()
                                                                      Me.Invoke(Sub() cmdCAPTURAR.Enabled = True)
                                                                  Catch ex As Exception When IsDisposed
                                                                  End Try
                                                              End Sub)
            threadCaputura.Start()
            Exit Sub
        Else
            ' Runs synchronously on the UI thread and blocks until the scanner returns.
            FazCaptura()
        End If

        ' Tag is cleared by LimparDigitais. While Tag is Nothing, the button is enabled again as
        ' soon as this handler returns.
        If cmdCAPTURAR.Tag Is Nothing Then
            cmdCAPTURAR.Enabled = True
        End If

    End Sub

    Private Sub LimparDigitais()

        ' _melhorTemplate becomes an empty TemplateScanner, never Nothing, because AdicionaDigital
        ' reads its Template without a null check.
        _templates.Clear()
        _melhorTemplate = New Comunicacao8x.TemplateScanner

        imgDIG_PRINC.Image = Nothing
        lblQUALIDADE.Text = "0"

        cmdCAPTURAR.Enabled = True

        cmdCAPTURAR.Tag = Nothing

        ' With _templates empty, this removes every entry from the sample panel.
        ListaDigitais()

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so each control access is marshalled through Me.Invoke. One
    ''' sample is produced from two reads of the same finger. A failure at either read hides the
    ''' notice, restores its text and returns without adding anything. This path leaves lblQUALIDADE
    ''' unchanged.
    ''' </summary>
    Private Sub CapturarBioMiniAdv()

        Dim tmpDedo As Comunicacao8x.TemplateScanner

        Me.Invoke(Sub()

                      CentralizaObjeto(pnlAVISO, pnlCAPTURA)

                  End Sub)

        Me.Invoke(Sub()
                      pnlAVISO.Visible = True
                  End Sub)

        Me.Invoke(Sub()
                      pnlAVISO.BringToFront()
                  End Sub)

        Me.Invoke(Sub()
                      pnlAVISO.Refresh()
                  End Sub)
        Me.Invoke(Sub()
                      pnlDIG_CAPS.Refresh()
                  End Sub)

        ' Blocks this thread until the first read completes or fails.
        tmpDedo = m_BioMiniAdv.CapturarPrimeiraBiometria()

        If tmpDedo.Falha Then
            Mensagem(tmpDedo.MensagemFalha, MsgBoxStyle.Critical)
            Me.Invoke(Sub()
                          pnlAVISO.Visible = False
                      End Sub)
            Me.Invoke(Sub()
                          lblAVISO.Text = "Coloque o dedo no sensor"
                      End Sub)
            Exit Sub
        End If

        Me.Invoke(Sub()
                      lblAVISO.Text = "Primeira amostra de duas capturada. Reposicione o dedo."
                  End Sub)

        ' Only the result of this second read is shown and added as a sample.
        tmpDedo = m_BioMiniAdv.CapturarSegundaBiometria()

        If tmpDedo.Falha Then
            Mensagem(tmpDedo.MensagemFalha, MsgBoxStyle.Critical)
            Me.Invoke(Sub()
                          pnlAVISO.Visible = False
                      End Sub)
            Me.Invoke(Sub()
                          lblAVISO.Text = "Coloque o dedo no sensor"
                      End Sub)
            Exit Sub
        End If

        Me.Invoke(Sub()
                      imgDIG_PRINC.Image = tmpDedo.Imagem
                  End Sub)

        ' Called from the worker thread; AdicionaDigital itself marshals the list rebuild to the
        ' UI thread.
        AdicionaDigital(tmpDedo)

        Me.Invoke(Sub()
                      pnlAVISO.Visible = False
                  End Sub)
        Me.Invoke(Sub()
                      lblAVISO.Text = "Coloque o dedo no sensor"
                  End Sub)

    End Sub

    Private Sub FazCaptura()

        Dim tmp As Byte()

        Dim tmpDedo As Comunicacao8x.TemplateScanner

        ' Nothing is passed as the reference when there is no best sample yet or it holds no
        ' template.
        If Not IsNothing(_melhorTemplate) AndAlso Not IsNothing(_melhorTemplate.Template) Then

            tmp = _melhorTemplate.Template

        Else

            tmp = Nothing

        End If

        'Centraliza o aviso de captura e o mostra
        CentralizaObjeto(pnlAVISO, pnlCAPTURA)
        pnlAVISO.Visible = True
        pnlAVISO.BringToFront()
        ' The notice is repainted before the blocking capture, because the UI thread cannot paint
        ' while it waits on the scanner.
        pnlAVISO.Refresh()

        pnlDIG_CAPS.Refresh()

        tmpDedo = objPRISMA.CapturaScannerSuprema(ConfiguracaoCadastroDigitais.QualidadeMinima,
                                                        ConfiguracaoCadastroDigitais.DetectarCentroDedo, tmp)
        ' Processes the messages that queued up while the scanner call blocked.
        Application.DoEvents()

        If Not tmpDedo.Falha Then

            imgDIG_PRINC.Image = tmpDedo.Imagem
            lblQUALIDADE.Text = tmpDedo.Qualidade.ToString()

            AdicionaDigital(tmpDedo)

        Else

            Mensagem(tmpDedo.MensagemFalha, MsgBoxStyle.Critical)

        End If

        'Esconde o aviso de captura.
        pnlAVISO.Visible = False

    End Sub

    Private Sub AdicionaDigital(tmp As Comunicacao8x.TemplateScanner)

        ' Quality decides the best sample. Because of the <= comparison, a tie goes to the newer
        ' one: qualities 70, 85, 85 make the third sample the best.
        _templates.Add(tmp)

        'valida qual é a melhor imagem para o template.
        If Not IsNothing(_melhorTemplate.Template) Then

            If _melhorTemplate.Qualidade <= tmp.Qualidade Then

                _melhorTemplate = tmp

            End If

        Else

            _melhorTemplate = tmp

        End If

        ' Invoke runs directly when already on the UI thread, so this works from both capture
        ' paths.
        Me.Invoke(Sub()
                      ListaDigitais()
                  End Sub)

    End Sub

    ''' <summary>
    ''' Rebuilds the sample panel from _templates, with each entry 151 pixels below the previous
    ''' one. Entry j=2 puts its caption at y=308, its picture at 324 and its quality at 427.
    ''' </summary>
    Private Sub ListaDigitais()

        ' The entries of the previous list are disposed, with the bold font of each quality.
        For Each controle As Control In pnlDIG_CAPS.Controls.Cast(Of Control).ToArray
            Dim fonte As Font = controle.Font
            controle.Dispose()
            ' Labels created without their own font share the panel's font, so only separately
            ' created fonts, such as the bold quality font, are disposed.
            If fonte IsNot pnlDIG_CAPS.Font Then fonte.Dispose()
        Next
        pnlDIG_CAPS.Controls.Clear()

        For j As Integer = 0 To _templates.Count - 1

            Dim lbl As New Label()
            lbl.AutoSize = True
            lbl.Location = New Point(8, 6 + (151 * j))
            lbl.Text = "Biometria " & (j + 1).ToString
            pnlDIG_CAPS.Controls.Add(lbl)

            Dim pic As New PictureBox()
            pic.BorderStyle = BorderStyle.FixedSingle
            pic.Size = New Size(87, 100)
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.Location = New Point(11, 22 + (151 * j))
            pic.Image = _templates(j).Imagem
            pic.Name = "PictureBoxDig" & j
            pnlDIG_CAPS.Controls.Add(pic)

            ' Quality labels are drawn only for a nonzero Qualidade.
            If _templates(j).Qualidade <> 0 Then

                Dim lblQUALIDADE As New Label()
                lblQUALIDADE.AutoSize = True
                lblQUALIDADE.Location = New Point(8, 125 + (151 * j))
                lblQUALIDADE.Text = "Qualidade"
                pnlDIG_CAPS.Controls.Add(lblQUALIDADE)

                Dim q As New Label()
                q.AutoSize = False
                q.Location = New Point(67, 125 + (151 * j))
                q.Size = New Size(31, 23)
                q.TextAlign = ContentAlignment.TopRight
                q.Font = New Font(q.Font, FontStyle.Bold)
                q.Text = _templates(j).Qualidade.ToString
                pnlDIG_CAPS.Controls.Add(q)

            End If

        Next

    End Sub

    Private Sub btnAPAGAR_ULTIMA_Click(sender As Object, e As EventArgs) Handles btnAPAGAR_ULTIMA.Click

        'Caso possua item.
        If _templates.Count <> 0 Then

            'Apaga o último.
            _templates.RemoveAt(_templates.Count - 1)

        End If

        'Caso tenham apagado todos, descarta a foto principal.
        If _templates.Count = 0 Then

            ' With no samples left, the full reset also clears the main image and the quality
            ' label.
            LimparDigitais()

        Else

            ' The best of the samples left, the latest one on a tie, as AdicionaDigital chooses it.
            _melhorTemplate = _templates.OrderBy(Function(t) t.Qualidade).Last
            ' Enumerable.OrderBy is stable, so Last picks the latest of equally rated samples.
            ListaDigitais()

        End If

    End Sub

    Private Sub btnAPAGAR_TODAS_Click(sender As Object, e As EventArgs) Handles btnAPAGAR_TODAS.Click

        LimparDigitais()

    End Sub

    ''' <summary>
    ''' Define o nome do dedo conforme a quantidade de digitais já cadastradas no grid.
    ''' </summary>
    Private Function RetornaNomeDedo() As Char
        ''Tabela ASCII
        Return Convert.ToChar(dgvGRADE.Rows.Count + 65)
    End Function

    ''' <summary>
    ''' Confirma captura.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdCAP_OK_Click(sender As Object, e As EventArgs) Handles cmdCAP_OK.Click

        ' Confirmation requires at least MinimoDigitais samples in the session; otherwise the
        ' panel stays open.
        If _templates.Count < ConfiguracaoCadastroDigitais.MinimoDigitais Then

            Mensagem("É necessário capturar " & CStr(ConfiguracaoCadastroDigitais.MinimoDigitais) &
                     " imagens para o cadastro", MsgBoxStyle.Exclamation)
            Exit Sub

        End If

        pnlCAPTURA.Visible = False

        SalvaDigital()

    End Sub

    ''' <summary>
    ''' Carrega informações do funcionário.
    ''' </summary>
    Private Sub CarregaFuncionario()

        Dim db As BancoDeDados = New BancoDeDados()
        Dim tbl As DataTable

        ' Rows(0) requires the query to return a row; the n_identificador field is assigned only
        ' when column 1 is not DBNull.
        tbl = db.RetornaTabela("select nome, n_identificador from funcionarios where id = " & FuncionarioIDBio.ToString())

        If Not IsDBNull(tbl.Rows(0)(1)) Then
            _pessoaNIdentificador = tbl.Rows(0)(1).ToString()
        End If

        lblNOME.Text = tbl.Rows(0)(0).ToString()

        tbl.Dispose()

    End Sub

    Private Sub SalvaDigital()

        Dim novaDigital As CadastroDigitais.stDigital
        Dim dig As CadastroDigitais
        Dim resultadoDigitalGravacao As CadastroDigitais.ResultadoGravacaoDigital

        'Exibe o ícone em anel (aguarde) no mouse
        Cursor.Current = Cursors.WaitCursor
        dig = New CadastroDigitais()

        novaDigital = New CadastroDigitais.stDigital()

        'Cria novo registro para salvar os dados da digital
        Dim dedo As Byte

        'Verifica o número do dedo
        dedo = CByte(Asc(_dedo) - 65) 'Tabela ASCII

        ' Every digital saved here is stored with Master False.
        novaDigital.Master = False
        novaDigital.Dedo = CType(dedo, CadastroDigitais.TiposDeDedos)
        novaDigital.FuncionarioID = FuncionarioIDBio
        novaDigital.Template = _melhorTemplate.Template
        ' The equipment's biometric type is converted to the system's enum before saving.
        novaDigital.TipoBiometria = CType(ConverterTipoBiometriaEquipamentoSistema(CByte(objPRISMA.TipoDeBiometria)), CadastroDigitais.TiposBiometrias)

        If _digitalID = 0 Then

            'Inclui a nova digital
            resultadoDigitalGravacao = dig.IncluirDigital(novaDigital)

        Else

            resultadoDigitalGravacao = dig.AlterarDigital(_digitalID, novaDigital)

        End If

        ' Only these three results show a message; any other result is silent, and the grid is
        ' reloaded in every case.
        Select Case resultadoDigitalGravacao

            Case CadastroDigitais.ResultadoGravacaoDigital.DigitalJaExiste

                Mensagem("Digital já existe", MsgBoxStyle.Exclamation)

            Case CadastroDigitais.ResultadoGravacaoDigital.RegistroNaoEncontrado

                Mensagem("Registro não encontrado", MsgBoxStyle.Exclamation)

            Case CadastroDigitais.ResultadoGravacaoDigital.TemplateCodigoCaracsInvalidos

                Mensagem("Código do Template contém caracteres inválidos", MsgBoxStyle.Exclamation)

        End Select

        Atualiza_Grade()

    End Sub

#Region "Métodos de carga e manipulação de tela"

    ''' <summary>
    ''' Atualiza o grid.
    ''' </summary>
    Private Sub Atualiza_Grade()

        Dim dig As CadastroDigitais = New CadastroDigitais()
        ' Loads the records for the current biometric type and appends two display columns filled
        ' row by row.
        Dim tbl As DataTable = dig.RetornaDadosFuncionarioDigitais(CByte(objPRISMA.TipoDeBiometria))
        Dim i As Integer

        Dim dedoNome As Integer

        With tbl

            .Columns.Add("dedo_nome", GetType(String))
            .Columns.Add("biometria", GetType(String))

            For i = 0 To .Rows.Count - 1

                dedoNome = CInt(.Rows(i)("dedo"))
                If dedoNome = CadastroDigitais.TiposDeDedos.Face Then
                    .Rows(i)("dedo_nome") = "Face"
                Else
                    ' A finger number becomes a letter: 0 gives "A", 4 gives "E".
                    .Rows(i)("dedo_nome") = Chr(dedoNome + 65) 'Tabela ASCII
                End If

                ' ObterDescricaoBiometria throws KeyNotFoundException for a tipo_biometria it does
                ' not map.
                .Rows(i)("biometria") = ObterDescricaoBiometria(.Rows(i)("tipo_biometria").ToString())

            Next

        End With

        With dgvGRADE
            ' Old columns are cleared before rebinding so that the position indexes below refer to
            ' the new table.
            .Columns.Clear()
            'Exibe as informações
            .DataSource = tbl

            ' Positions 4 and 5 are dedo_nome and biometria only if
            ' RetornaDadosFuncionarioDigitais returns four columns, since Columns.Add appends at
            ' the end.
            .Columns(0).Visible = False
            .Columns(1).Visible = False
            .Columns(2).Visible = False
            .Columns(3).Visible = False

            .Columns(4).HeaderText = "Dedo"
            .Columns(4).Visible = True

            .Columns(5).HeaderText = "Tipo"
            .Columns(5).Visible = True

        End With

    End Sub

    ''' <summary>
    ''' Carregamento do formulário.
    ''' </summary>
    Private Sub frmFUNCIONARIO_DIGITAIS_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If IsNothing(objPRISMA) Then
            ' objPRISMA must exist before AjustaTela and Atualiza_Grade, which both read its
            ' TipoDeBiometria.
            objPRISMA = CriaObjetoPrisma()
        End If

        AjustaTela()
        CarregaFuncionario()
        Atualiza_Grade()

    End Sub

    Private Sub btnALTERAR_Click(sender As Object, e As EventArgs) Handles btnALTERAR.Click

        ' With no current row the form only beeps; the button is also disabled by AjustaTela for
        ' types that are not permitted.
        If dgvGRADE.CurrentRow Is Nothing Then

            Beep()

        Else

            CarregaDados()

        End If

    End Sub

    Private Sub AjustaTela()
        ' Both buttons follow EhBiometriaPermitidaParaCadastro, evaluated when the form loads.
        btnINCLUIR.Enabled = EhBiometriaPermitidaParaCadastro()
        btnALTERAR.Enabled = EhBiometriaPermitidaParaCadastro()
    End Sub

    ''' <summary>
    ''' Prepares an alteration of the current grid row: it sets the finger letter, the record ID and
    ''' the stored template, then opens the capture panel.
    ''' </summary>
    Private Sub CarregaDados()

        Dim tmpDig As CadastroDigitais.stDigital = New CadastroDigitais.stDigital()
        Dim dig As CadastroDigitais
        Dim tmp As Comunicacao8x.TemplateScanner
        Dim row As DataGridViewRow

        tmp = New Comunicacao8x.TemplateScanner()
        dig = New CadastroDigitais()

        'Valida se o grid está vazio
        If Not IsNothing(dgvGRADE.CurrentRow) Then

            'Limpa as configurações da digital anteriormente
            LimpaPrimeiraDigital()


            'Captura o item da grid utilizado para alterar
            row = dgvGRADE.CurrentRow()

            ' The finger letter comes from the row's dedo, "Face" (10) included. SalvaDigital
            ' subtracts 65 from it.
            _dedo = Chr(CInt(row.Cells("dedo").Value) + 65)

            'Carrega a digital da base de dados
            dig.LocalizarDigital(CInt(row.Cells("ID").Value), tmpDig)

            'Limpa o Template anterior e a imagem da foto
            _templates.Clear()
            tmp.Imagem = Nothing
            tmp.Template = tmpDig.Template
            _melhorTemplate = tmp

            ' A nonzero ID switches SalvaDigital to AlterarDigital.
            _digitalID = CInt(row.Cells("ID").Value)

            row = Nothing

            'Inicia o processo de captura
            IniciaCaptura()

        End If


    End Sub

    Private Sub LimpaPrimeiraDigital()
        _tmpAntes = New Comunicacao8x.TemplateScanner()
    End Sub

    ''' <summary>
    ''' Closing hides the panel and the main image only; the session's samples stay until the next
    ''' LimparDigitais.
    ''' </summary>
    Private Sub cmdCAP_FECHAR_Click(sender As Object, e As EventArgs) Handles cmdCAP_FECHAR.Click
        pnlCAPTURA.Visible = False
        'Descarta foto capturada
        imgDIG_PRINC.Image = Nothing
    End Sub

    Private Sub dgvGRADE_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvGRADE.CellDoubleClick
        ' Double-click is gated by the biometric type, while CarregaDados itself checks for a
        ' current row.
        If Me.EhBiometriaPermitidaParaCadastro() Then
            CarregaDados()
        End If
    End Sub

    Private Sub btnFECHAR_Click(sender As Object, e As EventArgs) Handles btnFECHAR.Click
        Me.Close()
    End Sub

#End Region

    Private Sub btnEXCLUIR_Click(sender As Object, e As EventArgs) Handles btnEXCLUIR.Click

        ' With an empty grid there is nothing to delete, so the form only beeps.
        If dgvGRADE.Rows.Count = 0 Then

            Beep()

        Else

            CentralizaObjeto(pnlEXCLUIR, Me)
            ' The delete panel always opens with the "last" option preselected.
            optEXC_ULTIMO.Checked = True
            pnlEXCLUIR.Visible = True

        End If

    End Sub
    Private Sub btnEXC_FECHAR_Click(sender As Object, e As EventArgs) Handles btnEXC_FECHAR.Click
        pnlEXCLUIR.Visible = False
    End Sub
    Private Sub btnEXC_OK_Click(sender As Object, e As EventArgs) Handles btnEXC_OK.Click
        Dim i As Integer
        Dim dgID As Integer
        Dim dig As CadastroDigitais

        dig = New CadastroDigitais()

        ' "Last" means the bottom row of the grid as bound; the other option deletes the ID of
        ' every row, one call each.
        If optEXC_ULTIMO.Checked Then
            dgID = CInt(dgvGRADE.Rows(dgvGRADE.Rows.Count - 1).Cells("id").Value)
            dig.ExcluirDigital(dgID)
        Else
            For i = 0 To dgvGRADE.Rows.Count - 1
                dgID = CInt(dgvGRADE.Rows(i).Cells("id").Value)
                dig.ExcluirDigital(dgID)
            Next
        End If

        pnlEXCLUIR.Visible = False
        Cursor.Current = Cursors.Default
        ' The grid is reloaded from the database afterwards, so it shows only what remains stored.
        Atualiza_Grade()
    End Sub

    Private Function ObterDescricaoBiometria(ByVal tipoBiometria As String) As String

        ' "0" and "6" both map to Suprema. The empty key covers a DBNull tipo_biometria, since
        ' DBNull.ToString returns an empty string.
        Dim dic = New Dictionary(Of String, String) From {{"0", "Suprema"},
                                                          {"6", "Suprema"},
                                                          {"18", "Lumidgm"},
                                                          {"19", "B1000"},
                                                          {"20", "FPC2020"},
                                                          {"21", "Verde"},
                                                          {"22", "F1000"},
                                                          {"", ""}}

        Return dic(tipoBiometria)

    End Function

    Private Function EhBiometriaPermitidaParaCadastro() As Boolean

        Dim biometriasPermitidas As New List(Of Comunicacao8x.TipoBiometria) From {Comunicacao8x.TipoBiometria.Suprema, Comunicacao8x.TipoBiometria.B1000}

        ' Registering is allowed whenever Equipamento7x is True, and otherwise only for the
        ' Suprema and B1000 types.
        Return Equipamento7x OrElse biometriasPermitidas.Contains(objPRISMA.TipoDeBiometria)

    End Function

End Class
