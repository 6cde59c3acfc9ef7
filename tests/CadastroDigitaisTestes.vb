Imports Galnelia.Com8x
Imports Xunit
Imports ComunicacaoPrisma.CadastroDigitais

Public Class CadastroDigitaisTestes

    Private ReadOnly cadastro As New CadastroDigitais

    Public Sub New()
        ' Seeds the database for every test. xUnit builds a new instance per test, so each test
        ' starts from these two departments and three employees. Employee 3 is marked invisivel
        ' and sits in department 1, so the maintenance test can show that hidden employees are
        ' left out of the counts.
        CriaBanco("insert into departamentos (id, descricao) values (1, 'Producao'), (2, 'Escritorio')",
                  "insert into funcionarios (id, nome, n_identificador, invisivel, departamento_id) values (1, 'Ana', '123', 0, 1), (2, 'Bruno', '77', 0, 2), (3, 'Oculto', '9', 1, 1)")
    End Sub

    ''' <summary>
    ''' Builds a fingerprint with the fixed template {1, 2, 3}, so the test can compare what is read
    ''' back against that exact byte array.
    ''' </summary>
    Private Function Digital(funcionario As Integer, dedo As TiposDeDedos, tipo As TiposBiometrias) As stDigital
        Return New stDigital With {.FuncionarioID = funcionario, .Dedo = dedo, .TipoBiometria = tipo, .Template = New Byte() {1, 2, 3}}
    End Function

    <Fact>
    Public Sub DigitalEIncluidaAlteradaEExcluida()
        Dim primeira As stDigital = Digital(1, TiposDeDedos.IndicadorDireito, TiposBiometrias.PrimmeArgos)
        ' The same structure is read again after the call, so IncluirDigital must write the
        ' generated ID back into the argument it was given.
        Assert.Equal(ResultadoGravacaoDigital.OK, cadastro.IncluirDigital(primeira))
        ' O id novo volta na própria estrutura.
        Dim id As Integer = primeira.ID

        ' 0 e 6 são uma família: o mesmo dedo não entra de novo; outra família entra.
        Assert.Equal(ResultadoGravacaoDigital.DigitalJaExiste, cadastro.IncluirDigital(Digital(1, TiposDeDedos.IndicadorDireito, TiposBiometrias.Henry7x)))
        ' After this line employee 1 has two rows. Only the first one is deleted at the end of the
        ' test, so the F1000 row stays in place.
        Assert.Equal(ResultadoGravacaoDigital.OK, cadastro.IncluirDigital(Digital(1, TiposDeDedos.IndicadorDireito, TiposBiometrias.F1000)))

        Dim lida As New stDigital
        ' LocalizarDigital reports success through its Boolean result and fills lida with the
        ' stored row, including the template bytes.
        Assert.True(cadastro.LocalizarDigital(id, lida))
        Assert.Equal(New Byte() {1, 2, 3}, lida.Template)

        lida.Dedo = TiposDeDedos.MedioDireito
        ' Only the finger is changed before saving. The second lookup proves that AlterarDigital
        ' wrote the row back under the same id.
        Assert.Equal(ResultadoGravacaoDigital.OK, cadastro.AlterarDigital(id, lida))
        Assert.True(cadastro.LocalizarDigital(id, lida))
        Assert.Equal(TiposDeDedos.MedioDireito, lida.Dedo)
        ' Id 999 was never created, so the update reports RegistroNaoEncontrado instead of
        ' inserting a new row.
        Assert.Equal(ResultadoGravacaoDigital.RegistroNaoEncontrado, cadastro.AlterarDigital(999, lida))

        Assert.Equal(ResultadoExclusaoDigital.OK, cadastro.ExcluirDigital(id))
        ' Deleting the same id twice is not an error that throws. The second call returns
        ' RegistroNaoEncontrado, and after that the lookup returns False.
        Assert.Equal(ResultadoExclusaoDigital.RegistroNaoEncontrado, cadastro.ExcluirDigital(id))
        Assert.False(cadastro.LocalizarDigital(id, lida))
    End Sub

    <Fact>
    Public Sub EquipamentoLeGravaEApagaPelaFamiliaDaBiometria()
        ' Through the IDigitais8x interface, fingerprints are addressed by the badge text
        ' (n_identificador) instead of the employee id.
        Dim digitais As IDigitais8x = cadastro
        Dim morpho As Byte = Comunicacao8x.TipoBiometria.Morpho     ' 6 no sistema
        Dim suprema As Byte = Comunicacao8x.TipoBiometria.Suprema   ' 22 no sistema

        ' O crachá do equipamento pode vir com zeros à esquerda.
        Assert.True(digitais.SalvaDigital("000123", 1, New Byte() {9}, morpho))
        ' "123" and "000123" both reach Ana, employee 1. Her Suprema-family fingerprint is stored
        ' as finger 2.
        Assert.True(digitais.SalvaDigital("123", 2, New Byte() {8}, suprema))
        ' No employee has badge "555", so SalvaDigital returns False.
        Assert.False(digitais.SalvaDigital("555", 1, New Byte() {7}, morpho))
        cadastro.IncluirDigital(New stDigital With {.FuncionarioID = 1, .Dedo = 3, .Template = New Byte() {6}, .TipoBiometria = TiposBiometrias.Henry7x})

        ' With SemBiometria the query returns fingers 1 and 3 ordered by finger. These are the
        ' Morpho row and the Henry7x row. Ana's Suprema finger 2 is not included.
        Dim familia As DataTable = digitais.RetornaDigitaisFuncionario("123", Comunicacao8x.TipoBiometria.SemBiometria)
        Assert.Equal({1, 3}, familia.Rows.Cast(Of DataRow).Select(Function(r) CInt(r!dedo)).ToArray)
        Assert.Equal(New Byte() {9}, familia.Rows(0)!template)
        ' "0123" still matches badge "123", and the Suprema filter returns only the finger 2 row.
        Assert.Equal(1, digitais.RetornaDigitaisFuncionario("0123", suprema).Rows.Count)

        ' Finger 255 clears every Morpho-family row of the employee. The Suprema row is not
        ' affected.
        digitais.ApagaDigital("123", 255, morpho)
        Assert.Equal(0, digitais.RetornaDigitaisFuncionario("123", morpho).Rows.Count)
        Assert.Equal(1, digitais.RetornaDigitaisFuncionario("123", suprema).Rows.Count)
        ' There is no Suprema row for finger 1, so this call deletes nothing. Only the call for
        ' finger 2 empties that family.
        digitais.ApagaDigital("123", 1, suprema)
        Assert.Equal(1, digitais.RetornaDigitaisFuncionario("123", suprema).Rows.Count)
        digitais.ApagaDigital("123", 2, suprema)
        Assert.Equal(0, digitais.RetornaDigitaisFuncionario("123", suprema).Rows.Count)
    End Sub

    <Fact>
    Public Sub ManutencaoContaDedosPorFuncionarioVisivelEDepartamento()
        ' Gives one PrimmeArgos thumb to all three employees, including the invisible one.
        For Each f In {1, 2, 3}
            cadastro.IncluirDigital(Digital(f, TiposDeDedos.PolegarDireito, TiposBiometrias.PrimmeArgos))
        Next
        cadastro.IncluirDigital(Digital(1, TiposDeDedos.PolegarEsquerdo, TiposBiometrias.PrimmeArgos))
        cadastro.IncluirDigital(Digital(2, TiposDeDedos.PolegarEsquerdo, TiposBiometrias.F1000))

        ' An empty department list means no filter. Ana counts 2 fingers. Bruno counts 1, because
        ' his F1000 thumb is not in the Morpho count. Oculto does not appear.
        Dim todos As DataTable = cadastro.RetornaDadosManutencaoDigitais(Comunicacao8x.TipoBiometria.Morpho, New List(Of Integer))
        Assert.Equal({"123", "77"}, todos.Rows.Cast(Of DataRow).Select(Function(r) CStr(r!n_identificador)).ToArray)
        Assert.Equal(2, CInt(todos.Rows(0)!dedos))
        Assert.Equal(1, CInt(todos.Rows(1)!dedos))

        ' The list {2} restricts the result to department 2, which leaves only Bruno.
        Dim escritorio As DataTable = cadastro.RetornaDadosManutencaoDigitais(Comunicacao8x.TipoBiometria.Morpho, New List(Of Integer) From {2})
        Assert.Equal("Bruno", escritorio.Rows.Cast(Of DataRow).Single!nome)
    End Sub

End Class
