Imports System.IO
Imports Galnelia.Com8x
Imports Xunit

''' <summary>
''' frmCONFIG aberto como o usuário o usa, com o modo automático ligado: as mensagens vão para o
''' Log-Prisma.txt em vez de uma caixa de mensagem. O equipamento é a pasta dispositivos\127.0.0.1\.
''' </summary>
Public Class ConfiguracaoTestes
    Implements IDisposable

    Private ReadOnly dispositivo As String
    ''' <summary>
    ''' The field initializer runs before the constructor body changes Configs, so it holds the
    ''' values from before the test. Dispose puts them back.
    ''' </summary>
    Private ReadOnly configsAnteriores As stuCONFIGS = Configs
    Private ReadOnly arquivoLog As String = Path.Combine(Application.StartupPath, "Log-Prisma.txt")
    ''' <summary>
    ''' Recreated by Abre and disposed both there and in Dispose, so a test never leaves a form
    ''' open.
    ''' </summary>
    Private formulario As frmCONFIG

    Public Sub New()
        ' The equipment folder is named after the IP that Configs.IP points at. That is how the
        ' form ends up reading and writing files inside dispositivo.
        Dim raiz As String = NovaPasta()
        Environment.SetEnvironmentVariable("DISPOSITIVOS", raiz)
        dispositivo = Directory.CreateDirectory(Path.Combine(raiz, "127.0.0.1")).FullName
        Configs.TipoComu = Comunicacao8x.TipoComunicacao.TCPIP
        Configs.IP = "127.0.0.1"
        Configs.DataAutomatico = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        formulario?.Dispose()
        Configs = configsAnteriores
        ' Reset because AbreUsuarios switches the model to Hexa, and the global setting would
        ' otherwise leak into later tests.
        ModeloEquipamento = 0
    End Sub

    Private Sub Abre(ParamArray linhasCfg() As String)
        ' The .cfg lines are prepared before the form is created, so the form shows them as soon
        ' as it opens, for example PortaTCP=3000 in txtPORTA.
        PreparaEquipamento("4", linhasCfg)
        formulario?.Dispose()
        formulario = New frmCONFIG
        formulario.Show()
        ' Lets the Load and Shown handlers run before the test reads the controls.
        Application.DoEvents()
    End Sub

    ''' <summary>Clica no botão e devolve o que o programa escreveu no log enquanto isso.</summary>
    Private Function Clica(botao As Button) As String
        ' Records the log size before the click, so only the text written by this click is
        ' returned.
        Dim antes As Integer = If(File.Exists(arquivoLog), CInt(New FileInfo(arquivoLog).Length), 0)
        botao.PerformClick()
        Application.DoEvents()
        If Not File.Exists(arquivoLog) Then Return ""
        Dim bytes() As Byte = File.ReadAllBytes(arquivoLog)
        ' If the log got shorter, the offset is reduced to the new length so GetString does not
        ' read past the end. Example: 100 bytes before and 160 after returns bytes 100 to 159.
        antes = Math.Min(antes, bytes.Length)
        Return Text.Encoding.Default.GetString(bytes, antes, bytes.Length - antes)
    End Function

    <Fact>
    Public Sub ConfiguracaoVaiDoCfgAoEquipamentoEVolta()
        Abre("PortaTCP=3000", "ModoTcp=0", "Volume=5", "MensagemDisplay=BOM DIA", "ModuloBiometrico=G", "NaoTemConfiguracaoCorte=True")
        Assert.Equal("3000", formulario.txtPORTA.Text)
        Assert.Equal("BOM DIA", formulario.txtMSG_DISPLAY.Text)

        ' Port 0 is refused. The message goes to the log, and configuracoes.txt is not created.
        formulario.txtPORTA.Text = "0"
        Assert.Contains("Preencha o campo ""Porta TCP-IP"" corretamente.", Clica(formulario.btnENVIAR))
        Assert.False(File.Exists(Path.Combine(dispositivo, "configuracoes.txt")))

        formulario.txtPORTA.Text = "3000"
        formulario.txtMSG_DISPLAY.Text = "BOA TARDE"
        Assert.Contains("Configurações enviadas com êxito", Clica(formulario.btnENVIAR))
        Assert.Contains("MensagemDisplay=BOA TARDE", File.ReadAllLines(Path.Combine(dispositivo, "configuracoes.txt")))

        formulario.txtMSG_DISPLAY.Text = "BOA NOITE"
        ' Receiving replaces the unsent "BOA NOITE" with the device's "BOA TARDE".
        Assert.Contains("Configurações recebidas com êxito", Clica(formulario.btnRECEBER))
        Assert.Equal("BOA TARDE", formulario.txtMSG_DISPLAY.Text)

        formulario.txtPORTA.Text = "3001"
        ' Concluir hides the form and writes the screen values to the .cfg. This includes port
        ' 3001, which was never sent to the device.
        Clica(formulario.btnCONCLUIR)
        Assert.False(formulario.Visible)
        Dim cfg() As String = File.ReadAllLines(RetornaNomeArquivoConfigs)
        For Each linha As String In {"PortaTCP=3001", "ModoTcp=0", "IpServidor=", "MensagemDisplay=BOA TARDE", "ModuloBiometrico=G",
                                     "NaoTemConfiguracaoCorte=True", "TipoComunicacao=2", "IPEquipamento=127.0.0.1"}
            Assert.Contains(linha, cfg)
        Next
    End Sub

#Region "Usuários"

    ''' <summary>Um Hexa (o único com usuários) com estes usuários (Nome;CPF;Senha;Cartão), todos com todas as permissões.</summary>
    Private Sub AbreUsuarios(ParamArray usuarios() As String)
        ' Six True fields are appended to each user line, so every test user has all permissions.
        File.WriteAllLines(Path.Combine(dispositivo, "usuarios.txt"), usuarios.Select(Function(u) u & ";True;True;True;True;True;True").ToArray)
        ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa
        Abre("PortaTCP=3000", "ModoTcp=0", "Volume=5")
        ' Switches to the users tab, which the user-list buttons act on.
        formulario.tcCONFIGS.SelectedTab = formulario.tabUSUARIOS
        Application.DoEvents()
    End Sub

    Private Function Usuarios() As String()
        ' Keeps only the first four fields (Nome;CPF;Senha;Cartão), so the comparisons ignore the
        ' permission flags.
        Return File.ReadAllLines(Path.Combine(dispositivo, "usuarios.txt")).Select(Function(l) String.Join(";", l.Split(";"c).Take(4))).ToArray
    End Function

    ''' <summary>
    ''' Fills the user panel, confirms it, and returns what the program logged. The card defaults to
    ''' empty.
    ''' </summary>
    Private Function Conclui(nome As String, cpf As String, senha As String, Optional cartao As String = "") As String
        formulario.txtNOME.Text = nome
        formulario.mskCPF.Text = cpf
        formulario.mskSENHA_ACESSO.Text = senha
        formulario.txtCARTAO_MENU.Text = cartao
        Return Clica(formulario.btnUSUARIO_CONCLUIR)
    End Function

    Private Sub Seleciona(linha As Integer)
        ' Setting CurrentCell on the Nome column is how a grid row is selected for Alterar and
        ' Excluir.
        formulario.dgvLISTA_USUARIO.CurrentCell = formulario.dgvLISTA_USUARIO.Rows(linha).Cells("Nome")
    End Sub

    <Fact>
    Public Sub UsuariosSaoIncluidosAlteradosEExcluidos()
        AbreUsuarios("ANA;52998224725;123456;77")
        ' O login do Hexa, ao alcance na aba Comunicação, é o que conecta e vai para o .cfg.
        File.WriteAllLines(Path.Combine(dispositivo, "configuracoes.txt"), {"Usuario=ANA", "SenhaUsuario=123456"})
        ' The password box must lie inside the Comunicação tab's display area, not be hidden off
        ' the visible page.
        Assert.True(formulario.tabCOMUNICACAO.DisplayRectangle.Contains(formulario.txtSENHA_USUARIO.Bounds))
        formulario.txtUSUARIO.Text = "ANA"
        formulario.txtSENHA_USUARIO.Text = "123456"
        Clica(formulario.btnRECEBER_LISTA_USUARIOS)
        Assert.Equal(1, formulario.dgvLISTA_USUARIO.Rows.Count)

        Clica(formulario.btnUSUARIO_INCLUIR)
        ' The card "0088" is stored as "88", without the leading zeros.
        Conclui("BRUNO", "11144477735", "654321", "0088")
        Assert.Equal({"ANA;52998224725;123456;77", "BRUNO;11144477735;654321;88"}, Usuarios)
        Assert.Equal(2, formulario.dgvLISTA_USUARIO.Rows.Count)

        ' Com o mesmo CPF o usuário é alterado; com outro, o antigo é trocado pelo novo.
        Seleciona(1)
        Clica(formulario.btnUSUARIO_ALTERAR)
        ' The CPF is unchanged, so row 1 is rewritten in place with the new name.
        Conclui("CARLOS", "11144477735", "654321", "88")
        Assert.Equal({"ANA;52998224725;123456;77", "CARLOS;11144477735;654321;88"}, Usuarios)
        Seleciona(1)
        Clica(formulario.btnUSUARIO_ALTERAR)
        Conclui("CARLOS", "39053344705", "654321", "88")
        Assert.Equal({"ANA;52998224725;123456;77", "CARLOS;39053344705;654321;88"}, Usuarios)

        ' O modo TCP é o da tela em cada operação: o Servidor de antes não fica.
        formulario.cboMODO_TCP.SelectedIndex = 1
        formulario.txtIP_SERVIDOR.Text = "127.0.0.1"
        Clica(formulario.btnRECEBER_LISTA_USUARIOS)
        ' Receiving the list uses the mode selected on screen. With index 1 the connection becomes
        ' Servidor.
        Assert.Equal(Comunicacao8x.ModoTcp.Servidor, formulario.objPRISMA.ModoComunicacaoTcp)
        formulario.cboMODO_TCP.SelectedIndex = 0

        ' A exclusão pergunta com uma caixa de mensagem própria: o relógio responde "Sim" nela.
        Dim confirma As New Timer With {.Interval = 200}
        AddHandler confirma.Tick, Sub()
                                      For Each botao As Button In Application.OpenForms.Cast(Of Form).SelectMany(Function(f) f.Controls.OfType(Of Button)).ToList
                                          ' "&" is removed to ignore the mnemonic marker. The
                                          ' timer stops before clicking, so the answer is given
                                          ' only once.
                                          If {"Yes", "Sim"}.Contains(botao.Text.Replace("&", "")) Then confirma.Stop() : botao.PerformClick()
                                      Next
                                  End Sub
        Seleciona(0)
        confirma.Start()
        Clica(formulario.btnUSUARIO_EXCLUIR)
        confirma.Dispose()
        Assert.Equal({"CARLOS;39053344705;654321;88"}, Usuarios)
        Assert.Equal(1, formulario.dgvLISTA_USUARIO.Rows.Count)
        ' Exclusion ran after index 0 was selected again, so the mode is back to Cliente.
        Assert.Equal(Comunicacao8x.ModoTcp.Cliente, formulario.objPRISMA.ModoComunicacaoTcp)
        Clica(formulario.btnCONCLUIR)
        ' Concluir writes the login entered on the Comunicação tab to the .cfg.
        Assert.Contains("SenhaUsuario=123456", File.ReadAllLines(RetornaNomeArquivoConfigs))
    End Sub

    <Fact>
    Public Sub UsuarioForaDasRegrasNaoEGravado()
        Dim cadastrados() As String = {"ANA;52998224725;123456;77", "BRUNO;11144477735;654321;"}
        AbreUsuarios(cadastrados)
        ' Nothing is checked against before a list has been received, so including is refused and
        ' the panel stays hidden.
        Assert.Contains("receba a lista de usuários", Clica(formulario.btnUSUARIO_INCLUIR))
        Assert.False(formulario.pnlUSUARIOS.Visible)
        Clica(formulario.btnRECEBER_LISTA_USUARIOS)

        Clica(formulario.btnUSUARIO_INCLUIR)
        Assert.Contains("Preencha o campo ""Nome"" corretamente.", Conclui(" ", "39053344705", "111111"))
        ' Only the last digit differs from the accepted 39053344705, and the CPF is refused.
        Assert.Contains("Preencha o campo ""CPF"" corretamente.", Conclui("CAIO", "39053344704", "111111"))
        Assert.Contains("A senha deve conter 6 caracteres numéricos.", Conclui("CAIO", "39053344705", "11111"))
        ' "000000" has six digits and is still refused.
        Assert.Contains("A senha deve conter 6 caracteres numéricos.", Conclui("CAIO", "39053344705", "000000"))
        Assert.Contains("O cartão deve ter apenas caracteres numéricos.", Conclui("CAIO", "39053344705", "111111", "12A"))
        ' Repetidos na lista recebida: o nome sem acentos, o cartão sem zeros à esquerda.
        Assert.Contains("Já existe um usuário cadastrado com este nome.", Conclui("ÁNA", "39053344705", "111111"))
        ' The punctuation is ignored, so this formatted CPF matches ANA's.
        Assert.Contains("CPF já cadastrado para outro usuário.", Conclui("CAIO", "529.982.247-25", "111111"))
        Assert.Contains("Senha já cadastrada para outro usuário.", Conclui("CAIO", "39053344705", "123456"))
        Assert.Contains("Cartão já cadastrado para outro usuário.", Conclui("CAIO", "39053344705", "111111", "0077"))

        ' Na alteração, só os dos outros usuários contam.
        Seleciona(1)
        Clica(formulario.btnUSUARIO_ALTERAR)
        Assert.Contains("Senha já cadastrada para outro usuário.", Conclui("BRUNO", "11144477735", "123456"))
        ' None of the refused attempts changed the device's users.txt.
        Assert.Equal(cadastrados, Usuarios)

        ' O equipamento guarda no máximo 8 usuários.
        AbreUsuarios(Enumerable.Range(1, 8).Select(Function(i) String.Format("U{0};{0};{0}{0}{0}{0}{0}{0};", i)).ToArray)
        Clica(formulario.btnRECEBER_LISTA_USUARIOS)
        ' With eight users received, Incluir is refused before the panel opens.
        Assert.Contains("O limite máximo de usuários suportado pelo equipamento foi atingido.", Clica(formulario.btnUSUARIO_INCLUIR))
        Assert.False(formulario.pnlUSUARIOS.Visible)
    End Sub

#End Region

End Class
