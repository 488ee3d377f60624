<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddDevice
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
        Me.txNama = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txIPAddress = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txBrandMaker = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txBrandPacker = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txBatchMaker = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txBatchPacker = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txIPHMI = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txPacker = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txVersi = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txNama
        '
        Me.txNama.Location = New System.Drawing.Point(149, 15)
        Me.txNama.Margin = New System.Windows.Forms.Padding(4)
        Me.txNama.Name = "txNama"
        Me.txNama.Size = New System.Drawing.Size(364, 22)
        Me.txNama.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Maker No"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 78)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "IP PLC"
        '
        'txIPAddress
        '
        Me.txIPAddress.Location = New System.Drawing.Point(149, 75)
        Me.txIPAddress.Margin = New System.Windows.Forms.Padding(4)
        Me.txIPAddress.Name = "txIPAddress"
        Me.txIPAddress.Size = New System.Drawing.Size(364, 22)
        Me.txIPAddress.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 110)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "FA Maker"
        '
        'txBrandMaker
        '
        Me.txBrandMaker.Location = New System.Drawing.Point(149, 107)
        Me.txBrandMaker.Margin = New System.Windows.Forms.Padding(4)
        Me.txBrandMaker.MaxLength = 8
        Me.txBrandMaker.Name = "txBrandMaker"
        Me.txBrandMaker.Size = New System.Drawing.Size(364, 22)
        Me.txBrandMaker.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(35, 174)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 17)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "FA Packer"
        '
        'txBrandPacker
        '
        Me.txBrandPacker.Location = New System.Drawing.Point(149, 171)
        Me.txBrandPacker.Margin = New System.Windows.Forms.Padding(4)
        Me.txBrandPacker.MaxLength = 8
        Me.txBrandPacker.Name = "txBrandPacker"
        Me.txBrandPacker.Size = New System.Drawing.Size(364, 22)
        Me.txBrandPacker.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(35, 142)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 17)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Batch Maker"
        '
        'txBatchMaker
        '
        Me.txBatchMaker.Location = New System.Drawing.Point(149, 139)
        Me.txBatchMaker.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchMaker.Name = "txBatchMaker"
        Me.txBatchMaker.Size = New System.Drawing.Size(364, 22)
        Me.txBatchMaker.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(35, 206)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Batch Packer"
        '
        'txBatchPacker
        '
        Me.txBatchPacker.Location = New System.Drawing.Point(149, 203)
        Me.txBatchPacker.Margin = New System.Windows.Forms.Padding(4)
        Me.txBatchPacker.Name = "txBatchPacker"
        Me.txBatchPacker.Size = New System.Drawing.Size(364, 22)
        Me.txBatchPacker.TabIndex = 6
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(352, 295)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(161, 55)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(35, 238)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 17)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "IP HMI"
        '
        'txIPHMI
        '
        Me.txIPHMI.Location = New System.Drawing.Point(149, 235)
        Me.txIPHMI.Margin = New System.Windows.Forms.Padding(4)
        Me.txIPHMI.Name = "txIPHMI"
        Me.txIPHMI.Size = New System.Drawing.Size(364, 22)
        Me.txIPHMI.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(36, 48)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 17)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Packer No"
        '
        'txPacker
        '
        Me.txPacker.Location = New System.Drawing.Point(150, 45)
        Me.txPacker.Margin = New System.Windows.Forms.Padding(4)
        Me.txPacker.Name = "txPacker"
        Me.txPacker.Size = New System.Drawing.Size(364, 22)
        Me.txPacker.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(35, 268)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 17)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Versi"
        '
        'txVersi
        '
        Me.txVersi.Location = New System.Drawing.Point(149, 265)
        Me.txVersi.Margin = New System.Windows.Forms.Padding(4)
        Me.txVersi.Name = "txVersi"
        Me.txVersi.Size = New System.Drawing.Size(364, 22)
        Me.txVersi.TabIndex = 17
        '
        'AddDevice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(566, 353)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txVersi)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txPacker)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txIPHMI)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txBatchPacker)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txBatchMaker)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txBrandPacker)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txBrandMaker)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txIPAddress)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txNama)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "AddDevice"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AddDevice"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txNama As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txBrandMaker As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txBrandPacker As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txBatchMaker As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txBatchPacker As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txIPHMI As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txPacker As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txVersi As System.Windows.Forms.TextBox
End Class
