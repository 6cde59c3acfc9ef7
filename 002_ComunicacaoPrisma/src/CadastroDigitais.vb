' Stores, finds, changes and deletes fingerprint templates in the funcionarios_digitais table. It
' serves two kinds of caller: the public methods used elsewhere in the program, and the
' IDigitais8x members, which first find the employee by matricula (n_identificador). Each method
' gets its own connection from a new BancoDeDados and builds its SQL as text. It then either reads
' a DataTable or writes through the Inicia_Insert/Inicia_Update/Inicia_Delete, Insere_Campo,
' Insere_Where and Atualiza sequence. Every query that filters by biometry type treats
' PrimmeArgos, Henry7x and a null tipo_biometria as one family, through EhBiometriaSuprema and
' RetornaFiltro8x7x.
Imports Galnelia.Com8x
Imports System.Text

Public Class CadastroDigitais
    Implements IDigitais8x

#Region "Tipo Biometria"
    ''' <summary>
    ''' The values are implicit, running from 0 (MinimoDireito) to 10 (Face), and are saved as a
    ''' byte in the dedo column, so reordering members changes the meaning of stored rows.
    ''' </summary>
    Public Enum TiposDeDedos
        MinimoDireito
        AnelarDireito
        MedioDireito
        IndicadorDireito
        PolegarDireito

        PolegarEsquerdo
        IndicacorEsquerdo
        MedioEsquerdo
        AnelarEsquerdo
        MinimoEsquerdo
        Face
    End Enum

    ''' <summary>
    ''' These values are written as-is to tipo_biometria and compared in SQL, so they must not be
    ''' renumbered.
    ''' </summary>
    Public Enum TiposBiometrias As Byte
        Henry7x = 0
        PrimmeArgos = 6
        Lumidgm = 18
        B1000 = 19
        FPC2020 = 20
        Verde = 21
        F1000 = 22
    End Enum

    ''' <summary>
    ''' Indica o tipo de updada da digital
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ResultadoGravacaoDigital As Byte
        ''' <summary>
        ''' IncluirDigital returns OK or DigitalJaExiste, and AlterarDigital returns OK or
        ''' RegistroNaoEncontrado.
        ''' </summary>
        OK = 0
        DigitalJaExiste = 1
        TemplateCodigoCaracsInvalidos = 2
        RegistroNaoEncontrado = 3
    End Enum

    ''' <summary>
    ''' Returned by ExcluirDigital, based on whether the delete touched any row.
    ''' </summary>
    Public Enum ResultadoExclusaoDigital As Byte
        OK = 0
        RegistroNaoEncontrado = 1
    End Enum

    ''' <summary>
    ''' Dados de uma digital
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure stDigital
        ''' <summary>
        ''' A FuncionarioID of 0 means no employee: IncluirDigital then omits the column, and
        ''' AlterarDigital writes null.
        ''' </summary>
        Public ID As Integer
        Public FuncionarioID As Integer
        Public Template() As Byte
        Public Dedo As TiposDeDedos
        Public Master As Boolean
        Public TipoBiometria As TiposBiometrias
    End Structure

    ''' <summary>
    ''' Reads one row by ID into DadosDigital and returns True. When no row matches it returns False
    ''' and leaves DadosDigital exactly as the caller passed it.
    ''' </summary>
    Public Function LocalizarDigital(ByVal DigitalID As Integer, ByRef DadosDigital As stDigital) As Boolean
        Try
            Dim db As New BancoDeDados
            Dim Tabela As DataTable

            Tabela = db.RetornaConexao.RetornaTabela("SELECT * FROM funcionarios_digitais WHERE ID = " & DigitalID, 0)

            ' Rows.Count is converted to Boolean, so any non-zero count counts as found.
            If Tabela.Rows.Count Then
                LoadData(Tabela.Rows(0), DadosDigital)
                Tabela.Dispose()

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' True only for PrimmeArgos (6) and Henry7x (0), the two types that share fingerprints in
    ''' every filter of this class.
    ''' </summary>
    Private Function EhBiometriaSuprema(biometria As Byte) As Boolean
        Return (biometria = TiposBiometrias.PrimmeArgos Or biometria = TiposBiometrias.Henry7x)
    End Function

    ''' <summary>
    ''' Gives the other member of the 0/6 pair: 6 returns 0, and any other value returns 6. Callers
    ''' use it only after EhBiometriaSuprema is true, so the input is always 0 or 6.
    ''' </summary>
    Private Function RetornaFiltro8x7x(biometria As Byte) As Byte
        If biometria = TiposBiometrias.PrimmeArgos Then Return TiposBiometrias.Henry7x
        Return TiposBiometrias.PrimmeArgos
    End Function

    ''' <summary>
    ''' Copies the row into Data by column name, with no value checks beyond the two null tests.
    ''' </summary>
    Private Sub LoadData(ByRef linha As DataRow, ByRef Data As stDigital)
        With linha
            Data.ID = CInt(.Item("id"))
            ' A null funcionario_id leaves Data.FuncionarioID at whatever value it already had.
            If Not IsDBNull(linha("funcionario_id")) Then Data.FuncionarioID = CInt(.Item("funcionario_id"))
            Data.Template = .Item("template")
            Data.Dedo = CInt(.Item("dedo"))
            Data.Master = CBool(.Item("master"))
            ' A null tipo_biometria leaves the field unchanged, which for a fresh structure is
            ' Henry7x (0).
            If Not IsDBNull(linha("tipo_biometria")) Then Data.TipoBiometria = linha("tipo_biometria")
        End With
    End Sub

    ''' <summary>
    ''' First checks that no fingerprint exists for the same employee, finger and biometry family,
    ''' then inserts. The new ID is written back into DadosDigital, which is why it is passed ByRef.
    ''' </summary>
    Public Function IncluirDigital(ByRef DadosDigital As stDigital) As ResultadoGravacaoDigital
        Try
            Dim db As New BancoDeDados
            Dim dbConnection As Secullum.DBA.IDBConnection = db.RetornaConexao

            'Verifica se a  digital nao existe no banco
            Dim SQL As New StringBuilder
            SQL.Length = 0
            SQL.Append(String.Format("SELECT ID FROM funcionarios_digitais WHERE dedo = {0}", CByte(DadosDigital.Dedo).ToString))
            SQL.Append(String.Format(" and funcionario_id = {0}", DadosDigital.FuncionarioID.ToString))

            ' Example: TipoBiometria 6, Dedo 4, FuncionarioID 15 builds "... dedo = 4 and
            ' funcionario_id = 15 and(tipo_biometria is null or tipo_biometria = 6 Or
            ' tipo_biometria = 0)", so a stored Henry7x print blocks a PrimmeArgos one for the
            ' same finger.
            If EhBiometriaSuprema(DadosDigital.TipoBiometria) Then
                SQL.Append(" and(tipo_biometria is null or ")
                SQL.Append(String.Format("tipo_biometria = {0} Or ", CByte(DadosDigital.TipoBiometria)))
                SQL.Append(String.Format("tipo_biometria = {0})", RetornaFiltro8x7x(DadosDigital.TipoBiometria)))

            Else
                SQL.Append(String.Format(" And tipo_biometria = {0}", CByte(DadosDigital.TipoBiometria)))
            End If

            ' On a match nothing is written and the caller gets DigitalJaExiste.
            If dbConnection.TemRegistros(SQL.ToString, 0) Then
                Return ResultadoGravacaoDigital.DigitalJaExiste
            End If

            dbConnection.Inicia_Insert("funcionarios_digitais")

            ' With FuncionarioID 0 the column is left out of the insert entirely.
            If DadosDigital.FuncionarioID <> 0 Then
                dbConnection.Insere_Campo("funcionario_id", DadosDigital.FuncionarioID, Secullum.DBA.TiposCampos.Inteiro)
            End If

            ' template_codigo is always stored as null; only the binary template is kept.
            dbConnection.Insere_Campo("template_codigo", DBNull.Value, Secullum.DBA.TiposCampos.TextoComTam)
            dbConnection.Insere_Campo("template", DadosDigital.Template, Secullum.DBA.TiposCampos.Binario)
            dbConnection.Insere_Campo("tipo_biometria", CByte(DadosDigital.TipoBiometria), Secullum.DBA.TiposCampos.Inteiro)
            dbConnection.Insere_Campo("dedo", CByte(DadosDigital.Dedo), Secullum.DBA.TiposCampos.Inteiro)
            dbConnection.Insere_Campo("master", DadosDigital.Master, Secullum.DBA.TiposCampos.Logico)
            dbConnection.Atualiza()

            ' Takes the highest id in the table right after the insert and treats it as the new
            ' row's ID.
            DadosDigital.ID = RetornaID()

            Return ResultadoGravacaoDigital.OK
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the id from the first row of a query ordered by id descending, or 0 when the table
    ''' is empty.
    ''' </summary>
    Function RetornaID() As Integer
        'Retorna o ultimo código de digital inserido com sucesso
        Try
            Dim ID As Integer = 0
            Dim Tabela As DataTable
            Dim db As New BancoDeDados

            Tabela = db.RetornaConexao().RetornaTabela("Select id from funcionarios_digitais order by id desc", 1)

            If Tabela.Rows.Count Then
                ID = CInt(Tabela.Rows(0).Item(0))
            End If
            Tabela.Dispose()

            Return ID
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike IncluirDigital, this does no duplicate check; it only confirms that DigitalID exists
    ''' before overwriting every column.
    ''' </summary>
    Public Function AlterarDigital(ByVal DigitalID As Integer, ByVal DadosDigital As stDigital) As ResultadoGravacaoDigital
        Try
            Dim db As New BancoDeDados
            Dim dbConnection As Secullum.DBA.IDBConnection = db.RetornaConexao

            'Verifica se a digital que será alterada existe
            Dim SQL As New StringBuilder
            SQL.Append("Select ID FROM funcionarios_digitais WHERE ID = ")
            SQL.Append(DigitalID)

            ' Starts at the enum default OK (0) and changes only when the row is missing, which is
            ' what the following If tests.
            Dim CodigoErro As ResultadoGravacaoDigital
            If Not dbConnection.TemRegistros(SQL.ToString, 0) Then CodigoErro = ResultadoGravacaoDigital.RegistroNaoEncontrado

            If CodigoErro = ResultadoGravacaoDigital.OK Then
                dbConnection.Inicia_Update("funcionarios_digitais")

                ' Passing FuncionarioID 0 detaches the fingerprint from any employee by writing
                ' null.
                If DadosDigital.FuncionarioID = 0 Then
                    dbConnection.Insere_Campo("funcionario_id", DBNull.Value, Secullum.DBA.TiposCampos.Inteiro)
                Else
                    dbConnection.Insere_Campo("funcionario_id", DadosDigital.FuncionarioID, Secullum.DBA.TiposCampos.Inteiro)
                End If

                dbConnection.Insere_Campo("template_codigo", DBNull.Value, Secullum.DBA.TiposCampos.TextoComTam)
                dbConnection.Insere_Campo("template", DadosDigital.Template, Secullum.DBA.TiposCampos.Binario)
                dbConnection.Insere_Campo("tipo_biometria", CByte(DadosDigital.TipoBiometria), Secullum.DBA.TiposCampos.Inteiro)
                dbConnection.Insere_Campo("dedo", CByte(DadosDigital.Dedo), Secullum.DBA.TiposCampos.Inteiro)
                dbConnection.Insere_Campo("master", DadosDigital.Master, Secullum.DBA.TiposCampos.Logico)

                ' The where clause must be added before Atualiza, so that only the row with this
                ' id is updated.
                dbConnection.Insere_Where("id", DigitalID, Secullum.DBA.TiposCampos.Inteiro, "=")
                dbConnection.Atualiza()

                CodigoErro = ResultadoGravacaoDigital.OK
            End If

            Return CodigoErro
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Deletes by id and maps the value Atualiza returns: 0 gives RegistroNaoEncontrado, anything
    ''' else gives OK.
    ''' </summary>
    Public Function ExcluirDigital(ByVal DigitalID As Integer) As ResultadoExclusaoDigital
        'Declaração
        Dim db As New BancoDeDados
        Dim dbConnection As Secullum.DBA.IDBConnection = db.RetornaConexao

        Try
            'Gera e executa o Delete
            dbConnection.Inicia_Delete("funcionarios_digitais")
            dbConnection.Insere_Where("id", DigitalID, Secullum.DBA.TiposCampos.Inteiro, "=")

            If dbConnection.Atualiza() = 0 Then
                Return ResultadoExclusaoDigital.RegistroNaoEncontrado
            End If

            Return ResultadoExclusaoDigital.OK  'Exclusão com Sucesso
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' If no employee matches the matricula, nothing is deleted. The matricula goes through
    ''' TiraZerosEsquerda, and its single quotes are doubled before it is embedded in SQL.
    ''' </summary>
    Private Sub ApagaDigital(ByVal matricula As String, ByVal dedo As Byte, ByVal tipoBiometria As Byte) Implements IDigitais8x.ApagaDigital
        Dim db As New BancoDeDados
        Dim dbConnection As Secullum.DBA.IDBConnection = db.RetornaConexao

        Dim tabela As DataTable = dbConnection.RetornaTabela($"Select id from funcionarios where n_identificador = '{Replace(TiraZerosEsquerda(matricula), "'", "''")}'", 0)

        If tabela.Rows.Count Then
            Dim funcionario_id As Integer = tabela.Rows(0)!id

            Dim biometria As Byte = ConverterTipoBiometriaEquipamentoSistema(tipoBiometria)

            Dim sql As New StringBuilder
            sql.Append($"DELETE FROM funcionarios_digitais WHERE funcionario_id = {funcionario_id}")

            ' A dedo of &HFF (255) removes every finger of the employee; any other value removes
            ' only that finger.
            If dedo <> &HFF Then
                sql.Append($" AND dedo = {dedo}")
            End If

            'Criando o Where e a Clausula SQL com o Parametro da Biometria
            sql.Append($" AND (tipo_biometria = {biometria}")

            'Caso seja a biometria da suprema, adiciona a sql filtro com diferentes valores da digital 
            If (EhBiometriaSuprema(biometria)) Then
                'Coloquei == nulo, pois Digital no metodo de incluir pode ser salva como nulo
                sql.Append($" OR tipo_biometria IS NULL OR tipo_biometria = {RetornaFiltro8x7x(biometria)}")
            End If

            ' Closes the parenthesis opened before the optional OR terms, so both branches yield
            ' valid SQL.
            sql.Append(")")

            ' The DELETE is run through RetornaTabela, and its result is discarded.
            dbConnection.RetornaTabela(sql.ToString, 0)

        End If
    End Sub

    ''' <summary>
    ''' Returns False when the matricula matches no employee. Otherwise it inserts without a
    ''' duplicate check and without setting master or template_codigo.
    ''' </summary>
    Private Function SalvaDigital(ByVal matricula As String, ByVal dedo As Byte, ByVal template() As Byte, ByVal tipoBiometria As Byte) As Boolean Implements IDigitais8x.SalvaDigital
        Dim db As New BancoDeDados
        Dim dbConnection As Secullum.DBA.IDBConnection = db.RetornaConexao

        Dim tabela As DataTable = dbConnection.RetornaTabela($"select id from funcionarios where n_identificador = '{Replace(TiraZerosEsquerda(matricula), "'", "''")}'", 0)

        If tabela.Rows.Count = 0 Then
            Return False
        Else
            Dim funcionario_id As Integer = tabela.Rows(0)!id

            dbConnection.Inicia_Insert("funcionarios_digitais")
            dbConnection.Insere_Campo("funcionario_id", funcionario_id, Secullum.DBA.TiposCampos.Inteiro)
            dbConnection.Insere_Campo("dedo", dedo, Secullum.DBA.TiposCampos.Inteiro)
            dbConnection.Insere_Campo("template", template, Secullum.DBA.TiposCampos.Binario)
            dbConnection.Insere_Campo("tipo_biometria", ConverterTipoBiometriaEquipamentoSistema(tipoBiometria), Secullum.DBA.TiposCampos.Inteiro)
            dbConnection.Atualiza()

            Return True
        End If
    End Function

    ''' <summary>
    ''' If the employee is not found, funcionario_id stays 0 and the query filters on funcionario_id
    ''' = 0. Rows come back ordered by dedo.
    ''' </summary>
    Private Function RetornaDigitaisFuncionario(ByVal matricula As String, ByVal tipoBiometria As Byte) As DataTable Implements IDigitais8x.RetornaDigitaisFuncionario
        Dim db As New BancoDeDados
        Dim dbConnection As Secullum.DBA.IDBConnection = db.RetornaConexao
        Dim tipo_biometria As Byte = ConverterTipoBiometriaEquipamentoSistema(tipoBiometria)

        Dim funcionario_id As Integer = 0
        Dim tabela As DataTable = dbConnection.RetornaTabela($"select id from funcionarios where n_identificador = '{Replace(TiraZerosEsquerda(matricula), "'", "''")}'", 0)
        If tabela.Rows.Count > 0 Then funcionario_id = tabela.Rows(0)!id

        Dim sql As New StringBuilder
        sql.Append($"select template, dedo from funcionarios_digitais where funcionario_id = {funcionario_id}")
        If (EhBiometriaSuprema(tipo_biometria)) Then
            sql.Append(" and(tipo_biometria is null or ")
            sql.Append($"tipo_biometria = {tipo_biometria} or tipo_biometria = {RetornaFiltro8x7x(tipo_biometria)}) order by dedo")
        Else
            sql.Append($" and tipo_biometria = {tipo_biometria} order by dedo")
        End If

        Return dbConnection.RetornaTabela(sql.ToString, 0)
    End Function

    ''' <summary>
    ''' Retorna a lista de digitais que serão trabalhadas nesse modulo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RetornaDadosFuncionarioDigitais(tipoBiometria As Byte) As DataTable
        ' The employee comes from the shared modPRINCIPAL.FuncionarioIDBio, which must be set
        ' before this call. The query returns template_codigo, not the binary template.
        Dim tipo_biometria As Byte = ConverterTipoBiometriaEquipamentoSistema(tipoBiometria)

        Dim db As New BancoDeDados
        Dim SQL As New StringBuilder
        SQL.Append("SELECT ID, template_codigo, dedo, tipo_biometria FROM funcionarios_digitais ")
        SQL.Append($"WHERE funcionario_id = {modPRINCIPAL.FuncionarioIDBio}")

        If (EhBiometriaSuprema(tipo_biometria)) Then
            SQL.Append(" and(tipo_biometria is null or ")
            SQL.Append($"tipo_biometria = {tipo_biometria} or tipo_biometria = {RetornaFiltro8x7x(tipo_biometria)}) order by dedo")
        Else
            SQL.Append($" and tipo_biometria = {tipo_biometria} order by dedo")
        End If

        ' This query runs through BancoDeDados.RetornaTabela directly, not through a connection as
        ' the other methods do.
        Return db.RetornaTabela(SQL.ToString)
    End Function

    ''' <summary>
    ''' Lists one row per employee: how many fingerprints they have in the chosen biometry family,
    ''' plus their identifier and name. Only employees that are not invisible are listed, optionally
    ''' limited to the given departments.
    ''' </summary>
    Public Function RetornaDadosManutencaoDigitais(tipoBiometria As Byte, departamentosId As List(Of Integer)) As DataTable
        Dim SQL As New StringBuilder
        Dim db As Secullum.DBA.IDBConnection = New BancoDeDados().RetornaConexao()

        Dim tipo_biometria As Byte = ConverterTipoBiometriaEquipamentoSistema(tipoBiometria)

        SQL.Append("select fd.funcionario_id, f.n_identificador, f.nome, fd.dedos ")
        SQL.Append("from (select funcionario_id, COUNT(dedo) as dedos from funcionarios_digitais ")
        ' The opening parenthesis written in either branch is closed by the next Append, so both
        ' branches must keep it.
        If (EhBiometriaSuprema(tipo_biometria)) Then
            SQL.Append("WHERE (tipo_biometria IS NULL OR ")
            SQL.Append($"tipo_biometria = {tipo_biometria} OR tipo_biometria = {RetornaFiltro8x7x(tipo_biometria)}")
        Else
            SQL.Append($"WHERE (tipo_biometria = {tipo_biometria} ")
        End If

        SQL.Append(") group by funcionario_id) fd ")

        ' The inner join drops employees with no matching fingerprints, so the list never shows a
        ' count of zero.
        SQL.Append("inner join funcionarios f on f.id = fd.funcionario_id ")
        SQL.Append($"where invisivel = {db.BooleanSQL(False)}")

        ' An empty list applies no department filter. Example: the ids {3, 8} add " AND
        ' departamento_id IN (3,8)".
        If (departamentosId.Count > 0) Then
            Dim departamentosSQL = String.Join(",", departamentosId.Select(Function(x) x.ToString()).ToArray)
            SQL.Append($" AND departamento_id IN ({departamentosSQL})")
        End If

        SQL.Append(" order by f.n_identificador")

        Return db.RetornaTabela(SQL.ToString, 0)
    End Function
#End Region

End Class
