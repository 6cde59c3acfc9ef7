Imports Galnelia.Com8x

''' <summary>
''' The service's own IDigitais8x over Dados: what a Com8x session reads from or writes to the database's
''' fingerprints. Badges are compared without leading zeros; the device's biometric code is turned into the
''' system's, and system codes 0 and 6 (and null) are one template family.
''' </summary>
Friend Class CadastroDigitais
    Implements IDigitais8x

    ''' <summary>
    ''' Turns the device's biometric code into the code stored in
    ''' funcionarios_digitais.tipo_biometria. Device codes 1 to 6 become 6, 18, 19, 20, 21 and 22,
    ''' and any other code becomes 0. SalvaDigital stores this result, and the lookups filter on it
    ''' through MesmaFamilia.
    ''' </summary>
    Private Function TipoSistema(tipoBiometria As Byte) As Byte
        Select Case tipoBiometria
            Case 1 : Return 6 'Morpho
            Case 2 : Return 18 'LCap
            Case 3 : Return 19 'Biosec
            Case 4 : Return 20 'Futronics
            Case 5 : Return 21 '4500
            Case 6 : Return 22 'Suprema
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Compares a stored tipo_biometria, which may be DBNull, with a system code by late binding.
    ''' Codes 0 and 6 match null, 0 or 6, so device code 1 (system 6) also reads rows saved with 0
    ''' or none. Any other code needs an exact non-null match: 18 matches only 18.
    ''' </summary>
    Private Function MesmaFamilia(valor As Object, tipo As Byte) As Boolean
        If tipo = 0 Or tipo = 6 Then Return IsDBNull(valor) OrElse valor = 0 OrElse valor = 6
        Return Not IsDBNull(valor) AndAlso valor = tipo
    End Function

    ''' <summary>
    ''' funcionarios.id of the badge, or -1.
    ''' </summary>
    Private Function FuncionarioId(d As Dados, matricula As String) As Integer
        ' Only the badge loses its leading zeros, so "000123" finds n_identificador 123 but not
        ' one stored as "0123". The first match wins.
        Using dt As DataTable = d.RetornaTabela("select id, n_identificador from funcionarios", 0)
            For Each dr As DataRow In dt.Rows
                If dr("n_identificador").ToString = TiraZerosEsquerda(matricula) Then Return dr("id")
            Next
        End Using
        Return -1
    End Function

    ''' <summary>
    ''' The employee's fingerprints of the family, ordered by finger.
    ''' </summary>
    Private Function Digitais(d As Dados, matricula As String, tipo As Byte) As DataRow()
        Dim id As Integer = FuncionarioId(d, matricula)
        Using dt As DataTable = d.RetornaTabela("select id, funcionario_id, template, dedo, tipo_biometria from funcionarios_digitais order by dedo", 0)
            ' Rows with a null funcionario_id are skipped before the late-bound comparison with
            ' id. Where keeps the table's order by dedo.
            Return dt.Rows.Cast(Of DataRow).Where(Function(dr) Not IsDBNull(dr("funcionario_id")) AndAlso dr("funcionario_id") = id AndAlso MesmaFamilia(dr("tipo_biometria"), tipo)).ToArray
        End Using
    End Function

    ''' <summary>
    ''' A dedo of &amp;HFF deletes every finger of the family; otherwise only that finger's rows go.
    ''' Each row is deleted by its id with its own Atualiza.
    ''' </summary>
    Private Sub ApagaDigital(matricula As String, dedo As Byte, tipoBiometria As Byte) Implements IDigitais8x.ApagaDigital
        Dim d As New Dados
        Dim bd As Galnelia.DBA.IDBConnection = d.RetornaConexao
        For Each dr As DataRow In Digitais(d, matricula, TipoSistema(tipoBiometria))
            If dedo = &HFF OrElse dr("dedo") = dedo Then
                bd.Inicia_Delete("funcionarios_digitais")
                bd.Insere_Where("id", dr("id"), Galnelia.DBA.TiposCampos.Inteiro, "=")
                bd.Atualiza()
            End If
        Next
    End Sub

    ''' <summary>
    ''' An unknown badge returns False and writes nothing. Otherwise it only inserts, so saving a
    ''' finger twice leaves two rows unless ApagaDigital ran first.
    ''' </summary>
    Private Function SalvaDigital(matricula As String, dedo As Byte, template() As Byte, tipoBiometria As Byte) As Boolean Implements IDigitais8x.SalvaDigital
        Dim d As New Dados
        Dim id As Integer = FuncionarioId(d, matricula)
        If id = -1 Then Return False

        Dim bd As Galnelia.DBA.IDBConnection = d.RetornaConexao
        bd.Inicia_Insert("funcionarios_digitais")
        bd.Insere_Campo("funcionario_id", id, Galnelia.DBA.TiposCampos.Inteiro)
        bd.Insere_Campo("dedo", dedo, Galnelia.DBA.TiposCampos.Inteiro)
        bd.Insere_Campo("template", template, Galnelia.DBA.TiposCampos.Binario)
        bd.Insere_Campo("tipo_biometria", TipoSistema(tipoBiometria), Galnelia.DBA.TiposCampos.Inteiro)
        bd.Atualiza()
        Return True
    End Function

    ''' <summary>
    ''' Gives only template and dedo, in finger order. No match gives an empty table that still has
    ''' both columns.
    ''' </summary>
    Private Function RetornaDigitaisFuncionario(matricula As String, tipoBiometria As Byte) As DataTable Implements IDigitais8x.RetornaDigitaisFuncionario
        Dim tabela As New DataTable
        tabela.Columns.Add("template", GetType(Byte()))
        tabela.Columns.Add("dedo", GetType(Integer))
        For Each dr As DataRow In Digitais(New Dados, matricula, TipoSistema(tipoBiometria))
            tabela.Rows.Add(dr("template"), dr("dedo"))
        Next
        Return tabela
    End Function

End Class
