''' <summary>
''' Runs the on-line service from a folder (the argument, else the executable's) until Enter or the end of input.
''' </summary>
Module Principal

    Sub Main(args As String())
        Dim servidor As New Online(If(args.Length > 0, args(0), AppDomain.CurrentDomain.BaseDirectory))
        servidor.Iniciar()
        Console.ReadLine()
        servidor.Finalizar()
    End Sub

End Module
