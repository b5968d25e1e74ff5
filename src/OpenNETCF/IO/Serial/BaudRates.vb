Namespace OpenNETCF.IO.Serial
    ''' <summary>
    ''' Baud rates a Port's Settings can take; each value is the rate in bits per second.
    ''' </summary>
    Public Enum BaudRates
        CBR_115200 = 115200
    End Enum
End Namespace
