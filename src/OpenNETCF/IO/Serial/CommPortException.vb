' Exception carrying a description for serial port errors.
Namespace OpenNETCF.IO.Serial
    Public Class CommPortException
        Inherits System.Exception

        Public Sub New(ByVal desc As String)
            MyBase.New(desc)
        End Sub
    End Class
End Namespace
