''' <summary>
''' Dialog form for entering device details that reports whether it was confirmed. Clicking Button1
''' sets the public OK flag and closes the form, so a caller can read OK after the form closes. The
''' txNama field accepts only digit keys and backspace.
''' </summary>
Public Class AddDevice
    ''' <summary>
    ''' Stays False unless the form was closed through Button1.
    ''' </summary>
    Public OK As Boolean = False

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        OK = True
        Me.Close()

    End Sub

    Private Sub txNama_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txNama.KeyPress

        ' Keys '0' through '9' and character code 8 (backspace) pass through, while typing 'a'
        ' falls to Else.
        If (e.KeyChar >= "0" And e.KeyChar <= "9") Or Asc(e.KeyChar) = 8 Then
            'nothing to do here. It allows the operation
        Else
            ' Marking the key as handled stops the character from reaching the text box.
            e.Handled = True
        End If
    End Sub

    Private Sub txIPAddress_TextChanged(sender As Object, e As EventArgs) Handles txIPAddress.TextChanged

    End Sub

    Private Sub txBrandMaker_TextChanged(sender As Object, e As EventArgs) Handles txBrandMaker.TextChanged

    End Sub

    Private Sub txBrandMaker_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txBrandMaker.KeyPress

    End Sub

    Private Sub txBrandPacker_TextChanged(sender As Object, e As EventArgs) Handles txBrandPacker.TextChanged

    End Sub

    Private Sub txBrandPacker_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txBrandPacker.KeyPress

    End Sub

    Private Sub AddDevice_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txNama_TextChanged(sender As Object, e As EventArgs) Handles txNama.TextChanged

    End Sub

    Private Sub txNama_MouseClick(sender As Object, e As MouseEventArgs) Handles txNama.MouseClick
    End Sub
End Class
