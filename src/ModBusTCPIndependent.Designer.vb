<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModBusTCPIndependent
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
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txBatchMakerPLC = New System.Windows.Forms.TextBox()
        Me.txBatchPackerPLC = New System.Windows.Forms.TextBox()
        Me.txBatchMaker = New System.Windows.Forms.TextBox()
        Me.txBatchPacker = New System.Windows.Forms.TextBox()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.txBrandPackerPLC = New System.Windows.Forms.TextBox()
        Me.txBrandMakerPLC = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txTipe = New System.Windows.Forms.TextBox()
        Me.txMachine = New System.Windows.Forms.TextBox()
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.lbRTC = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.txBrandMaker = New System.Windows.Forms.TextBox()
        Me.txBrandPacker = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txIPAddress = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txMachinePLC = New System.Windows.Forms.TextBox()
        Me.txTipePLC = New System.Windows.Forms.TextBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer2
        '
        Me.Timer2.Interval = 300
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(732, 316)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 17)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Batch Packer"
        '
        'txBatchMakerPLC
        '
        Me.txBatchMakerPLC.Location = New System.Drawing.Point(936, 345)
        Me.txBatchMakerPLC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBatchMakerPLC.Name = "txBatchMakerPLC"
        Me.txBatchMakerPLC.Size = New System.Drawing.Size(87, 22)
        Me.txBatchMakerPLC.TabIndex = 39
        '
        'txBatchPackerPLC
        '
        Me.txBatchPackerPLC.Location = New System.Drawing.Point(936, 313)
        Me.txBatchPackerPLC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBatchPackerPLC.Name = "txBatchPackerPLC"
        Me.txBatchPackerPLC.Size = New System.Drawing.Size(87, 22)
        Me.txBatchPackerPLC.TabIndex = 38
        '
        'txBatchMaker
        '
        Me.txBatchMaker.Location = New System.Drawing.Point(836, 345)
        Me.txBatchMaker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBatchMaker.Name = "txBatchMaker"
        Me.txBatchMaker.Size = New System.Drawing.Size(91, 22)
        Me.txBatchMaker.TabIndex = 37
        Me.txBatchMaker.Text = "5678"
        '
        'txBatchPacker
        '
        Me.txBatchPacker.Location = New System.Drawing.Point(836, 313)
        Me.txBatchPacker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBatchPacker.Name = "txBatchPacker"
        Me.txBatchPacker.Size = New System.Drawing.Size(91, 22)
        Me.txBatchPacker.TabIndex = 36
        Me.txBatchPacker.Text = "1234"
        '
        'Timer3
        '
        Me.Timer3.Interval = 5000
        '
        'txBrandPackerPLC
        '
        Me.txBrandPackerPLC.Location = New System.Drawing.Point(936, 270)
        Me.txBrandPackerPLC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBrandPackerPLC.Name = "txBrandPackerPLC"
        Me.txBrandPackerPLC.Size = New System.Drawing.Size(87, 22)
        Me.txBrandPackerPLC.TabIndex = 35
        '
        'txBrandMakerPLC
        '
        Me.txBrandMakerPLC.Location = New System.Drawing.Point(936, 238)
        Me.txBrandMakerPLC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBrandMakerPLC.Name = "txBrandMakerPLC"
        Me.txBrandMakerPLC.Size = New System.Drawing.Size(87, 22)
        Me.txBrandMakerPLC.TabIndex = 34
        '
        'txTipe
        '
        Me.txTipe.Location = New System.Drawing.Point(836, 124)
        Me.txTipe.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txTipe.Name = "txTipe"
        Me.txTipe.Size = New System.Drawing.Size(91, 22)
        Me.txTipe.TabIndex = 32
        Me.txTipe.Text = "M"
        '
        'txMachine
        '
        Me.txMachine.Location = New System.Drawing.Point(836, 154)
        Me.txMachine.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txMachine.Name = "txMachine"
        Me.txMachine.Size = New System.Drawing.Size(91, 22)
        Me.txMachine.TabIndex = 31
        Me.txMachine.Text = "33"
        '
        'Timer4
        '
        Me.Timer4.Enabled = True
        '
        'lbRTC
        '
        Me.lbRTC.AutoSize = True
        Me.lbRTC.Location = New System.Drawing.Point(732, 79)
        Me.lbRTC.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbRTC.Name = "lbRTC"
        Me.lbRTC.Size = New System.Drawing.Size(36, 17)
        Me.lbRTC.TabIndex = 29
        Me.lbRTC.Text = "RTC"
        Me.lbRTC.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(16, 15)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(631, 350)
        Me.DataGridView1.TabIndex = 26
        '
        'txBrandMaker
        '
        Me.txBrandMaker.Location = New System.Drawing.Point(836, 238)
        Me.txBrandMaker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBrandMaker.Name = "txBrandMaker"
        Me.txBrandMaker.Size = New System.Drawing.Size(91, 22)
        Me.txBrandMaker.TabIndex = 42
        Me.txBrandMaker.Text = "7AELU"
        '
        'txBrandPacker
        '
        Me.txBrandPacker.Location = New System.Drawing.Point(836, 270)
        Me.txBrandPacker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txBrandPacker.Name = "txBrandPacker"
        Me.txBrandPacker.Size = New System.Drawing.Size(91, 22)
        Me.txBrandPacker.TabIndex = 43
        Me.txBrandPacker.Text = "7AFTA"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(732, 241)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "Brand Maker"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(732, 273)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 17)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "Brand Packer"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(732, 348)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 17)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Batch Maker"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(960, 218)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 17)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "PLC"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(732, 128)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 17)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Machine"
        '
        'txIPAddress
        '
        Me.txIPAddress.Location = New System.Drawing.Point(836, 15)
        Me.txIPAddress.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txIPAddress.Name = "txIPAddress"
        Me.txIPAddress.Size = New System.Drawing.Size(187, 22)
        Me.txIPAddress.TabIndex = 49
        Me.txIPAddress.Text = "192.168.1.60"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(732, 18)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 17)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "IP PLC"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1032, 12)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 51
        Me.Button1.Text = "Connect"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1032, 65)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 49)
        Me.Button2.TabIndex = 52
        Me.Button2.Text = "Get Data"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(1032, 238)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(100, 49)
        Me.Button3.TabIndex = 53
        Me.Button3.Text = "Set Brand Maker"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(16, 480)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(100, 49)
        Me.Button4.TabIndex = 55
        Me.Button4.Text = "Send Command"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(16, 428)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(629, 22)
        Me.TextBox1.TabIndex = 56
        Me.TextBox1.Text = "00  09  00  00  00  11  01  10  44  00  00  05  0A  01 01  00  02  00  03  00  04" & _
    ""
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(1032, 164)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(100, 49)
        Me.Button5.TabIndex = 57
        Me.Button5.Text = "Reset Error"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(735, 191)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(91, 22)
        Me.TextBox2.TabIndex = 58
        Me.TextBox2.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(652, 195)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 17)
        Me.Label8.TabIndex = 59
        Me.Label8.Text = "HMI Error"
        Me.Label8.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(663, 428)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(687, 22)
        Me.TextBox3.TabIndex = 60
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(401, 480)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(100, 21)
        Me.CheckBox1.TabIndex = 62
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(509, 458)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(687, 22)
        Me.TextBox4.TabIndex = 63
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(959, 103)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 17)
        Me.Label9.TabIndex = 66
        Me.Label9.Text = "PLC"
        '
        'txMachinePLC
        '
        Me.txMachinePLC.Location = New System.Drawing.Point(935, 155)
        Me.txMachinePLC.Margin = New System.Windows.Forms.Padding(4)
        Me.txMachinePLC.Name = "txMachinePLC"
        Me.txMachinePLC.Size = New System.Drawing.Size(87, 22)
        Me.txMachinePLC.TabIndex = 65
        '
        'txTipePLC
        '
        Me.txTipePLC.Location = New System.Drawing.Point(935, 123)
        Me.txTipePLC.Margin = New System.Windows.Forms.Padding(4)
        Me.txTipePLC.Name = "txTipePLC"
        Me.txTipePLC.Size = New System.Drawing.Size(87, 22)
        Me.txTipePLC.TabIndex = 64
        '
        'ModBusTCPIndependent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1367, 381)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txMachinePLC)
        Me.Controls.Add(Me.txTipePLC)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txIPAddress)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txBrandPacker)
        Me.Controls.Add(Me.txBrandMaker)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txBatchMakerPLC)
        Me.Controls.Add(Me.txBatchPackerPLC)
        Me.Controls.Add(Me.txBatchMaker)
        Me.Controls.Add(Me.txBatchPacker)
        Me.Controls.Add(Me.txBrandPackerPLC)
        Me.Controls.Add(Me.txBrandMakerPLC)
        Me.Controls.Add(Me.txTipe)
        Me.Controls.Add(Me.txMachine)
        Me.Controls.Add(Me.lbRTC)
        Me.Controls.Add(Me.DataGridView1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "ModBusTCPIndependent"
        Me.Text = "ModBusTCPIndependent"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txBatchMakerPLC As System.Windows.Forms.TextBox
    Friend WithEvents txBatchPackerPLC As System.Windows.Forms.TextBox
    Friend WithEvents txBatchMaker As System.Windows.Forms.TextBox
    Friend WithEvents txBatchPacker As System.Windows.Forms.TextBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents txBrandPackerPLC As System.Windows.Forms.TextBox
    Friend WithEvents txBrandMakerPLC As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txTipe As System.Windows.Forms.TextBox
    Friend WithEvents txMachine As System.Windows.Forms.TextBox
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents lbRTC As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents txBrandMaker As System.Windows.Forms.TextBox
    Friend WithEvents txBrandPacker As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txMachinePLC As System.Windows.Forms.TextBox
    Friend WithEvents txTipePLC As System.Windows.Forms.TextBox
End Class
