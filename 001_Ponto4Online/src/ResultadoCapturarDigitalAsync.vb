''' <summary>
''' Wraps a BiometriaSecullum.TemplateScanner result in an IAsyncResult that always reports itself
''' as complete and synchronous, with no state or wait handle. Callers therefore read
''' ResultadoCaptura directly and never need to block on AsyncWaitHandle, which is Nothing.
''' </summary>
Public Class ResultadoCapturarDigitalAsync
    Implements IAsyncResult

    Public Property ResultadoCaptura As BiometriaSecullum.TemplateScanner

    ReadOnly Property AsyncState As Object Implements IAsyncResult.AsyncState
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property AsyncWaitHandle As System.Threading.WaitHandle Implements IAsyncResult.AsyncWaitHandle
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property CompletedSynchronously As Boolean Implements IAsyncResult.CompletedSynchronously
        Get
            Return True
        End Get
    End Property

    ReadOnly Property IsCompleted As Boolean Implements IAsyncResult.IsCompleted
        Get
            Return True
        End Get
    End Property
End Class
