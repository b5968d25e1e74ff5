<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Start = New System.Windows.Forms.Button
        Me.txtCom = New System.Windows.Forms.TextBox
        Me.txtBaud = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtLines = New System.Windows.Forms.TextBox
        Me.lbllines = New System.Windows.Forms.Label
        Me.txtDelay = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Com"
        '
        'Start
        '
        Me.Start.Location = New System.Drawing.Point(26, 226)
        Me.Start.Name = "Start"
        Me.Start.Size = New System.Drawing.Size(75, 23)
        Me.Start.TabIndex = 1
        Me.Start.Text = "Start"
        Me.Start.UseVisualStyleBackColor = True
        '
        'txtCom
        '
        Me.txtCom.Location = New System.Drawing.Point(57, 23)
        Me.txtCom.Name = "txtCom"
        Me.txtCom.Size = New System.Drawing.Size(100, 20)
        Me.txtCom.TabIndex = 2
        Me.txtCom.Text = "1"
        '
        'txtBaud
        '
        Me.txtBaud.Location = New System.Drawing.Point(57, 49)
        Me.txtBaud.Name = "txtBaud"
        Me.txtBaud.Size = New System.Drawing.Size(100, 20)
        Me.txtBaud.TabIndex = 4
        Me.txtBaud.Text = "115200"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Baud"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(57, 75)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(100, 20)
        Me.txtCount.TabIndex = 6
        Me.txtCount.Text = "100"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Count"
        '
        'txtLines
        '
        Me.txtLines.Location = New System.Drawing.Point(57, 101)
        Me.txtLines.Name = "txtLines"
        Me.txtLines.Size = New System.Drawing.Size(100, 20)
        Me.txtLines.TabIndex = 9
        Me.txtLines.Text = "10"
        '
        'lbllines
        '
        Me.lbllines.AutoSize = True
        Me.lbllines.Location = New System.Drawing.Point(23, 104)
        Me.lbllines.Name = "lbllines"
        Me.lbllines.Size = New System.Drawing.Size(32, 13)
        Me.lbllines.TabIndex = 8
        Me.lbllines.Text = "Lines"
        '
        'txtDelay
        '
        Me.txtDelay.Location = New System.Drawing.Point(57, 127)
        Me.txtDelay.Name = "txtDelay"
        Me.txtDelay.Size = New System.Drawing.Size(100, 20)
        Me.txtDelay.TabIndex = 11
        Me.txtDelay.Text = "100"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 130)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Delay"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(107, 226)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 261)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtLines)
        Me.Controls.Add(Me.lbllines)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtBaud)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCom)
        Me.Controls.Add(Me.Start)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Start As System.Windows.Forms.Button
    Friend WithEvents txtCom As System.Windows.Forms.TextBox
    Friend WithEvents txtBaud As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLines As System.Windows.Forms.TextBox
    Friend WithEvents lbllines As System.Windows.Forms.Label
    Friend WithEvents txtDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
