Namespace OpenNETCF.IO.Serial
    ''' <summary>
    ''' Port settings for the DSR/DTR handshake: the port raises DTR and sends each byte only while
    ''' the other end asserts DSR.
    ''' </summary>
    Public Class HandshakeDsrDtr
        Public Property BaudRate As BaudRates = BaudRates.CBR_115200
    End Class
End Namespace
