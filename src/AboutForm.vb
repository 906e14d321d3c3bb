''' <summary>
''' Shows "版本" followed by AppVersion when the form loads, and closes it when the sure button is
''' clicked.
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        VersionLabel.Text = "版本 " + AppVersion
    End Sub

    Private Sub SureButton_Click(sender As Object, e As EventArgs) Handles SureButton.Click
        Close()
    End Sub
End Class
