Imports System.IO
Imports Galnelia.Com8x
Imports Xunit

Public Class DigitaisTestes
    Inherits TesteNoProcesso

    ' Ana (12) tem o dedo 1 do leitor Suprema (22 no sistema) e o dedo 2 de outra família (6);
    ' Bruno (77) é de outro departamento.
    Private ReadOnly banco() As String = {"insert into departamentos (id, descricao) values (1, 'Producao'), (2, 'Escritorio')",
                                          "insert into funcionarios (id, nome, n_identificador, departamento_id) values (1, 'Ana', '12', 1), (2, 'Bruno', '77', 2)",
                                          "insert into funcionarios_digitais (funcionario_id, template, dedo, tipo_biometria) values (1, X'010203', 1, 22), (1, X'07', 2, 6)",
                                          "insert into configs (nome, valor) values ('HenryModeloHamster', '0')"}

    ''' <summary>
    ''' Reads the stored fingerprints straight from the database as "dedo;tipo_biometria;base64",
    ''' ordered by finger, so the assertions do not depend on the form.
    ''' </summary>
    Private Shared Function Digitais(funcionario As Integer) As String()
        Dim tabela As DataTable = New BancoDeDados().RetornaTabela("select dedo, tipo_biometria, template from funcionarios_digitais where funcionario_id = " & funcionario & " order by dedo")
        Return tabela.Rows.Cast(Of DataRow).Select(Function(r) String.Join(";", r!dedo, r!tipo_biometria, Convert.ToBase64String(r!template))).ToArray
    End Function

    ''' <summary>
    ''' Selects exactly the rows whose n_identificador is listed and clears the selection on all
    ''' other rows.
    ''' </summary>
    Private Shared Sub Seleciona(grade As DataGridView, ParamArray identificadores() As String)
        For Each linha As DataGridViewRow In grade.Rows
            linha.Selected = identificadores.Contains(linha.Cells("n_identificador").Value.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Pumps the message loop for up to 20 seconds while waiting for work done on another thread.
    ''' It does not fail by itself; the assertions that follow report a timeout.
    ''' </summary>
    Private Shared Sub Espera(condicao As Func(Of Boolean))
        Dim limite As Date = Now.AddSeconds(20)
        While Not condicao() AndAlso Now < limite
            Application.DoEvents()
        End While
    End Sub

    <Fact>
    Public Sub DigListaEnviaRecebeEApaga()
        CriaBanco(banco)
        PreparaEquipamento("1", "PortaTCP=3000", "ModoTcp=0", "ModuloBiometrico=G")
        Dim memoria As String = Path.Combine(Dispositivo, "digitais.txt")
        ' Each line of the device memory is "badge;finger;base64 template".
        File.WriteAllLines(memoria, {"77;2;CQ==", "555;1;Bw=="})

        Using formulario As New frmDIGITAIS
            formulario.Show()
            Assert.Equal("1", formulario.lblT_LOCAL.Text)
            ' One employee with one finger. Ana's type-6 finger is not counted with this reader
            ' module, and Bruno has no fingerprints.
            Assert.Equal(1, CInt(formulario.dgvLOCAIS.Rows(0).Cells("dedos").Value))

            formulario.btnLISTAR.PerformClick()
            ' "555" comes before "77", so the rows are ordered as text and not in file order.
            ' "555" has no name because no employee carries that badge.
            Assert.Equal({"555|", "77|Bruno"}, formulario.dgvEQUIP.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value))

            Seleciona(formulario.dgvLOCAIS, "12")
            formulario.btnENVIAR.PerformClick()
            ' Sending Ana appends only her finger 1 (type 22) to the memory. Her type-6 finger 2
            ' is not sent.
            Assert.Equal({"77;2;CQ==", "555;1;Bw==", "12;1;AQID"}, File.ReadAllLines(memoria))
            Assert.Equal("3", formulario.lblT_EQUIP.Text)

            Seleciona(formulario.dgvEQUIP, "77", "555")
            formulario.btnRECEBER.PerformClick()
            ' Bruno's finger 2 comes back stored with type 22. The unknown "555" is only logged.
            Assert.Equal({"2;22;CQ=="}, Digitais(2))
            Assert.Equal("2", formulario.lblT_LOCAL.Text)
            Assert.Contains("Funcionário '555' não encontrado no banco de dados", LogDoTeste())

            ' O filtro por departamento.
            formulario.btnFILTRAR.PerformClick()
            formulario.chkATIVAR_FILTRO_DEPARTAMENTOS.Checked = True
            ' Checking the second department in the list leaves only Bruno in the local grid.
            formulario.lstDEPARTAMENTOS.SetItemChecked(1, True)
            formulario.btnFECHAR.PerformClick()
            Assert.Equal("Bruno", formulario.dgvLOCAIS.Rows.Cast(Of DataGridViewRow).Single.Cells("nome").Value)

            Seleciona(formulario.dgvEQUIP, "12")
            formulario.btnAPAGAR_EQUIP.PerformClick()
            ' Deleting badge "12" on the equipment removes the line that was sent earlier.
            Assert.Equal({"77;2;CQ==", "555;1;Bw=="}, File.ReadAllLines(memoria))
            Assert.Equal("2", formulario.lblT_EQUIP.Text)

            ' Um erro na thread da comunicação vira a mensagem do programa.
            Call New BancoDeDados().RetornaTabela("drop table funcionarios_digitais")
            Seleciona(formulario.dgvLOCAIS, "77")
            formulario.btnENVIAR.PerformClick()
            Assert.Contains("Houve um erro desconhecido durante a comunicação", LogDoTeste())
        End Using
    End Sub

    <Fact>
    Public Sub EnvDigEDelDigTratamAsDigitaisDeUmFuncionario()
        CriaBanco(banco)
        Dim programa As New Programa("PortaTCP=3000", "ModuloBiometrico=G")
        ' The argument before "data" is the employee id. Employee 1 is Ana, and employee 2 is
        ' Bruno, who has no fingerprints in the database.
        Dim memoria As String = Path.Combine(programa.Dispositivo, "digitais.txt")
        File.WriteAllLines(memoria, {"77;2;CQ=="})

        ' A palavra "data" depois do funcionário faz as mensagens irem para o log.
        Assert.Contains("Digitais atualizadas com êxito", programa.Executa("env_dig 2 1 127.0.0.1 1 data"))
        Assert.Equal({"77;2;CQ==", "12;1;AQID"}, File.ReadAllLines(memoria))
        Assert.Contains("Não há digitais cadastradas para este funcionário", programa.Executa("env_dig 2 1 127.0.0.1 2 data"))
        ' del_dig for employee 2 removes Bruno's "77" line, and Ana's line remains.
        Assert.Contains("Digitais excluídas com êxito", programa.Executa("del_dig 2 1 127.0.0.1 2 data"))
        Assert.Equal({"12;1;AQID"}, File.ReadAllLines(memoria))
    End Sub

    <Fact>
    Public Sub CadDigCadastraPelosDoisLeitoresComAMelhorQualidade()
        CriaBanco(banco)
        PreparaEquipamento("1", "ModuloBiometrico=G")
        ' Employee 2, Bruno, is the one being enrolled, as lblNOME shows.
        FuncionarioIDBio = 2
        ConfiguracaoCadastroDigitais = New ConfiguracoesCadastroDigitais With {.QualidadeMinima = 40, .MinimoDigitais = 2}
        Dim amostras As String = Path.Combine(Path.GetDirectoryName(Dispositivo), "scanner", "amostra.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(amostras))
        ' Each line is "quality;base64 template". The captures below use 50, 30 (refused), 80 and
        ' 90.
        File.WriteAllLines(amostras, {"50;AQID", "30;AQID", "80;AQID", "90;AQID"})

        Using formulario As New frmFUNCIONARIO_DIGITAIS
            formulario.Show()
            ' Reads the form's private capture list and best template by name, so renaming those
            ' fields breaks these lambdas.
            Dim capturas = Function() CType(Campo(formulario, "_templates"), List(Of Comunicacao8x.TemplateScanner)).Count
            Dim melhor = Function() CType(Campo(formulario, "_melhorTemplate"), Comunicacao8x.TemplateScanner).Qualidade
            ' BioMini Adv: a captura espera o dedo numa thread, e só então o botão volta.
            Dim capturaAdv = Sub(esperadas As Integer)
                                 formulario.cmdCAPTURAR.PerformClick()
                                 Assert.False(formulario.cmdCAPTURAR.Enabled)
                                 ' The capture runs on another thread. The wait ends only when the
                                 ' expected count is reached and the button is enabled again.
                                 Espera(Function() capturas() = esperadas AndAlso formulario.cmdCAPTURAR.Enabled)
                             End Sub
            Assert.Equal("Bruno", formulario.lblNOME.Text)

            ' Leitor Suprema (HenryModeloHamster 0): uma amostra por captura.
            formulario.btnINCLUIR.PerformClick()
            formulario.cmdCAPTURAR.PerformClick()
            formulario.cmdCAP_OK.PerformClick()
            ' One accepted capture (quality 50) is fewer than MinimoDigitais = 2, so saving is
            ' refused.
            Assert.Contains("É necessário capturar 2 imagens para o cadastro", LogDoTeste())
            formulario.cmdCAPTURAR.PerformClick()
            Assert.Contains("A qualidade da digital (30) é menor que a mínima (40)", LogDoTeste())
            formulario.cmdCAPTURAR.PerformClick()
            Assert.Equal(80, melhor())
            ' Apagada a melhor, a melhor é a das que ficam.
            formulario.cmdCAPTURAR.PerformClick()
            formulario.btnAPAGAR_ULTIMA.PerformClick()
            ' Deleting the 90 capture makes the form recompute the best template from the captures
            ' that remain, which is 80 again.
            Assert.Equal(80, melhor())
            formulario.cmdCAP_OK.PerformClick()
            ' A single row is saved for finger 0 with type 22, taken from the best capture.
            Assert.Equal({"0;22;AQID"}, Digitais(2))

            ' BioMini Adv (1): duas amostras do mesmo dedo por captura, numa thread.
            Call New BancoDeDados().RetornaTabela("update configs set valor = '1' where nome = 'HenryModeloHamster'")
            ' Eight samples at quality 70. Each capture here takes two of them.
            File.WriteAllLines(amostras, Enumerable.Repeat("70;BAU=", 8))
            formulario.btnINCLUIR.PerformClick()
            capturaAdv(1)
            capturaAdv(2)
            formulario.btnAPAGAR_ULTIMA.PerformClick()
            Assert.Equal(1, capturas())
            formulario.btnAPAGAR_TODAS.PerformClick()
            Assert.Equal(0, capturas())
            capturaAdv(1)
            capturaAdv(2)
            formulario.cmdCAP_OK.PerformClick()
            ' The second enrollment becomes finger 1, and the grid now lists both fingers.
            Assert.Equal({"0;22;AQID", "1;22;BAU="}, Digitais(2))
            Assert.Equal(2, formulario.dgvGRADE.Rows.Count)

            ' Excluir a última e depois todas.
            formulario.btnEXCLUIR.PerformClick()
            ' By default Excluir removes only the last finger, finger 1.
            formulario.btnEXC_OK.PerformClick()
            Assert.Equal({"0;22;AQID"}, Digitais(2))
            formulario.btnEXCLUIR.PerformClick()
            formulario.optEXC_TODAS.Checked = True
            formulario.btnEXC_OK.PerformClick()
            Assert.Empty(Digitais(2))

            ' A face alterada continua face (10).
            Call New BancoDeDados().RetornaTabela("insert into funcionarios_digitais (funcionario_id, template, dedo, tipo_biometria) values (2, X'07', 10, 22)")
            ' The row was inserted directly in the database, so the private grid refresh is called
            ' by name to load it.
            Chama(formulario, "Atualiza_Grade")
            formulario.dgvGRADE.CurrentCell = formulario.dgvGRADE.Rows(0).Cells("dedo_nome")
            formulario.btnALTERAR.PerformClick()
            ' Four samples are enough for the two captures of two samples each.
            File.WriteAllLines(amostras, Enumerable.Repeat("70;BAU=", 4))
            capturaAdv(1)
            capturaAdv(2)
            formulario.cmdCAP_OK.PerformClick()
            Assert.Equal({"10;22;BAU="}, Digitais(2))
        End Using
    End Sub

End Class
