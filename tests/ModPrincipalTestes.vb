Imports System.IO
Imports Xunit

Public Class ModPrincipalTestes

    <Fact>
    Public Sub DocumentosSaoValidadosPelosDigitos()
        Assert.True(ValidarCPF("529.982.247-25"))
        Assert.False(ValidarCPF("529.982.247-24"))
        ' A CPF of one repeated digit is refused even though its check digits work out.
        Assert.False(ValidarCPF("111.111.111-11"))

        Assert.True(ValidarCnpj("11.222.333/0001-81"))
        Assert.False(ValidarCnpj("11.222.333/0001-82"))
        ' An all-zero CNPJ is refused.
        Assert.False(ValidarCnpj("00000000000000"))

        ' The CEI is accepted with its mask.
        Assert.True(CeiValido("11.223.34455/63"))
        Assert.True(CeiValido("10.000.00000/30"))
        ' The last digit differs from the valid CEI above, so this one fails.
        Assert.False(CeiValido("112233445564"))
        ' Ten digits are refused.
        Assert.False(CeiValido("1122334455"))

        Assert.True(ValidaPIS("120.34567.89-9"))
        Assert.False(ValidaPIS("12034567898"))
        Assert.False(ValidaPIS("000.00000.00-0"))
        ' A thirteen-digit PIS is refused.
        Assert.False(ValidaPIS("1203456789901"))
    End Sub

    <Fact>
    Public Sub ConfiguracaoDoEquipamentoELidaDoCfg()
        ' The password is stored encrypted and expected back decrypted. The display text keeps its
        ' leading space, and the last line has no "=".
        PreparaEquipamento("7", "MensagemDisplay= -= PRISMA =- ", "SenhaMenu=" & EncryptData("4321"), "PortaTCP=3000",
                            "NaoTemConfiguracaoCorte=True", "ModuloBiometrico=G", "HabilitaHorarioVerao=True", "linha sem valor")

        Dim cfg As New ConfiguracoesEquipamento
        Assert.True(CarregarConfiguracoesEquipamento(cfg))
        Assert.Equal(" -= PRISMA =- ", cfg.MensagemDisplay)
        Assert.Equal("4321", cfg.SenhaMenu)
        Assert.Equal("3000", cfg.PortaTcp)
        Assert.False(cfg.NaoTemConfiguracaoCorte)
        ' The letter G is expected to load as the Suprema biometric type.
        Assert.Equal(Galnelia.Com8x.Comunicacao8x.TipoBiometria.Suprema, CType(cfg.ModuloBiometrico, Galnelia.Com8x.Comunicacao8x.TipoBiometria))
        Assert.True(cfg.HabilitaHorarioVerao)

        ' Key lookup ignores case, and a missing key returns "".
        Assert.Equal("3000", RetornaValorConfig("portatcp"))
        Assert.Equal("", RetornaValorConfig("UltimoNSR"))

        ' Só troca chaves que já existem; as linhas sem "=" somem.
        SalvaValorConfig("PORTATCP", "3100")
        SalvaValorConfig("UltimoNSR", "15")
        Assert.Equal("3100", RetornaValorConfig("PortaTCP"))
        Assert.Equal("", RetornaValorConfig("UltimoNSR"))
        Assert.DoesNotContain("linha sem valor", File.ReadAllText(RetornaNomeArquivoConfigs))
    End Sub

    <Fact>
    Public Sub SemCfgNadaELido()
        PreparaEquipamento("8")
        ' With no cfg file, loading reports False and lookups return "".
        Assert.False(CarregarConfiguracoesEquipamento(New ConfiguracoesEquipamento))
        Assert.Equal("", RetornaValorConfig("PortaTCP"))
    End Sub

End Class
