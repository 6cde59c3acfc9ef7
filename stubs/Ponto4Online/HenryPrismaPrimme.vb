' Stand-in for the on-line connection to a Prisma/Primme clock (8x family). Its device folder is keyed by the
' equipment's IP address in the database, else its code: each AFD line added to entrada.txt there is a punch the
' clock keeps (appended to registros.txt, as Com8x reads it) and reports (RecebeuEvento).
Imports System.IO

Namespace HenryPrismaPrimme

    Friend Class HenryPrismaPrimmeOnline
        Inherits EquipamentoOnline

        Private ReadOnly codigo As String
        Private ReadOnly dispositivo As Dispositivo

        Public Sub New(codigo As String, caminhoAplicacao As String, primme As Boolean)
            Me.codigo = codigo
            Dim chave As String = codigo
            Using dt As DataTable = New Dados().RetornaTabela("select codigo, ip from equipamentos", 0)
                For Each dr As DataRow In dt.Rows
                    If dr("codigo").ToString = codigo AndAlso dr("ip").ToString <> "" Then chave = dr("ip").ToString
                Next
            End Using
            dispositivo = New Dispositivo(chave)
        End Sub

        Public Overrides Sub IniciarOnline()
            If dispositivo.Iniciado Then Exit Sub
            dispositivo.Iniciar(AddressOf Recebeu, Sub() InformaEstadoConexao(codigo, True))
        End Sub

        Public Overrides Sub PararOnline()
            If Not dispositivo.Iniciado Then Exit Sub
            dispositivo.Parar()
            InformaEstadoConexao(codigo, False)
        End Sub

        Public Overrides Sub PausarOnline()
            dispositivo.Pausado = True
        End Sub

        Public Overrides Sub ContinuarOnline()
            dispositivo.Pausado = False
        End Sub

        Public Overrides ReadOnly Property Conectado As Boolean
            Get
                Return dispositivo.Iniciado
            End Get
        End Property

        ''' <summary>
        ''' The clock is its folder: there is no stream to lend; the Com8x session reaches the same folder by the IP.
        ''' </summary>
        Public Overrides ReadOnly Property Stream As Stream
            Get
                Return Nothing
            End Get
        End Property

        Private Sub Recebeu(linhaAfd As String)
            Try
                File.AppendAllText(dispositivo.Arquivo("registros.txt"), linhaAfd & Environment.NewLine)
                InformaEvento(codigo, linhaAfd)
            Catch ex As Exception
                InformaException(codigo, ex)
            End Try
        End Sub

    End Class

End Namespace
