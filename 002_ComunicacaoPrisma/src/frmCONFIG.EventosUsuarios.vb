' Handles the user list and connection-mode controls of the configuration form. Double-clicking a
' user loads it for editing, saving runs only after validation passes, and deletion can start from
' a button or the Delete key. The TCP mode selection switches which connection fields can be
' edited.
Imports Galnelia.Com8x
Imports System.Threading

Partial Public Class frmCONFIG
    Inherits System.Windows.Forms.Form

    Private Sub dgvLISTA_USUARIO_DoubleClick(sender As Object, e As EventArgs) Handles dgvLISTA_USUARIO.DoubleClick
        CarregarDadosUsuario()
    End Sub

    Private Sub btnUSUARIO_CONCLUIR_Click(sender As Object, e As EventArgs) Handles btnUSUARIO_CONCLUIR.Click
        ' IncluirAlterarUsuario is reached only when ConsistirDadosUsuario returns True.
        If ConsistirDadosUsuario() Then
            IncluirAlterarUsuario()
        End If
    End Sub

    Private Sub btnUSUARIO_EXCLUIR_Click(sender As Object, e As EventArgs) Handles btnUSUARIO_EXCLUIR.Click
        ExcluirUsuario()
    End Sub

    Private Sub dgvLISTA_USUARIO_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvLISTA_USUARIO.KeyDown
        If e.KeyCode = Keys.Delete Then
            ExcluirUsuario()
        End If
    End Sub

    Private Sub lnkOBTER_IP_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkOBTER_IP.LinkClicked
        txtIP_SERVIDOR.Text = RetornarIpLocal()
    End Sub

    Private Sub cboMODO_TCP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMODO_TCP.SelectedIndexChanged
        ' Index 0 disables the server IP field and clears it, so an IP typed earlier is not kept.
        ' Any other index enables it and locks the ICMP option on.
        If CByte(cboMODO_TCP.SelectedIndex) = 0 Then
            lblPORTA.Text = "Porta TCP-IP"
            txtIP_SERVIDOR.Enabled = False
            lnkOBTER_IP.Enabled = False
            txtIP_SERVIDOR.Text = String.Empty
            chkDESATIVAR_ICMP.Enabled = True
        Else
            lblPORTA.Text = "Porta TCP-IP do Servidor"
            txtIP_SERVIDOR.Enabled = True
            lnkOBTER_IP.Enabled = True
            chkDESATIVAR_ICMP.Enabled = False
            chkDESATIVAR_ICMP.Checked = True
        End If
    End Sub

#Region "DELEGATE PARA LEITURA E ESCRITA EM THREAD"

    ''' <summary>
    ''' Signature for a method that takes configuration and date-time data.
    ''' </summary>
    Private Delegate Sub dlgPreencheConfigs(ByVal c As Comunicacao8x.sDadosConfigs, ByVal h As Comunicacao8x.sDadosDataHora)
    Private Delegate Function dlgRetornaConfigs() As Comunicacao8x.sDadosConfigs

#End Region

End Class
