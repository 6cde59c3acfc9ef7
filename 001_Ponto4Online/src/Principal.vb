''' <summary>
''' Runs the on-line service from a folder (the argument, else the executable's) until Enter or the end of input.
''' The folder needs Recebidos\, which the service writes to but does not create.
''' </summary>
Module Principal

    Sub Main(args As String())
        Dim pasta As String = If(args.Length > 0, args(0), AppDomain.CurrentDomain.BaseDirectory)
        Dim servidor As New Online(pasta)
        servidor.Iniciar()
        Console.ReadLine()
        servidor.Finalizar()
    End Sub

End Module
