' Stand-in for the PC-attached fingerprint reader (SecBio) the service keeps on-line. Its device folder is
' dispositivos\secbio\: a line added to entrada.txt is the badge of a person the reader identified (AcessoOnline);
' each line of amostra.txt (quality;template in Base64) is a finger placed on it, taken out by CapturarUmaDigital;
' configuracao.txt holds its settings.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Threading

Public Class BiometriaSecullum
    Inherits EquipamentoOnline

    <DataContract()>
    Public Class TemplateScanner
        <DataMember()> Public Template() As Byte
        <DataMember()> Public Falha As Boolean
        <DataMember()> Public MensagemFalha As String
        <DataMember()> Public Qualidade As Integer
        <DataMember()> Public BytesImagem() As Byte
        Public Imagem As System.Drawing.Image
    End Class

    Public Event AcessoOnline(matricula As String)

    Private ReadOnly dispositivo As New Dispositivo("secbio")
    Private cancelou As Boolean

    Public Sub New(caminhoAplicacao As String)
    End Sub

    Public Overrides Sub IniciarOnline()
        If dispositivo.Iniciado Then Exit Sub
        dispositivo.Iniciar(Sub(linha) RaiseEvent AcessoOnline(linha.Trim), Sub() InformaEstadoConexao(RetornarCodigoEquipamentoSecBio(), True))
    End Sub

    Public Overrides Sub PararOnline()
        If Not dispositivo.Iniciado Then Exit Sub
        dispositivo.Parar()
        InformaEstadoConexao(RetornarCodigoEquipamentoSecBio(), False)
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
    ''' The reader lends no connection to a Com8x session.
    ''' </summary>
    Public Overrides ReadOnly Property Stream As Stream
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Waits for a finger (the first line of amostra.txt) and takes it; with templateComparar, it fails unless the
    ''' finger is that one.
    ''' </summary>
    Public Function CapturarUmaDigital(templateComparar As Byte(), fazerCadastramento As Boolean) As TemplateScanner
        Dim resultado As New TemplateScanner
        Dim arquivo As String = dispositivo.Arquivo("amostra.txt")
        Dim amostras As New List(Of String)
        cancelou = False
        While amostras.Count = 0
            If cancelou Then
                resultado.Falha = True
                resultado.MensagemFalha = "Captura cancelada"
                Return resultado
            End If
            Thread.Sleep(100)
            If File.Exists(arquivo) Then amostras = File.ReadAllLines(arquivo).Where(Function(l) l.Trim <> "").ToList
        End While
        File.WriteAllLines(arquivo, amostras.Skip(1))

        Dim campos() As String = amostras(0).Split(";"c)
        resultado.Qualidade = Integer.Parse(campos(0))
        resultado.Template = Convert.FromBase64String(campos(1).Trim)
        If templateComparar IsNot Nothing AndAlso Not templateComparar.SequenceEqual(resultado.Template) Then
            resultado.Falha = True
            resultado.MensagemFalha = "Digital não confere"
        End If
        Return resultado
    End Function

    Public Sub CancelarCapturaUmaDigital()
        cancelou = True
    End Sub

    Public Function RetornarConfiguracao() As String
        If Not File.Exists(dispositivo.Arquivo("configuracao.txt")) Then Return ""
        Return File.ReadAllText(dispositivo.Arquivo("configuracao.txt"))
    End Function

    ''' <summary>
    ''' Whether the template is the one stored as funcionarios_digitais.id = digitalId.
    ''' </summary>
    Public Function ConferirDigital(template As Byte(), digitalId As Integer) As Boolean
        Using dt As DataTable = New Dados().RetornaTabela("select id, template from funcionarios_digitais", 0)
            For Each dr As DataRow In dt.Rows
                If dr("id") = digitalId Then Return Not IsDBNull(dr("template")) AndAlso template.SequenceEqual(DirectCast(dr("template"), Byte()))
            Next
        End Using
        Return False
    End Function

    ''' <summary>
    ''' The code of the equipment of type 25 (the reader) in the database.
    ''' </summary>
    Public Function RetornarCodigoEquipamentoSecBio() As String
        Using dt As DataTable = New Dados().RetornaTabela("select codigo, tipo from equipamentos", 0)
            For Each dr As DataRow In dt.Rows
                If dr("tipo") = 25 Then Return dr("codigo").ToString
            Next
        End Using
        Return ""
    End Function

End Class
