Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitArrays()
        cboParity.SelectedIndex = 0
    End Sub

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        OpenComPort1(txtPort.Text, txtBaud.Text, 8, cboParity.Text, 1)
    End Sub
End Class
