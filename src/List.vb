' Lists all rows of the table named by the form's caption in a grid, and deletes the selected row
' after a password check and confirmation, then reloads.
Imports System.Data.SqlClient


Public Class List

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim currentRow As Integer = DataGridView1.CurrentCellAddress.Y

        ' Y is -1 when no cell is current, so nothing is deleted.
        If currentRow = -1 Then Exit Sub

        Dim pass As New Password

        pass.ShowDialog()
        pass.Dispose()

        If pass.OK = False Then Exit Sub

        If MsgBox("Apakah anda yakin menghapus?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        Dim da As SqlDataAdapter
        Dim ds As DataSet


        ds = New DataSet


        ' The caption gives the table name, and the key column is that name plus "ID", e.g.
        ' caption Barang gives BarangID.
        da = New SqlDataAdapter("delete " & Me.Text & " where " & Me.Text & "ID=@id", Form1.sql_conn)
        da.SelectCommand.Parameters.AddWithValue("@id", DataGridView1.Item(Me.Text & "ID", currentRow).Value)
        ' Fill runs the delete through the select command and returns no rows.
        da.Fill(ds)

        RefreshDB()
    End Sub

    Sub RefreshDB()
        Dim SDA As New SqlDataAdapter("select * from " & Me.Text, Form1.sql_conn)
        Dim DataTable As New DataTable

        SDA.Fill(DataTable)
        DataGridView1.DataSource = DataTable
    End Sub

    Private Sub List_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshDB()

    End Sub
End Class
