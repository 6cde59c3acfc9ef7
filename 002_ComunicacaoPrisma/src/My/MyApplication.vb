' Reads the command-line arguments when the application starts, picks the form that becomes the
' main form and fills the shared settings that the rest of the program reads: Configs, the
' equipment model, and flags such as SemImpressora and UsaPortaria671. The first argument chooses
' one of three layouts: a bobbin mode with an equipment list, a fingerprint-registration mode with
' fixed positions, or a communication mode with port type, number, optional IP and trailing option
' words. A second pass over every argument then sets the equipment model. If parsing fails or no
' form is chosen, the process ends.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            Dim Formulario As Form = Nothing

            Try
                'Verifica se existem argumentos recebidos
                '-------------------------------------------------------------------------------
                ' 0       Nome do formulário
                ' 1       Tipo do equipamento
                '           0 - Porta USB
                '           1 - Porta COM1
                '           2 - Porta TCP/IP
                '           3 - Galnelia WEB
                '           4 - Porta COM2
                ' 2       Número do equipamento
                ' 3 ... x IP, dado necessário apenas para as portas TCP/IP e Galnelia WEB, deve ser o 4o item
                '-------------------------------------------------------------------------------
                Configs.AppPath = My.Application.Info.DirectoryPath
                ' Ensures the path ends in a backslash so file names can be appended directly,
                ' e.g. "C:\App" becomes "C:\App\".
                If Not Configs.AppPath.EndsWith("\") Then
                    Configs.AppPath &= "\"
                End If

                ' With no arguments, the array is declared with upper bound -1 and is empty, so
                ' Argumentos(0) below throws and the Catch ends the application.
                Dim Argumentos(My.Application.CommandLineArgs.Count - 1) As String
                My.Application.CommandLineArgs.CopyTo(Argumentos, 0)

                ' Any first argument starting with "bob", in any case, selects this mode.
                If Argumentos(0).ToLower.StartsWith("bob") Then
                    Formulario = frmBOBINA
                    ' The text after "=" is split on commas, e.g. "bob=3,5" gives 3 and 5. Without
                    ' "=", IndexOf returns -1, so the whole "bob" text is converted and CInt
                    ' throws into the Catch.
                    Dim Equips() As String = Argumentos(0).Substring(Argumentos(0).IndexOf("="c) + 1).Split(","c)

                    For Each Equipamento As String In Equips
                        ListaEquipamentosBobina.Add(CInt(Equipamento))
                    Next
                ElseIf Argumentos(0).ToLower.StartsWith("cad_dig") Then
                    ' Fingerprint registration uses fixed positions 1 to 5 and never sets the
                    ' communication type or IP.
                    Formulario = frmFUNCIONARIO_DIGITAIS
                    FuncionarioIDBio = CInt(Argumentos(1))
                    With ConfiguracaoCadastroDigitais
                        .QualidadeMinima = CInt(Argumentos(2))
                        .MinimoDigitais = CInt(Argumentos(3))
                        .DetectarCentroDedo = CBool(Argumentos(4))
                    End With
                    Configs.Numero = Argumentos(5)
                Else
                    ' An unlisted code such as 5 matches no case and leaves TipoComu unchanged
                    ' without raising an error.
                    Select Case CInt(Argumentos(1))
                        Case 0 : Configs.TipoComu = Galnelia.Com8x.Comunicacao8x.TipoComunicacao.USB
                        Case 1 : Configs.TipoComu = Galnelia.Com8x.Comunicacao8x.TipoComunicacao.Serial_COM1
                        Case 2 : Configs.TipoComu = Galnelia.Com8x.Comunicacao8x.TipoComunicacao.TCPIP
                            ' Position 3 holds the IP only for TCP/IP and web. The option loop
                            ' below starts at 4 in every case, so position 3 is never read as an
                            ' option.
                            Configs.IP = Argumentos(3)
                        Case 3 : Configs.TipoComu = Galnelia.Com8x.Comunicacao8x.TipoComunicacao.GalneliaWeb
                            Configs.IP = Argumentos(3)
                        Case 4 : Configs.TipoComu = Galnelia.Com8x.Comunicacao8x.TipoComunicacao.Serial_COM2
                    End Select

                    Configs.Numero = Argumentos(2)

                    ' A first argument outside this list leaves Formulario as Nothing, and the
                    ' application ends after the Try.
                    Select Case Argumentos(0).ToLower
                        Case "config" : Formulario = frmCONFIG
                        Case "env" : Formulario = frmENVIAR
                        Case "rec" : Formulario = frmRECEBER
                        Case "dig" : Formulario = frmDIGITAIS
                        Case "env_dig"
                            Formulario = frmENVIA_DIGITAL
                            ' The employee ID shares position 4 with the first option word. Being
                            ' numeric, it matches no option below.
                            FuncionarioIDBio = CInt(Argumentos(4))
                        Case "del_dig"
                            ' The deletion flag is set on the form before it becomes the main
                            ' form, so it is already in place when the form opens.
                            frmENVIA_DIGITAL.Excluir = True
                            Formulario = frmENVIA_DIGITAL
                            FuncionarioIDBio = CInt(Argumentos(4))
                    End Select

                    For Counter As Integer = 4 To Argumentos.Length - 1
                        ' Option words are compared as given, without the ToLower used in the
                        ' model scan.
                        Select Case Argumentos(Counter)
                            Case "data" : Configs.DataAutomatico = True
                            Case "funcionarios" : Configs.FuncionariosAutomatico = True
                            Case "batidas" : Configs.BatidasAutomatico = True
                            Case "horarios" : Configs.HorariosAutomatico = True
                            Case "acionamentos" : Configs.AcionamentosAutomatico = True
                            Case "validarCrc" : ValidarCrc = True
                        End Select
                    Next
                End If

                'Verifica o modelo do equipamento nos argumentos
                '-------------------------------------------------------------------------------
                For Each Valor In Argumentos
                    ' Every argument is scanned, including the form name and IP, and the first one
                    ' matching any branch decides the model. "primmesf" is tested before "primme"
                    ' because it contains that text.
                    If Valor.ToLower.Contains("primmesf") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.PrimmeSF
                        SemImpressora = True
                        Exit For
                    ElseIf Valor.ToLower.Equals("primmepontosf671") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.PrimmeSF
                        NomePersonalizado = "Primme Ponto SF (Portaria 671)"
                        SemImpressora = True
                        UsaPortaria671 = True
                        Exit For
                    ElseIf Valor.ToLower.Contains("primme") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Primme_Acesso
                        SemImpressora = True
                        Exit For
                    ElseIf Valor.ToLower.Contains("super_facil") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Super_Facil
                        Exit For
                    ElseIf Valor.ToLower.Contains("gallevan") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Super_Facil

                        ' "onix" must be a separate argument, matched in any case. It switches
                        ' Gallevan to Hexa_Fator.
                        If Argumentos.Any(Function(arg) arg.ToLower = "onix") Then
                            ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Fator
                            NomePersonalizado = "Gallevan - Onix"
                        Else
                            NomePersonalizado = "Gallevan"
                        End If

                        Exit For
                    ElseIf Valor.ToLower.Contains("melmevik") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Super_Facil
                        NomePersonalizado = "Melmevik"
                        SemImpressora = True
                        SemEnvioArquivo = True
                        Exit For
                    ElseIf Valor.ToLower.Equals("hexa") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Fator
                        Exit For
                    ElseIf Valor.ToLower.Equals("prismasfadvanced") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Fator
                        NomePersonalizado = "Prisma SF Adv. / Hexa Adv. / Ponto E"
                        Exit For
                    ElseIf Valor.ToLower.Equals("prismasfadvanced671") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Fator
                        NomePersonalizado = "Prisma SF Adv. (Portaria 671)"
                        UsaPortaria671 = True
                        Exit For
                    ElseIf Valor.ToLower.Equals("hexaadvanced671") Then
                        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Fator
                        NomePersonalizado = "Hexa Adv. (Portaria 671)"
                        UsaPortaria671 = True
                        Exit For
                    ElseIf Valor.ToLower.Contains("7x") Then
                        ' This branch sets only Equipamento7x and leaves ModeloEquipamento
                        ' unchanged.
                        Equipamento7x = True
                        Exit For
                    End If
                Next

                ' This flag is checked at any position and ignores case. It is evaluated in all
                ' three modes, unless an earlier step threw.
                ComunicarPeloServicoOnline = Argumentos.Contains("comunicar_servico_online", StringComparer.InvariantCultureIgnoreCase)
            Catch ex As Exception
                ' Formulario is cleared so that a form chosen before the failure is not opened
                ' with settings that were only partly parsed.
                Mensagem("Falha na inicialização do aplicativo. Verifique se os parâmetros informados estão corretos.", MsgBoxStyle.Critical)
                GravaErro(ex)
                Formulario = Nothing
            End Try

            ' End stops the process at once, so no form is shown.
            If Formulario Is Nothing Then
                'Não foi enviado o parâmetro com o formulário, não possui como iniciar
                End
            Else
                ' Setting MainForm inside Startup makes the application framework open this form
                ' as the main window.
                MainForm = Formulario
            End If

        End Sub

    End Class
End Namespace
