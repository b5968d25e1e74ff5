Imports PrintTest.OpenNETCF.IO.Serial

''' <summary>
''' Runs Form1's jobs against the printer stand-in (stubs/printer.py) on COM1 in the working
''' directory, with stubs/modemlines.so preloaded, under Xvfb.
''' </summary>
Public Class Form1Tests
    Private Const TicketLine As String = "The Cat Sat On The Matt"

    ''' <summary>
    ''' Clicks the button with the stand-in linked on COM1 or not, closes the DONE box when it is
    ''' shown and returns what the stand-in received.
    ''' </summary>
    Private Shared Function Print(ByVal form As Form1, ByVal button As Button, ByVal bLinked As Boolean, ByRef bDone As Boolean) As String
        Dim szOut = Path.GetFullPath("printed-test.txt")
        File.WriteAllText(szOut, "")
        Dim objPrinter As Process = Nothing
        If bLinked Then
            Dim szScript = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "printer.py")
            objPrinter = Process.Start(New ProcessStartInfo("python3", """" & szScript & """ """ & Path.GetFullPath("COM1") & """ """ & szOut & """") With {.UseShellExecute = False})
            Do Until File.Exists("COM1")
                Threading.Thread.Sleep(50)
            Loop
        End If
        Dim bShown = False
        Using objTimer As New Timer With {.Interval = 100}
            AddHandler objTimer.Tick, Sub()
                                          For Each objForm As Form In Application.OpenForms
                                              If objForm IsNot form Then
                                                  bShown = True
                                                  objForm.Close()
                                                  Exit For
                                              End If
                                          Next
                                      End Sub
            objTimer.Start()
            button.PerformClick()
        End Using
        bDone = bShown
        If objPrinter IsNot Nothing Then
            Threading.Thread.Sleep(500)
            objPrinter.Kill()
            objPrinter.WaitForExit()
            File.Delete("COM1")
        End If
        Return File.ReadAllText(szOut)
    End Function

    Private Shared Function Show(ByVal szCom As String, ByVal szCount As String, ByVal szLines As String) As Form1
        Dim form As New Form1
        form.Show()
        form.txtCom.Text = szCom
        form.txtCount.Text = szCount
        form.txtLines.Text = szLines
        form.txtDelay.Text = "0"
        Return form
    End Function

    <Fact>
    Public Sub StartPrintsTicketsThenSixFeeds()
        Dim bDone As Boolean
        Using form = Show("1", "2", "1")
            Dim szTicket = TicketLine & " 1" & vbLf & vbLf
            Assert.Equal("Ticket 1" & vbLf & szTicket & "Ticket 2" & vbLf & szTicket & New String(ChrW(10), 6), Print(form, form.Start, True, bDone))
            Assert.True(bDone)
        End Using
    End Sub

    <Fact>
    Public Sub StartSendsNothingForAPortThatWillNotOpenOrACountThatIsNoNumber()
        Dim bDone As Boolean
        For Each arrFields In {({"9", "2"}), ({"1", "x"})}
            Using form = Show(arrFields(0), arrFields(1), "1")
                Assert.Equal("", Print(form, form.Start, True, bDone))
                Assert.True(bDone)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Button1PrintsBatchesOfTwentyLines()
        Dim bDone As Boolean
        Using form = Show("1", "2", "1")
            Dim szBatch = String.Concat(Enumerable.Repeat(TicketLine & vbLf, 20)) & vbLf
            Assert.Equal(szBatch & szBatch, Print(form, form.Button1, True, bDone))
            Assert.True(bDone)
        End Using
    End Sub

    <Fact>
    Public Sub Button1SendsNothingWhenCom1WillNotOpen()
        Dim bDone As Boolean
        Using form = Show("1", "2", "1")
            Assert.Equal("", Print(form, form.Button1, False, bDone))
            Assert.True(bDone)
        End Using
        Dim objPort As New Port("COM1:", New HandshakeDsrDtr)
        Assert.Throws(Of CommPortException)(Sub() objPort.Output = New Byte() {10})
    End Sub
End Class
