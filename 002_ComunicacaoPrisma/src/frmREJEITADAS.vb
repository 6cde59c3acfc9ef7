''' <summary>
''' Employees that frmENVIAR did not send, with the reason. The rows are added from the sending
''' thread, so they are kept in a DataTable that the grid holds only while the window is visible.
''' </summary>
Public Class frmREJEITADAS

    Private dtREJEITADOS As New DataTable

    Public Sub New()

        InitializeComponent()

        dtREJEITADOS.Columns.Add("N.Identificador")
        dtREJEITADOS.Columns.Add("Nome")
        dtREJEITADOS.Columns.Add("Documento")
        dtREJEITADOS.Columns.Add("Motivo")

    End Sub

    Public Sub LimpaTabela()
        dtREJEITADOS.Rows.Clear()
    End Sub

    Public Sub AdicionaRejeitado(nIdentificador As String, nome As String, documento As String, motivo As String)
        dtREJEITADOS.Rows.Add(nIdentificador, nome, documento, motivo)
    End Sub

    ''' <summary>
    ''' The raw errors returned for the send, one row each, with the text as the reason.
    ''' </summary>
    Public Sub AdicionaRejeitado(erros As String())
        For Each erro As String In erros
            dtREJEITADOS.Rows.Add("", "", "", erro)
        Next
    End Sub

    Public Function TemRejeitados() As Boolean
        Return dtREJEITADOS.Rows.Count > 0
    End Function

    Private Sub frmREJEITADAS_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' The caption is set here because UsaPortaria671 is read from the command line after
        ' this window is created.
        If Visible Then
            dgvREJEITADOS.DataSource = dtREJEITADOS
            dgvREJEITADOS.Columns("Documento").HeaderText = If(UsaPortaria671, "CPF", "PIS")
        Else
            dgvREJEITADOS.DataSource = Nothing
        End If
    End Sub

    Private Sub btnFECHAR_Click(sender As Object, e As EventArgs) Handles btnFECHAR.Click
        Close()
    End Sub

End Class
