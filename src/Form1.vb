' Drives a serial printer test that prints a run of numbered tickets, sending text one byte at a
' time through either the .NET SerialPort or the OpenNETCF port. Start_Click reads the count, line
' and delay settings from text boxes and calls OutPutLine once per ticket. OutPutLine opens a
' fresh port, builds each line with FormatBytes and sends it with WriteData, stopping at the first
' failure. Button1_Click runs the OpenNETCF path through OutPutLine2 and WriteData2 with fixed
' settings. Both port fields are created and disposed inside each output call, so the write
' helpers only work while that call holds the port open.
Imports PrintTest.OpenNETCF.IO.Serial
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Threading

Public Class Form1

    ''' <summary>
    ''' Set only for the length of one OutPutLine call, then disposed and cleared; WriteData reads
    ''' it and needs it open.
    ''' </summary>
    Private WithEvents m_objPort As System.IO.Ports.SerialPort = Nothing
    ''' <summary>
    ''' Same lifetime as m_objPort, but owned by OutPutLine2 and used by WriteData2.
    ''' </summary>
    Private m_objPort2 As OpenNETCF.IO.Serial.Port = Nothing

    Private Sub Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start.Click

        Dim iCount As Integer
        Dim iLinesPerCopy As Integer
        Dim iDelay As Integer


        ' A blank or non-numeric entry falls back to 0; a count of 0 skips the loop and still
        ' shows DONE.
        Try
            iCount = CType(txtCount.Text, Integer)
        Catch ex As Exception
            iCount = 0
        End Try

        Try
            iLinesPerCopy = CType(txtLines.Text, Integer)
        Catch ex As Exception
            iLinesPerCopy = 0
        End Try

        Try
            iDelay = CType(txtDelay.Text, Integer)
        Catch ex As Exception
            iDelay = 0
        End Try



        Dim bLast As Boolean
        bLast = False
        For iC As Integer = 1 To iCount
            ' Only the final ticket gets bLast, so the extra feed lines come once, after the whole
            ' run.
            If iC = iCount Then
                bLast = True
            End If
            ' The run ends at the first ticket whose port fails to open or whose write fails.
            If OutPutLine(iC, iLinesPerCopy, iDelay, bLast) = False Then
                Exit For
            End If
        Next
        MsgBox("DONE")
    End Sub


    ' *************************************************************************************************************************************************
    ' *************************************************************************************************************************************************
    'Using .Net Serial Comms
    ' *************************************************************************************************************************************************
    ' *************************************************************************************************************************************************

    Private Function OutPutLine(ByVal iTicketNo As Integer, ByVal iLines As Integer, ByVal iDelay As Integer, ByVal bLast As Boolean) As Boolean
        Dim bReturn As Boolean
        bReturn = False


        ' A new port per ticket means settings typed between tickets take effect on the next one.
        m_objPort = New System.IO.Ports.SerialPort

        Dim iBaudRate As Long
        Dim iCom As Long

        ' Unparsable baud or port text falls back to 115200 and COM1.
        Try
            iBaudRate = CType(txtBaud.Text, Integer)
        Catch ex As Exception
            iBaudRate = 115200
        End Try
        Try
            iCom = CType(txtCom.Text, Integer)
        Catch ex As Exception
            iCom = 1
        End Try

        Try
            ' For example, 3 in txtCom gives the port name COM3.
            m_objPort.PortName = "COM" & iCom
        Catch ex As Exception
        End Try

        ' Each setter is guarded alone, so a rejected value leaves that property as it was and
        ' setup goes on.
        Try
            m_objPort.BaudRate = iBaudRate
        Catch ex As Exception

        End Try
        Try
            ' WriteData also uses this 8000 ms as its limit when waiting for DSR on each byte.
            m_objPort.WriteTimeout = 8000
        Catch ex As Exception

        End Try
        Try
            m_objPort.ReadTimeout = 3000
        Catch ex As Exception

        End Try
        Try
            m_objPort.Handshake = System.IO.Ports.Handshake.None
        Catch ex As Exception

        End Try


        m_objPort.RtsEnable = True
        m_objPort.DtrEnable = True

        Try
            ' An open failure is swallowed; the IsOpen test below then skips all output and the
            ' call returns False.
            m_objPort.Open()
        Catch ex As Exception

        End Try
        If m_objPort.IsOpen Then

            Dim arrBytes As Byte()
            arrBytes = Nothing
            ' With iLines = 2 the printer gets the lines Ticket 1, then The Cat Sat On The Matt 1
            ' and 2, then an empty line.
            FormatBytes("Ticket " & iTicketNo & vbLf, arrBytes)
            bReturn = WriteData(arrBytes)

            For iL As Integer = 1 To iLines
                FormatBytes("The Cat Sat On The Matt " & iL & vbLf, arrBytes)
                bReturn = WriteData(arrBytes)
                If bReturn = False Then Exit For
            Next

            If bReturn = True Then
                FormatBytes(vbLf, arrBytes)
                bReturn = WriteData(arrBytes)
                If bReturn = True Then
                    ' Math.Max turns a negative delay into 0, which also keeps Sleep from blocking
                    ' forever on -1.
                    Threading.Thread.Sleep(Math.Max(iDelay, 0))
                End If
            End If

            If bReturn Then
                If bLast Then
                    ' Six more line feeds follow only the last ticket; they stop after the first
                    ' failed write.
                    For i As Integer = 1 To 6
                        If bReturn = True Then
                            FormatBytes(vbLf, arrBytes)
                            bReturn = WriteData(arrBytes)
                        End If
                    Next
                End If
            End If


            m_objPort.Close()
        End If
        ' Dispose runs whether or not the open succeeded, and clearing the field leaves nothing
        ' for the next call to reuse.
        m_objPort.Dispose()
        m_objPort = Nothing

        Return bReturn
    End Function
    ''' <summary>
    ''' Produces one byte per character through Asc, so "Ticket 3" plus vbLf yields 9 bytes; ByRef
    ''' lets the caller reuse one array variable.
    ''' </summary>
    Private Sub FormatBytes(ByVal szLine As String, ByRef arrBytes As Byte())
        ReDim arrBytes(szLine.Length - 1)
        Dim i As Integer
        i = 0
        For Each c As Char In szLine
            arrBytes(i) = Asc(c)
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' True only if every byte was written; an empty array or the first failed write returns False,
    ''' and a byte fails when the printer does not assert DSR within the write timeout.
    ''' </summary>
    Private Function WriteData(ByVal arrData As Byte()) As Boolean
        Dim bReturn As Boolean = False
        ' Bytes go out singly so that the DSR check below gates every byte.
        For Each b As Byte In arrData
            Dim bCTS As Boolean
            Dim bDSR As Boolean
            Dim bCD As Boolean

            ' Spins until the printer asserts DSR or the write timeout runs out; CTS and CD are read but
            ' never end the wait.
            Dim iStart As Integer = Environment.TickCount
            Do
                bCTS = m_objPort.CtsHolding
                bDSR = m_objPort.DsrHolding
                bCD = m_objPort.CDHolding
                If bDSR Then Exit Do
            Loop Until Environment.TickCount - iStart > m_objPort.WriteTimeout
            Dim arrOut(0) As Byte
            arrOut(0) = b
            Try
                If Not bDSR Then Throw New TimeoutException("The printer did not assert DSR")
                m_objPort.Write(arrOut, 0, arrOut.Length)
                bReturn = True
            Catch ex As Exception
                bReturn = False
                MsgBox("The Write Error Occured : " & ex.Message)
            End Try
            If bReturn = False Then Exit For
        Next
        Return bReturn

    End Function


    ' *************************************************************************************************************************************************
    ' *************************************************************************************************************************************************
    'Using OpenNetCF Serial Comms
    ' *************************************************************************************************************************************************
    ' *************************************************************************************************************************************************
    Private Sub WriteData2(ByVal arrData As Byte())
        ' Writes one byte per Output assignment; nothing is returned, so the caller cannot tell
        ' whether a byte failed.
        For Each b As Byte In arrData

            Dim arrOut(0) As Byte
            arrOut(0) = b
            m_objPort2.Output = arrOut
        Next
    End Sub


    ''' <summary>
    ''' These handlers are wired through WithEvents on m_objPort and are empty, so received data,
    ''' errors and pin changes have no effect.
    ''' </summary>
    Private Sub m_objPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_objPort.DataReceived

    End Sub

    Private Sub m_objPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles m_objPort.ErrorReceived

    End Sub

    Private Sub m_objPort_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles m_objPort.PinChanged

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim iCount As Integer
        Try
            iCount = CType(txtCount.Text, Integer)
        Catch ex As Exception
            iCount = 0
        End Try

        ' Stops early only when OutPutLine2 cannot open the port.
        For iC As Integer = 1 To iCount
            If OutPutLine2() = False Then
                Exit For
            End If
        Next
        MsgBox("DONE")

    End Sub

    Private Function OutPutLine2() As Boolean
        Dim bReturn As Boolean
        bReturn = False

        ' Unlike OutPutLine, this path uses a DSR/DTR handshake object, a fixed COM1: port and a
        ' fixed 115200 baud.
        Dim objHS = New OpenNETCF.IO.Serial.HandshakeDsrDtr
        m_objPort2 = New OpenNETCF.IO.Serial.Port("COM1:", objHS)

        m_objPort2.RThreshold = 1 ' causes the DataReceived event to fire with every byte
        m_objPort2.InputLen = 1 ' tell GetInputCount to return as soon as one byte is in the buffer
        m_objPort2.SThreshold = 1    ' number of bytes req'd by the event to transmit

        m_objPort2.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_115200
        If (m_objPort2.Open) Then
            ' True as soon as the port opens, since WriteData2 reports no failures.
            bReturn = True


            Dim szLine As String
            szLine = "The Cat Sat On The Matt" & vbLf

            Dim arrBytes As Byte()
            ReDim arrBytes(szLine.Length - 1)
            Dim i As Integer
            i = 0
            For Each c As Char In szLine
                arrBytes(i) = Asc(c)
                i += 1
            Next


            For l As Integer = 1 To 20
                WriteData2(arrBytes)
            Next


            ReDim arrBytes(0)
            arrBytes(0) = 10

            WriteData2(arrBytes)
            ' Pauses 100 ms after the last byte before closing the port.
            Threading.Thread.Sleep(100)
            m_objPort2.Close()
        End If

        m_objPort2.Dispose()
        m_objPort2 = Nothing

        Return bReturn
    End Function

    Private Sub txtLines_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLines.TextChanged

    End Sub
End Class
