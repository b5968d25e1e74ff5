Imports System.IO.Ports

Namespace OpenNETCF.IO.Serial
    ''' <summary>
    ''' A serial port named as "COM1:", opened at Settings.BaudRate with the DSR/DTR handshake,
    ''' through System.IO.Ports.SerialPort.
    ''' </summary>
    Public Class Port
        Implements IDisposable

        Private ReadOnly m_szName As String
        Private ReadOnly m_objSettings As HandshakeDsrDtr
        Private m_objPort As SerialPort = Nothing
        Private Const DsrTimeout As Integer = 8000

        Public Property RThreshold As Integer
        Public Property InputLen As Integer
        Public Property SThreshold As Integer

        Public Sub New(ByVal portName As String, ByVal settings As HandshakeDsrDtr)
            m_szName = portName.TrimEnd(":"c)
            m_objSettings = settings
        End Sub

        Public ReadOnly Property Settings As HandshakeDsrDtr
            Get
                Return m_objSettings
            End Get
        End Property

        ''' <summary>
        ''' Opens the port and raises DTR; False when the port cannot be opened.
        ''' </summary>
        Public Function Open() As Boolean
            m_objPort = New SerialPort(m_szName, m_objSettings.BaudRate)
            Try
                m_objPort.Open()
                m_objPort.DtrEnable = True
            Catch ex As Exception
                Close()
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Sends the bytes one at a time, each once the other end asserts DSR; throws
        ''' CommPortException when DSR stays down for DsrTimeout milliseconds.
        ''' </summary>
        Public WriteOnly Property Output As Byte()
            Set(ByVal value As Byte())
                If m_objPort Is Nothing OrElse Not m_objPort.IsOpen Then
                    Throw New CommPortException("Port not open")
                End If
                For i As Integer = 0 To value.Length - 1
                    Dim iStart As Integer = Environment.TickCount
                    Do Until m_objPort.DsrHolding
                        If Environment.TickCount - iStart > DsrTimeout Then Throw New CommPortException("DSR not asserted")
                        Threading.Thread.Sleep(1)
                    Loop
                    m_objPort.Write(value, i, 1)
                Next
            End Set
        End Property

        Public Sub Close()
            If m_objPort IsNot Nothing Then
                m_objPort.Dispose()
                m_objPort = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
