Imports System.IO
Imports Xunit

''' <summary>
''' Checks the line frmBOBINA shows for each listed equipment: one whose device folder reports a
''' printer status, one with no folder, and then both with SemImpressora set.
''' </summary>
Public Class BobinaTestes

    ''' <summary>
    ''' Pumps the message loop until the grid is bound, for at most 30 seconds, then turns each row
    ''' into "first column: second column".
    ''' </summary>
    Private Function Situacoes() As String()
        Using formulario As New frmBOBINA
            formulario.Show()
            Dim limite As Date = Now.AddSeconds(30)
            While formulario.dgvBOBINA.DataSource Is Nothing AndAlso Now < limite
                Application.DoEvents()
            End While
            Return CType(formulario.dgvBOBINA.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0) & ": " & r(1))).ToArray
        End Using
    End Function

    <Fact>
    Public Sub CadaEquipamentoDaListaTemSuaLinha()
        Dim dispositivos As String = NovaPasta()
        Environment.SetEnvironmentVariable("DISPOSITIVOS", dispositivos)
        Directory.CreateDirectory(Path.Combine(dispositivos, "127.0.0.1"))
        File.WriteAllText(Path.Combine(dispositivos, "127.0.0.1", "status.txt"), "Impressora=Pouco papel")

        Dim pasta As String = PreparaEquipamento("1", "IPEquipamento=127.0.0.1", "TipoComunicacao=2", "PortaTCP=3000")
        File.WriteAllLines(pasta & "00003.cfg", {"IPEquipamento=127.0.0.3", "TipoComunicacao=2", "PortaTCP=3000", "ModoTcp=0"})
        ListaEquipamentosBobina.Clear()
        ' The list is emptied first so that entries already in it add no rows.
        ListaEquipamentosBobina.AddRange({1, 3})

        Assert.Equal({"1: Pouco papel", "3: " & RetornaMensagemResultadoConectar(Galnelia.Com8x.Comunicacao8x.ResultadoConectar.ErroNaoConectou)}, Situacoes)

        ' Um modelo sem impressora não é consultado.
        SemImpressora = True
        ' The Finally restores SemImpressora even when the assertion fails, so later tests see
        ' printers again.
        Try
            Assert.Equal({"1: Equipamento sem impressora", "3: Equipamento sem impressora"}, Situacoes)
        Finally
            SemImpressora = False
        End Try
    End Sub

End Class
