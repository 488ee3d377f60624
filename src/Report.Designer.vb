<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Report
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
        Me.dtDari = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtHingga = New System.Windows.Forms.DateTimePicker()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btRefresh = New System.Windows.Forms.Button()
        Me.cbTipe = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txMachineNo = New System.Windows.Forms.TextBox()
        Me.txBrand = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.btSaveCSV = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtDari
        '
        Me.dtDari.CustomFormat = "dd MMM yyyy HH:mm:ss"
        Me.dtDari.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDari.Location = New System.Drawing.Point(16, 15)
        Me.dtDari.Margin = New System.Windows.Forms.Padding(4)
        Me.dtDari.Name = "dtDari"
        Me.dtDari.Size = New System.Drawing.Size(265, 22)
        Me.dtDari.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(291, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "s/d"
        '
        'dtHingga
        '
        Me.dtHingga.CustomFormat = "dd MMM yyyy HH:mm:ss"
        Me.dtHingga.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtHingga.Location = New System.Drawing.Point(329, 15)
        Me.dtHingga.Margin = New System.Windows.Forms.Padding(4)
        Me.dtHingga.Name = "dtHingga"
        Me.dtHingga.Size = New System.Drawing.Size(265, 22)
        Me.dtHingga.TabIndex = 2
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(16, 80)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(1452, 459)
        Me.DataGridView1.TabIndex = 3
        '
        'btRefresh
        '
        Me.btRefresh.Location = New System.Drawing.Point(1216, 12)
        Me.btRefresh.Margin = New System.Windows.Forms.Padding(4)
        Me.btRefresh.Name = "btRefresh"
        Me.btRefresh.Size = New System.Drawing.Size(100, 28)
        Me.btRefresh.TabIndex = 4
        Me.btRefresh.Text = "Refresh"
        Me.btRefresh.UseVisualStyleBackColor = True
        '
        'cbTipe
        '
        Me.cbTipe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipe.FormattingEnabled = True
        Me.cbTipe.Items.AddRange(New Object() {"%", "Maker Out", "Packer In", "Pre RFID", "Summary"})
        Me.cbTipe.Location = New System.Drawing.Point(677, 15)
        Me.cbTipe.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTipe.Name = "cbTipe"
        Me.cbTipe.Size = New System.Drawing.Size(160, 24)
        Me.cbTipe.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(632, 18)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Tipe"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(913, 21)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Machine No"
        '
        'txMachineNo
        '
        Me.txMachineNo.Location = New System.Drawing.Point(1008, 16)
        Me.txMachineNo.Margin = New System.Windows.Forms.Padding(4)
        Me.txMachineNo.Name = "txMachineNo"
        Me.txMachineNo.Size = New System.Drawing.Size(132, 22)
        Me.txMachineNo.TabIndex = 8
        '
        'txBrand
        '
        Me.txBrand.Location = New System.Drawing.Point(677, 48)
        Me.txBrand.Margin = New System.Windows.Forms.Padding(4)
        Me.txBrand.Name = "txBrand"
        Me.txBrand.Size = New System.Drawing.Size(160, 22)
        Me.txBrand.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(623, 52)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Brand"
        '
        'btSaveCSV
        '
        Me.btSaveCSV.Location = New System.Drawing.Point(1342, 12)
        Me.btSaveCSV.Name = "btSaveCSV"
        Me.btSaveCSV.Size = New System.Drawing.Size(113, 29)
        Me.btSaveCSV.TabIndex = 11
        Me.btSaveCSV.Text = "Save CSV"
        Me.btSaveCSV.UseVisualStyleBackColor = True
        '
        'Report
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1484, 554)
        Me.Controls.Add(Me.btSaveCSV)
        Me.Controls.Add(Me.txBrand)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txMachineNo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbTipe)
        Me.Controls.Add(Me.btRefresh)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.dtHingga)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtDari)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Report"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtDari As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtHingga As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btRefresh As System.Windows.Forms.Button
    Friend WithEvents cbTipe As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txMachineNo As System.Windows.Forms.TextBox
    Friend WithEvents txBrand As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents btSaveCSV As Button
End Class
