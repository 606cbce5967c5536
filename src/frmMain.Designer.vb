<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Me.Comm1 = New System.IO.Ports.SerialPort(Me.components)
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblBaud = New System.Windows.Forms.Label()
        Me.txtBaud = New System.Windows.Forms.TextBox()
        Me.lblParity = New System.Windows.Forms.Label()
        Me.cboParity = New System.Windows.Forms.ComboBox()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.lblTx = New System.Windows.Forms.Label()
        Me.txtTx = New System.Windows.Forms.TextBox()
        Me.lblRx = New System.Windows.Forms.Label()
        Me.txtRx = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(12, 15)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(26, 13)
        Me.lblPort.TabIndex = 0
        Me.lblPort.Text = "Port"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(60, 12)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(200, 20)
        Me.txtPort.TabIndex = 1
        Me.txtPort.Text = "COM1"
        '
        'lblBaud
        '
        Me.lblBaud.AutoSize = True
        Me.lblBaud.Location = New System.Drawing.Point(270, 15)
        Me.lblBaud.Name = "lblBaud"
        Me.lblBaud.Size = New System.Drawing.Size(32, 13)
        Me.lblBaud.TabIndex = 2
        Me.lblBaud.Text = "Baud"
        '
        'txtBaud
        '
        Me.txtBaud.Location = New System.Drawing.Point(308, 12)
        Me.txtBaud.Name = "txtBaud"
        Me.txtBaud.Size = New System.Drawing.Size(60, 20)
        Me.txtBaud.TabIndex = 3
        Me.txtBaud.Text = "9600"
        '
        'lblParity
        '
        Me.lblParity.AutoSize = True
        Me.lblParity.Location = New System.Drawing.Point(378, 15)
        Me.lblParity.Name = "lblParity"
        Me.lblParity.Size = New System.Drawing.Size(33, 13)
        Me.lblParity.TabIndex = 4
        Me.lblParity.Text = "Parity"
        '
        'cboParity
        '
        Me.cboParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParity.FormattingEnabled = True
        Me.cboParity.Items.AddRange(New Object() {"None", "Even", "Odd"})
        Me.cboParity.Location = New System.Drawing.Point(417, 12)
        Me.cboParity.Name = "cboParity"
        Me.cboParity.Size = New System.Drawing.Size(60, 21)
        Me.cboParity.TabIndex = 5
        '
        'cmdOpen
        '
        Me.cmdOpen.Location = New System.Drawing.Point(487, 10)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(75, 23)
        Me.cmdOpen.TabIndex = 6
        Me.cmdOpen.Text = "Open"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'lblTx
        '
        Me.lblTx.AutoSize = True
        Me.lblTx.Location = New System.Drawing.Point(12, 47)
        Me.lblTx.Name = "lblTx"
        Me.lblTx.Size = New System.Drawing.Size(20, 13)
        Me.lblTx.TabIndex = 7
        Me.lblTx.Text = "Tx"
        '
        'txtTx
        '
        Me.txtTx.Location = New System.Drawing.Point(60, 44)
        Me.txtTx.Name = "txtTx"
        Me.txtTx.ReadOnly = True
        Me.txtTx.Size = New System.Drawing.Size(502, 20)
        Me.txtTx.TabIndex = 8
        '
        'lblRx
        '
        Me.lblRx.AutoSize = True
        Me.lblRx.Location = New System.Drawing.Point(12, 73)
        Me.lblRx.Name = "lblRx"
        Me.lblRx.Size = New System.Drawing.Size(21, 13)
        Me.lblRx.TabIndex = 9
        Me.lblRx.Text = "Rx"
        '
        'txtRx
        '
        Me.txtRx.Location = New System.Drawing.Point(60, 70)
        Me.txtRx.Name = "txtRx"
        Me.txtRx.ReadOnly = True
        Me.txtRx.Size = New System.Drawing.Size(502, 20)
        Me.txtRx.TabIndex = 10
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 102)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblBaud)
        Me.Controls.Add(Me.txtBaud)
        Me.Controls.Add(Me.lblParity)
        Me.Controls.Add(Me.cboParity)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.lblTx)
        Me.Controls.Add(Me.txtTx)
        Me.Controls.Add(Me.lblRx)
        Me.Controls.Add(Me.txtRx)
        Me.Name = "frmMain"
        Me.Text = "Modbus RTU Master"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Comm1 As System.IO.Ports.SerialPort
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblBaud As System.Windows.Forms.Label
    Friend WithEvents txtBaud As System.Windows.Forms.TextBox
    Friend WithEvents lblParity As System.Windows.Forms.Label
    Friend WithEvents cboParity As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents lblTx As System.Windows.Forms.Label
    Friend WithEvents txtTx As System.Windows.Forms.TextBox
    Friend WithEvents lblRx As System.Windows.Forms.Label
    Friend WithEvents txtRx As System.Windows.Forms.TextBox

End Class
