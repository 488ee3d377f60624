<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModBusTCP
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tmCekStatus = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.lbRTC = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.txMachine = New System.Windows.Forms.TextBox()
        Me.txTipe = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.txBrandMakerPLC = New System.Windows.Forms.TextBox()
        Me.txBrandPackerPLC = New System.Windows.Forms.TextBox()
        Me.txBatchPacker = New System.Windows.Forms.TextBox()
        Me.txBatchMaker = New System.Windows.Forms.TextBox()
        Me.txBatchMakerPLC = New System.Windows.Forms.TextBox()
        Me.txBatchPackerPLC = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.tmPing = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txBatchReadM = New System.Windows.Forms.TextBox()
        Me.txBatchReadP = New System.Windows.Forms.TextBox()
        Me.txStep = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer1
        '
        '
        'tmCekStatus
        '
        Me.tmCekStatus.Interval = 300
        '
        'DataGridView1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Location = New System.Drawing.Point(16, 25)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.Size = New System.Drawing.Size(631, 655)
        Me.DataGridView1.TabIndex = 3
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(776, 81)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(100, 21)
        Me.CheckBox1.TabIndex = 5
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'lbRTC
        '
        Me.lbRTC.AutoSize = True
        Me.lbRTC.Location = New System.Drawing.Point(720, 351)
        Me.lbRTC.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbRTC.Name = "lbRTC"
        Me.lbRTC.Size = New System.Drawing.Size(36, 17)
        Me.lbRTC.TabIndex = 11
        Me.lbRTC.Text = "RTC"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(668, 516)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(100, 39)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Get Data"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(920, 516)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(136, 39)
        Me.Button5.TabIndex = 14
        Me.Button5.Text = "Set Machine"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'txMachine
        '
        Me.txMachine.Location = New System.Drawing.Point(732, 458)
        Me.txMachine.Margin = New System.Windows.Forms.Padding(4)
        Me.txMachine.Name = "txMachine"
        Me.txMachine.Size = New System.Drawing.Size(132, 22)
        Me.txMachine.TabIndex = 15
        '
        'txTipe
        '
        Me.txTipe.Location = New System.Drawing.Point(665, 458)
        Me.txTipe.Margin = New System.Windows.Forms.Padding(4)
        Me.txTipe.Name = "txTipe"
        Me.txTipe.Size = New System.Drawing.Size(57, 22)
        Me.txTipe.TabIndex = 16
        Me.txTipe.Text = "M"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(776, 516)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 39)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "Set Batch"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Timer3
        '
        Me.Timer3.Interval = 5000
        '
        'txBrandMakerPLC
        '
        Me.txBrandMakerPLC.Location = New System.Drawing.Point(839, 384)
        Me.txBrandMakerPLC.Margin = New System.Windows.Forms.Padding(4)
        Me.txBrandMakerPLC.Name = "txBrandMakerPLC"
        Me.txBrandMakerPLC.Size = New System.Drawing.Size(132, 22)
        Me.txBrandMakerPLC.TabIndex = 18
        '
        'txBrandPackerPLC
        '
        Me.txBrandPackerPLC.Location = New System.Drawing.Point(839, 416)
        Me.txBrandPackerPLC.Margin = New System.Windows.Forms.Padding(4)
        Me.txBrandPackerPLC.Name = "txBrandPackerPLC"
        Me.txBrandPackerPLC.Size = New System.Drawing.Size(132, 22)
        Me.txBrandPackerPLC.TabIndex = 19
        '
        'txBatchPacker
        '
        Me.txBatchPacker.Location = New System.Drawing.Point(824, 623)
        Me.txBatchPacker.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchPacker.Name = "txBatchPacker"
        Me.txBatchPacker.Size = New System.Drawing.Size(132, 22)
        Me.txBatchPacker.TabIndex = 20
        '
        'txBatchMaker
        '
        Me.txBatchMaker.Location = New System.Drawing.Point(965, 623)
        Me.txBatchMaker.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchMaker.Name = "txBatchMaker"
        Me.txBatchMaker.Size = New System.Drawing.Size(132, 22)
        Me.txBatchMaker.TabIndex = 21
        '
        'txBatchMakerPLC
        '
        Me.txBatchMakerPLC.Location = New System.Drawing.Point(839, 285)
        Me.txBatchMakerPLC.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchMakerPLC.Name = "txBatchMakerPLC"
        Me.txBatchMakerPLC.Size = New System.Drawing.Size(132, 22)
        Me.txBatchMakerPLC.TabIndex = 23
        '
        'txBatchPackerPLC
        '
        Me.txBatchPackerPLC.Location = New System.Drawing.Point(839, 315)
        Me.txBatchPackerPLC.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchPackerPLC.Name = "txBatchPackerPLC"
        Me.txBatchPackerPLC.Size = New System.Drawing.Size(132, 22)
        Me.txBatchPackerPLC.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(820, 603)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 17)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Packer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(961, 603)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 17)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Maker"
        '
        'Timer4
        '
        Me.Timer4.Enabled = True
        '
        'tmPing
        '
        Me.tmPing.Interval = 5000
        '
        'Timer5
        '
        Me.Timer5.Interval = 1000
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(742, 387)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Brand Maker"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(737, 419)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 17)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Brand Packer"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(742, 288)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 17)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Batch Maker"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(737, 318)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 17)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Batch Packer"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(736, 221)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 17)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Batch Read P"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(734, 191)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 17)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Batch Read M"
        '
        'txBatchReadM
        '
        Me.txBatchReadM.Location = New System.Drawing.Point(839, 188)
        Me.txBatchReadM.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchReadM.Name = "txBatchReadM"
        Me.txBatchReadM.Size = New System.Drawing.Size(132, 22)
        Me.txBatchReadM.TabIndex = 31
        '
        'txBatchReadP
        '
        Me.txBatchReadP.Location = New System.Drawing.Point(839, 218)
        Me.txBatchReadP.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchReadP.Name = "txBatchReadP"
        Me.txBatchReadP.Size = New System.Drawing.Size(132, 22)
        Me.txBatchReadP.TabIndex = 30
        '
        'txStep
        '
        Me.txStep.Location = New System.Drawing.Point(839, 128)
        Me.txStep.Name = "txStep"
        Me.txStep.Size = New System.Drawing.Size(205, 22)
        Me.txStep.TabIndex = 34
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(792, 131)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 17)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Step"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(759, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 17)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Label10"
        '
        'ModBusTCP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1192, 570)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txStep)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txBatchReadM)
        Me.Controls.Add(Me.txBatchReadP)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txBatchMakerPLC)
        Me.Controls.Add(Me.txBatchPackerPLC)
        Me.Controls.Add(Me.txBatchMaker)
        Me.Controls.Add(Me.txBatchPacker)
        Me.Controls.Add(Me.txBrandPackerPLC)
        Me.Controls.Add(Me.txBrandMakerPLC)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txTipe)
        Me.Controls.Add(Me.txMachine)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.lbRTC)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ModBusTCP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ModBusTCP"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents tmCekStatus As System.Windows.Forms.Timer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents lbRTC As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents txMachine As System.Windows.Forms.TextBox
    Friend WithEvents txTipe As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents txBrandMakerPLC As System.Windows.Forms.TextBox
    Friend WithEvents txBrandPackerPLC As System.Windows.Forms.TextBox
    Friend WithEvents txBatchPacker As System.Windows.Forms.TextBox
    Friend WithEvents txBatchMaker As System.Windows.Forms.TextBox
    Friend WithEvents txBatchMakerPLC As System.Windows.Forms.TextBox
    Friend WithEvents txBatchPackerPLC As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents tmPing As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txBatchReadM As System.Windows.Forms.TextBox
    Friend WithEvents txBatchReadP As System.Windows.Forms.TextBox
    Friend WithEvents txStep As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
