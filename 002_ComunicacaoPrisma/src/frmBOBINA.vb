Imports Galnelia.Com8x
Imports Galnelia.Com8x.Comunicacao8x
Imports System.Threading
Imports System.IO

''' <summary>
''' Once shown, asks each equipment of ListaEquipamentosBobina (command line "bobina=1,3") for
''' the status of its printer's paper roll and lists one line per equipment.
''' </summary>
Public Class frmBOBINA

    Private thrCOMUNICACAO As Thread
    Private objPRISMA As Comunicacao8x

    ' Filled by the worker thread and bound to the grid only after it ends.
    Private dtBOBINA As New DataTable

    Private Sub frmBOBINA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while the worker runs, so it can finish and disconnect.
        If (thrCOMUNICACAO IsNot Nothing AndAlso thrCOMUNICACAO.IsAlive) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmBOBINA_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If NomePersonalizado <> String.Empty Then
            lblTITULO.Text = NomePersonalizado & " |"
            Text = NomePersonalizado
        End If

        If lblTITULO.Text.Length >= 23 Then
            lblSTATUS.Visible = False
            If lblTITULO.Text.EndsWith("|") Then
                lblTITULO.Text = lblTITULO.Text.Substring(0, lblTITULO.Text.Length - 2)
            End If
        End If
        lblSTATUS.Location = New Point(lblTITULO.Location.X + lblTITULO.Width, lblSTATUS.Location.Y)

        dtBOBINA.Columns.Add("Equipamento")
        dtBOBINA.Columns.Add("Situação")

    End Sub

    Private Sub btnCANCELAR_COMU_Click(sender As Object, e As EventArgs) Handles btnCANCELAR_COMU.Click
        ' Disabling the button is how cancellation reaches the worker, which checks Enabled
        ' before each equipment.
        btnCANCELAR_COMU.Enabled = False

        If ComunicarPeloServicoOnline Then
            ExecutarNoServidor(
                Function()
                    ServicoOnline.CancelarComunicacao(Configs.Numero)
                    Return ResultadoComunicacao.ProcessoCanceladoPeloUsuario
                End Function, False)
        ElseIf objPRISMA IsNot Nothing Then
            objPRISMA.CancelarComunicacao()
        End If
    End Sub

    Private Sub btnFECHAR_Click(sender As Object, e As EventArgs) Handles btnFECHAR.Click
        Close()
    End Sub

    Private Sub frmBOBINA_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        thrCOMUNICACAO = New Thread(AddressOf VerificarBobinas)
        thrCOMUNICACAO.Start()

        ' The UI thread waits here but keeps pumping messages, so the worker's Invoke calls run.
        While thrCOMUNICACAO.IsAlive
            Application.DoEvents()
            Thread.Sleep(50)
        End While

        thrCOMUNICACAO = Nothing
        pnlCOMUNICANDO.Visible = False
        dgvBOBINA.DataSource = dtBOBINA
        dgvBOBINA.Columns("Equipamento").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    End Sub

    Private Sub VerificarBobinas()
        For Each numero As Integer In ListaEquipamentosBobina
            If Not btnCANCELAR_COMU.Enabled Then Exit For

            ' Every setting read below comes from this equipment's .cfg file.
            Configs.Numero = numero.ToString
            Invoke(Sub()
                       lblINFO.Text = String.Format("Verificando equipamento {0}...", numero)
                   End Sub)

            dtBOBINA.Rows.Add(numero, VerificarBobina())
        Next
    End Sub

    ''' <summary>
    ''' Returns the text shown for the current equipment (Configs.Numero): the status the device
    ''' gives for its printer, or why it could not be had.
    ''' </summary>
    Private Function VerificarBobina() As String

        If SemImpressora Then Return "Equipamento sem impressora"

        If Not File.Exists(RetornaNomeArquivoConfigs()) Then
            Return "Arquivo de configurações não encontrado"
        End If

        Try
            ' The command line gives neither IP nor connection type for "bobina": both come from
            ' the .cfg file, before CriaObjetoPrisma reads TipoComu.
            Configs.IP = RetornaValorConfig("IPEquipamento")
            Configs.TipoComu = CByte(RetornaValorConfig("TipoComunicacao"))

            objPRISMA = CriaObjetoPrisma()

            Dim porta As UShort
            UShort.TryParse(RetornaValorConfig("PortaTCP"), porta)

            objPRISMA.IPRemoto = Configs.IP
            objPRISMA.PortaRemota = porta
            objPRISMA.DesativarICMP = RetornaValorConfig("DesativarICMP").Equals("True")
            objPRISMA.Modelo = ModeloEquipamento
            objPRISMA.Usuario = RetornaValorConfig("Usuario")
            objPRISMA.SenhaUsuario = RetornaValorConfig("SenhaUsuario")

            Dim modo As ModoTcp = CByte(Val(RetornaValorConfig("ModoTcp")))
            If modo = ModoTcp.Servidor Then
                objPRISMA.ModoComunicacaoTcp = modo
                objPRISMA.IpServidor = RetornaValorConfig("IpServidor")
            End If

            Try
                ' A failed online call returns an error result, so it needs no test of its own.
                Dim abortar As Boolean = False
                Dim resultadoConectar As ResultadoConectar = Conectar(objPRISMA, abortar)

                If resultadoConectar <> ResultadoConectar.Sucesso Then
                    Return RetornaMensagemResultadoConectar(resultadoConectar)
                End If

                Dim status As String = ""
                Dim resultado As ResultadoComunicacao

                If ComunicarPeloServicoOnline Then
                    resultado = ExecutarNoServidor(
                        Function()
                            Return ServicoOnline.ReceberStatus(Configs.Numero, TipoStatus.Impressora, status)
                        End Function, abortar)
                Else
                    resultado = objPRISMA.RecebeStatus(TipoStatus.Impressora, status)
                End If

                If resultado <> ResultadoComunicacao.Sucesso Then
                    Return RetornaMensagemResultadoComunicacao(resultado)
                End If

                Return status
            Finally
                Desconectar(objPRISMA)
            End Try

        Catch ex As Exception
            GravaErro(ex)
            Return "Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes."
        End Try

    End Function

End Class
