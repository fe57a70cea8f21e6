''' <summary>
''' Prompts for a map name, fills the box with NewMap once the form is shown, and stores the entered
''' text in fName for the caller to read.
''' </summary>
Public Class fclsNewMap

    Public fName As String

    Private Sub fclsNewMap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub fclsNewMap_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtName.Text = "NewMap"
        txtName.Focus()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        fName = txtName.Text
    End Sub

    Private Sub txtName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            fName = txtName.Text
            ' Enter both captures the name and sets an OK result, which ends a ShowDialog call, so
            ' the keyboard path needs no button press.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
