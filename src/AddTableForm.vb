''' <summary>
''' Asks for the new worksheet's name. TbName holds it after 确定 and stays Nothing on cancel.
''' </summary>
Public Class AddTableForm
    Public TbName As String

    Private Sub SureButton_Click(sender As Object, e As EventArgs) Handles SureButton.Click
        TbName = TextBox1.Text
        Close()
    End Sub

    Private Sub CannelButton_Click(sender As Object, e As EventArgs) Handles CannelButton.Click
        Close()
    End Sub
End Class
