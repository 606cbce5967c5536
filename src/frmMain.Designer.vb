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
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.lblFunction = New System.Windows.Forms.Label()
        Me.cboFunction = New System.Windows.Forms.ComboBox()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.lblNum = New System.Windows.Forms.Label()
        Me.txtNum = New System.Windows.Forms.TextBox()
        Me.lblValues = New System.Windows.Forms.Label()
        Me.txtValues = New System.Windows.Forms.TextBox()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.lblTx = New System.Windows.Forms.Label()
        Me.txtTx = New System.Windows.Forms.TextBox()
        Me.lblRx = New System.Windows.Forms.Label()
        Me.txtRx = New System.Windows.Forms.TextBox()
        Me.tmrRx = New System.Windows.Forms.Timer(Me.components)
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
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(12, 47)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(40, 13)
        Me.lblAddress.TabIndex = 7
        Me.lblAddress.Text = "Station"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(60, 44)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(40, 20)
        Me.txtAddress.TabIndex = 8
        Me.txtAddress.Text = "1"
        '
        'lblFunction
        '
        Me.lblFunction.AutoSize = True
        Me.lblFunction.Location = New System.Drawing.Point(110, 47)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(48, 13)
        Me.lblFunction.TabIndex = 9
        Me.lblFunction.Text = "Function"
        '
        'cboFunction
        '
        Me.cboFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFunction.FormattingEnabled = True
        Me.cboFunction.Items.AddRange(New Object() {"1 Read Coils", "2 Read Input Status", "3 Read Holding Registers", "4 Read Input Registers", "5 Write Coil", "6 Write Holding Register", "16 Write Holding Registers", "16 Write Float", "3 Read Float"})
        Me.cboFunction.Location = New System.Drawing.Point(165, 44)
        Me.cboFunction.Name = "cboFunction"
        Me.cboFunction.Size = New System.Drawing.Size(170, 21)
        Me.cboFunction.TabIndex = 10
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(345, 47)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(29, 13)
        Me.lblStart.TabIndex = 11
        Me.lblStart.Text = "Start"
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(380, 44)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(50, 20)
        Me.txtStart.TabIndex = 12
        Me.txtStart.Text = "1"
        '
        'lblNum
        '
        Me.lblNum.AutoSize = True
        Me.lblNum.Location = New System.Drawing.Point(436, 47)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Size = New System.Drawing.Size(35, 13)
        Me.lblNum.TabIndex = 13
        Me.lblNum.Text = "Count"
        '
        'txtNum
        '
        Me.txtNum.Location = New System.Drawing.Point(476, 44)
        Me.txtNum.Name = "txtNum"
        Me.txtNum.Size = New System.Drawing.Size(86, 20)
        Me.txtNum.TabIndex = 14
        Me.txtNum.Text = "1"
        '
        'lblValues
        '
        Me.lblValues.AutoSize = True
        Me.lblValues.Location = New System.Drawing.Point(12, 73)
        Me.lblValues.Name = "lblValues"
        Me.lblValues.Size = New System.Drawing.Size(39, 13)
        Me.lblValues.TabIndex = 15
        Me.lblValues.Text = "Values"
        '
        'txtValues
        '
        Me.txtValues.Location = New System.Drawing.Point(60, 70)
        Me.txtValues.Name = "txtValues"
        Me.txtValues.Size = New System.Drawing.Size(421, 20)
        Me.txtValues.TabIndex = 16
        '
        'cmdSend
        '
        Me.cmdSend.Location = New System.Drawing.Point(487, 68)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Size = New System.Drawing.Size(75, 23)
        Me.cmdSend.TabIndex = 17
        Me.cmdSend.Text = "Send"
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'lblTx
        '
        Me.lblTx.AutoSize = True
        Me.lblTx.Location = New System.Drawing.Point(12, 99)
        Me.lblTx.Name = "lblTx"
        Me.lblTx.Size = New System.Drawing.Size(20, 13)
        Me.lblTx.TabIndex = 18
        Me.lblTx.Text = "Tx"
        '
        'txtTx
        '
        Me.txtTx.Location = New System.Drawing.Point(60, 96)
        Me.txtTx.Name = "txtTx"
        Me.txtTx.ReadOnly = True
        Me.txtTx.Size = New System.Drawing.Size(502, 20)
        Me.txtTx.TabIndex = 19
        '
        'lblRx
        '
        Me.lblRx.AutoSize = True
        Me.lblRx.Location = New System.Drawing.Point(12, 125)
        Me.lblRx.Name = "lblRx"
        Me.lblRx.Size = New System.Drawing.Size(21, 13)
        Me.lblRx.TabIndex = 20
        Me.lblRx.Text = "Rx"
        '
        'txtRx
        '
        Me.txtRx.Location = New System.Drawing.Point(60, 122)
        Me.txtRx.Name = "txtRx"
        Me.txtRx.ReadOnly = True
        Me.txtRx.Size = New System.Drawing.Size(502, 20)
        Me.txtRx.TabIndex = 21
        '
        'tmrRx
        '
        Me.tmrRx.Enabled = True
        Me.tmrRx.Interval = 50
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 154)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblBaud)
        Me.Controls.Add(Me.txtBaud)
        Me.Controls.Add(Me.lblParity)
        Me.Controls.Add(Me.cboParity)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.lblFunction)
        Me.Controls.Add(Me.cboFunction)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.txtStart)
        Me.Controls.Add(Me.lblNum)
        Me.Controls.Add(Me.txtNum)
        Me.Controls.Add(Me.lblValues)
        Me.Controls.Add(Me.txtValues)
        Me.Controls.Add(Me.cmdSend)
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
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblFunction As System.Windows.Forms.Label
    Friend WithEvents cboFunction As System.Windows.Forms.ComboBox
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents txtNum As System.Windows.Forms.TextBox
    Friend WithEvents lblValues As System.Windows.Forms.Label
    Friend WithEvents txtValues As System.Windows.Forms.TextBox
    Friend WithEvents cmdSend As System.Windows.Forms.Button
    Friend WithEvents lblTx As System.Windows.Forms.Label
    Friend WithEvents txtTx As System.Windows.Forms.TextBox
    Friend WithEvents lblRx As System.Windows.Forms.Label
    Friend WithEvents txtRx As System.Windows.Forms.TextBox
    Friend WithEvents tmrRx As System.Windows.Forms.Timer

End Class
