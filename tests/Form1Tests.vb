Imports PrintTest.OpenNETCF.IO.Serial

''' <summary>
''' Runs Form1's jobs against the printer stand-in (stubs/printer.py) on COM1 in the working
''' directory, with stubs/modemlines.so preloaded, under Xvfb.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' Drives Form1's Start and Button1 buttons end to end and checks what reaches the printer and
    ''' how many message boxes appear. Show creates the form and fills its text boxes. When the
    ''' printer is linked, Print starts printer.py on a COM1 file in the working directory and
    ''' clicks the button. While the click runs, Print closes every other open form and counts each
    ''' one as a message box. Afterwards Print stops the script, deletes COM1 and returns the text
    ''' written to printed-test.txt.
    ''' </summary>
    Private Const TicketLine As String = "The Cat Sat On The Matt"

    ''' <summary>
    ''' Clicks the button with the stand-in linked on COM1 or not (going off after iBytes bytes when
    ''' that is not -1), closes and counts the message boxes shown and returns what the stand-in
    ''' received.
    ''' </summary>
    Private Shared Function Print(ByVal form As Form1, ByVal button As Button, ByVal bLinked As Boolean, ByRef iShown As Integer, Optional ByVal iBytes As Integer = -1) As String
        Dim szOut = Path.GetFullPath("printed-test.txt")
        ' Emptying the output file first means an unlinked run, or one where nothing is sent,
        ' returns "".
        File.WriteAllText(szOut, "")
        Dim objPrinter As Process = Nothing
        If bLinked Then
            Dim szScript = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "printer.py")
            ' The script gets its own path, COM1's full path, the output path and iBytes, where -1
            ' means no cutoff.
            objPrinter = Process.Start(New ProcessStartInfo("python3", """" & szScript & """ """ & Path.GetFullPath("COM1") & """ """ & szOut & """ " & iBytes) With {.UseShellExecute = False})
            ' The click must not start before the script has created COM1 for the form to open.
            Do Until File.Exists("COM1")
                Threading.Thread.Sleep(50)
            Loop
        End If
        Dim iBoxes = 0
        Try
            ' This Windows Forms timer ticks on the UI thread, so it can still run while a modal
            ' message box pumps messages inside PerformClick. Each tick closes at most one extra
            ' form.
            Using objTimer As New Timer With {.Interval = 100}
                AddHandler objTimer.Tick, Sub()
                                              For Each objForm As Form In Application.OpenForms
                                                  If objForm IsNot form Then
                                                      iBoxes += 1
                                                      objForm.Close()
                                                      Exit For
                                                  End If
                                              Next
                                          End Sub
                objTimer.Start()
                ' If the click has not returned within 30 seconds, the process ends instead of
                ' hanging the test run.
                Using objWatch As New Threading.Timer(Sub() Environment.FailFast("The click did not return"), Nothing, 30000, Threading.Timeout.Infinite)
                    button.PerformClick()
                End Using
            End Using
        Finally
            If objPrinter IsNot Nothing Then
                ' The pause gives the script time to write what it received before it is killed.
                Threading.Thread.Sleep(500)
                objPrinter.Kill()
                objPrinter.WaitForExit()
                File.Delete("COM1")
            End If
        End Try
        iShown = iBoxes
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
    Public Sub StartPrintsTicketsThenSixFeedsAndStopsWhenThePrinterTakesNoMore()
        Dim iShown As Integer
        Using form = Show("1", "2", "1")
            Dim szTicket = TicketLine & " 1" & vbLf & vbLf
            ' A count of 2 with 1 line gives two headed tickets, each ending in a blank line,
            ' followed by six line feeds.
            Assert.Equal("Ticket 1" & vbLf & szTicket & "Ticket 2" & vbLf & szTicket & New String(ChrW(10), 6), Print(form, form.Start, True, iShown))
            Assert.Equal(1, iShown)
        End Using
        ' Out of paper after 12 bytes of a ticket too long to buffer: one write error, then DONE.
        Using form = Show("1", "2", "1000")
            ' The 12-byte cutoff allows "Ticket 1" plus its line feed (9 bytes) and then "The" (3
            ' bytes).
            Assert.Equal("Ticket 1" & vbLf & "The", Print(form, form.Start, True, iShown, 12))
            Assert.Equal(2, iShown)
        End Using
    End Sub

    <Fact>
    Public Sub StartSendsNothingForAPortThatWillNotOpenOrACountThatIsNoNumber()
        Dim iShown As Integer
        ' The first case uses port 9, which will not open. The second uses the count "x", which is
        ' not a number.
        For Each arrFields In {({"9", "2"}), ({"1", "x"})}
            Using form = Show(arrFields(0), arrFields(1), "1")
                Assert.Equal("", Print(form, form.Start, True, iShown))
                Assert.Equal(1, iShown)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Button1PrintsBatchesOfTwentyLines()
        Dim iShown As Integer
        Using form = Show("1", "2", "1")
            ' Each batch is 20 ticket lines followed by one extra line feed. A count of 2 gives
            ' two batches.
            Dim szBatch = String.Concat(Enumerable.Repeat(TicketLine & vbLf, 20)) & vbLf
            Assert.Equal(szBatch & szBatch, Print(form, form.Button1, True, iShown))
            Assert.Equal(1, iShown)
        End Using
        ' Out of paper after 12 bytes: once the buffer is full, DSR stays down and Output gives up.
        Using form = Show("1", "50", "1")
            ' With a count of 50 and a 12-byte cutoff, the CommPortException escapes the click
            ' itself.
            Assert.Throws(Of CommPortException)(Function() Print(form, form.Button1, True, iShown, 12))
        End Using
    End Sub

    <Fact>
    Public Sub Button1SendsNothingWhenCom1WillNotOpen()
        Dim iShown As Integer
        Using form = Show("1", "2", "1")
            Assert.Equal("", Print(form, form.Button1, False, iShown))
            Assert.Equal(1, iShown)
        End Using
        ' This Port is never opened, so Output throws before sending anything.
        Dim objPort As New Port("COM1:", New HandshakeDsrDtr)
        Assert.Throws(Of CommPortException)(Sub() objPort.Output = New Byte() {10})
    End Sub
End Class
