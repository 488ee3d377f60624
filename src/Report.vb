''' <summary>
''' Shows production history from the database in a grid, filtered by type, brand, machine and a
''' date range, and exports that grid to a CSV file. RefreshDB builds one of two queries depending
''' on whether the type box reads "summary", binds the result to DataGridView1, then formats columns
''' by name. The export button refreshes first and then hands the grid to save_csv, which writes the
''' visible columns byte by byte. Report_Load sets the thread culture, and the date text built into
''' both queries depends on it.
''' </summary>
Public Class Report
    Private Sub btRefresh_Click(sender As Object, e As EventArgs) Handles btRefresh.Click
        RefreshDB()
    End Sub
    Sub RefreshDB()
        ' An inline table maps idMachine to a Tipe label, so a row whose idMachine is not in it
        ' gets a NULL Tipe and is dropped by the tipe filter. Each LIKE is '%' + value, which
        ' matches values ending with the typed text: brand "ABC" matches "XABC" but not "ABCX",
        ' and an empty box matches any non-null value. The rtc range is half-open: rows at or
        ' after the start and before the end.
        Dim da As New SqlClient.SqlDataAdapter("select p.*,cp.Tipe,b.DESCRIPTION Batch,src.DESCRIPTION SrcBatch from HistoryNew p left join (select 0 ID,'Maker Out'Tipe union all select 2 ID,'Maker Out'Tipe union all select 4 ID,'Packer In' Tipe union all select 6 ID,'Packer Out' Tipe union all select 8 ID,'Pre RFID' Tipe) cp on p.idMachine=cp.id left join BATCH b on p.BatchID=b.BATCHID left join batch src on p.SrcBatchID=src.batchid where tipe like '%' + @tipe and brand like '%' + @brand and machineno like '%' + @machineno and rtc>='" & dtDari.Value.ToString("dd MMM yyyy HH:mm:ss") & "' and rtc<'" & dtHingga.Value.ToString("dd MMM yyyy HH:mm:ss") & "' order by rtc desc", Form1.sql_conn)
        da.SelectCommand.Parameters.AddWithValue("@tipe", cbTipe.Text)
        da.SelectCommand.Parameters.AddWithValue("@brand", txBrand.Text)
        da.SelectCommand.Parameters.AddWithValue("@machineno", txMachineNo.Text)
        ' ToLower makes the check case-insensitive, so "Summary" also selects this branch.
        If cbTipe.Text.ToLower = "summary" Then
            ' Replacing da drops the three parameters set above, so the summary is filtered only
            ' by the packerin date range. The query groups history by rtcsource, machine and
            ' source machine for two typeids, joins the groups on that same key, and sets Status
            ' to 'Brand Error' when the packer-side brand differs from the maker-side default
            ' brand.
            da = New SqlClient.SqlDataAdapter("select cp.rtcsource MakerOut,preRFID PreRFIDPackerIn,cp2.cnt PreRfidQty,packerin PackerIn,cp.cnt PackerInQty,brpkr.CODE BrandPacker,brmkr.Code BrandMaker,mkr.DESCRIPTION FromMaker,pkr.Description ToPacker, bt.DESCRIPTION BatchPacker,bt.DESCRIPTION BatchMaker,iif (brandpacker<>brandmaker,'Brand Error','OK')Status from (select src_machineid,machineid,rtcsource,max(brandid)brandpacker,max(def_brandid)brandmaker,max(batchid)batchid, max(rtc)packerin,count(*)cnt from history where typeid=4 group by rtcsource,machineid,src_machineid)cp left join (select src_machineid,machineid,rtcsource,max(rtc)preRFID,count(*)cnt from history where typeid=8 group by rtcsource,machineid,src_machineid)cp2 on cp.RTCSOURCE=cp2.RTCSOURCE and cp.MACHINEID=cp2.MACHINEID and cp.SRC_MACHINEID=cp2.SRC_MACHINEID left join brand brpkr on cp.brandpacker=brpkr.BRANDID left join brand brmkr on cp.brandmaker=brmkr.BRANDID left join batch bt on cp.batchid=bt.BATCHID left join machine pkr on cp.MACHINEID=pkr.MACHINEID left join machine mkr on cp.SRC_MACHINEID=mkr.MACHINEID where cp.packerin>='" & _
               dtDari.Value.ToString("dd MMM yyyy HH:mm:ss") & "' and cp.packerin<'" & dtHingga.Value.ToString("dd MMM yyyy HH:mm:ss") & "' order by cp.packerin desc", Form1.sql_conn)
            Dim ds As New DataSet
            da.Fill(ds)
            ' Binding a new table rebuilds the columns, so the formats and widths below are
            ' reapplied on every refresh and rely on the aliases in the query.
            DataGridView1.DataSource = ds.Tables(0)
            DataGridView1.Columns("PreRFIDPackerIn").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("PreRFIDPackerIn").Width = 130
            DataGridView1.Columns("PackerIn").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("PackerIn").Width = 130
            DataGridView1.Columns("MakerOut").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("MakerOut").Width = 130
        Else
            Dim ds As New DataSet
            da.Fill(ds)
            DataGridView1.DataSource = ds.Tables(0)
            ' Each line looks a column up by name, so a name the HistoryNew select does not return
            ' makes Columns(...) Nothing and the member access throws.
            DataGridView1.Columns("IDMachine").Visible = False
            DataGridView1.Columns("SrcIDMachine").Visible = False
            DataGridView1.Columns("TipeMachine").Visible = False
            DataGridView1.Columns("SrcTipeMachine").Visible = False
            DataGridView1.Columns("Cnt").Visible = False
            DataGridView1.Columns("BatchID").Visible = False
            DataGridView1.Columns("SrcBatchID").Visible = False
            DataGridView1.Columns("HistoryNewID").Visible = False
            DataGridView1.Columns("RTC").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("RTC").Width = 130
            DataGridView1.Columns("SrcRTC").DefaultCellStyle.Format = "dd MMM yyyy HH:mm:ss"
            DataGridView1.Columns("SrcRTC").Width = 130

            DataGridView1.Columns("Brand").Width = 80
            DataGridView1.Columns("DefBrand").Width = 80
            DataGridView1.Columns("MachineNo").Width = 50
            DataGridView1.Columns("MachineNo").HeaderText = "Machine To"
            DataGridView1.Columns("SrcMachineNo").Width = 50
            DataGridView1.Columns("SrcMachineNo").HeaderText = "Machine From"
        End If
    End Sub

    Private Sub Report_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The "dd MMM" date text in the queries takes its month names from the current culture;
        ' en-US fixes them to English abbreviations.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")
        ' This only preselects an entry in cbTipe; no data is loaded until a button runs
        ' RefreshDB.
        cbTipe.SelectedIndex = 4
    End Sub


    Private Sub btSaveCSV_Click(sender As Object, e As EventArgs) Handles btSaveCSV.Click
        ' Refreshing first makes the file match the current filters rather than whatever the grid
        ' last showed.
        RefreshDB()
        If DataGridView1.RowCount = 0 Then
            MsgBox("Tabel kosong")
            Exit Sub
        End If

        SaveFileDialog1.DefaultExt = "csv"
        SaveFileDialog1.Filter = "Excel files (*.csv)|*.csv"

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' FileMode.Create overwrites any existing file and is what makes save_csv write the
            ' header row.
            save_csv(SaveFileDialog1.FileName, DataGridView1, IO.FileMode.Create, 0)
        End If
    End Sub
    ''' <summary>
    ''' Every byte is XORed with xorKey, and 0 leaves the text unchanged. The function says why
    ''' and returns False without writing when the file cannot be opened.
    ''' </summary>
    Function save_csv(ByVal filename As String, ByVal dg As DataGridView, ByVal mode As IO.FileMode, ByVal xorKey As Byte) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim fs As IO.FileStream
        Try
            fs = New IO.FileStream(filename, mode)
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        Try
            ' Only Create writes a header, so a caller passing Append adds data rows beneath the
            ' header already in the file.
            If mode = IO.FileMode.Create Then
                For k = 0 To dg.Columns.Count - 1
                    If dg.Columns(k).Visible Then
                        For j = 1 To dg.Columns(k).HeaderText.Length
                            fs.WriteByte(Asc(Mid(dg.Columns(k).HeaderText, j, 1)) Xor xorKey)
                        Next
                        ' The separator is skipped only when k is the last column index, and data
                        ' rows use the same rule, so fields line up under their headers.
                        If k <> dg.Columns.Count - 1 Then fs.WriteByte(Asc(",") Xor xorKey)
                    End If
                Next
                fs.WriteByte(Asc(Chr(13)) Xor xorKey)
                fs.WriteByte(Asc(Chr(10)) Xor xorKey)
            End If

            ' With no rows it leaves after the header and returns False, while Finally still
            ' closes the file.
            If dg.RowCount = 0 Then
                Exit Function
            End If

            ' i counts from 1, so the grid row index is i - 1.
            For i = 1 To dg.RowCount
                For k = 0 To dg.Columns.Count - 1
                    If dg.Columns(k).Visible Then
                        For j = 1 To dg(k, i - 1).Value.ToString.Length
                            Dim c As Char = Mid(dg(k, i - 1).Value.ToString, j, 1)
                            ' Fields are written unquoted, so a comma inside a value becomes a
                            ' period: "1,5" is written as "1.5".
                            If c = "," Then c = "."
                            fs.WriteByte(Asc(c) Xor xorKey)
                        Next
                        If k <> dg.Columns.Count - 1 Then fs.WriteByte(Asc(",") Xor xorKey)
                    End If

                Next
                ' Each data row ends with CR LF, the same terminator as the header.
                fs.WriteByte(Asc(Chr(13)) Xor xorKey)
                fs.WriteByte(Asc(Chr(10)) Xor xorKey)
            Next
            Return True
        Finally
            ' Once the stream is open, Finally closes it on every path, including when a write
            ' throws.
            fs.Close()
        End Try

    End Function
End Class
