''' <summary>
''' Shown at start once the trial is over. Register hands the user name and key to
''' Connect.RegisterUser, which stores them; whether they are accepted is decided afterwards by
''' registerCheck. Close leaves without registering.
''' </summary>
Public Class TrialEnd
    Inherits Form

    Private ReadOnly userNameBox As New TextBox With {.Location = New Drawing.Point(90, 52), .Size = New Drawing.Size(238, 20)}
    Private ReadOnly keyCodeBox As New TextBox With {.Location = New Drawing.Point(90, 80), .Size = New Drawing.Size(238, 20)}

    Public Sub New()
        Text = "BelbeLio"
        ClientSize = New Drawing.Size(340, 150)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Dim message As New Label With {.Text = "The trial period of BelbeLio is over. Enter your user name and key to register.",
                                       .Location = New Drawing.Point(12, 12), .Size = New Drawing.Size(316, 36)}
        Dim registerButton As New Button With {.Text = "Register", .Location = New Drawing.Point(172, 114)}
        Dim closeButton As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(253, 114)}
        AddHandler registerButton.Click, AddressOf RegisterButton_Click
        Controls.AddRange({message, New Label With {.Text = "User name", .AutoSize = True, .Location = New Drawing.Point(12, 55)}, userNameBox,
                           New Label With {.Text = "Key", .AutoSize = True, .Location = New Drawing.Point(12, 83)}, keyCodeBox, registerButton, closeButton})
        CancelButton = closeButton
    End Sub

    Private Sub RegisterButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim registration As New Connect
        registration.RegisterUser(userNameBox.Text, keyCodeBox.Text)
        DialogResult = DialogResult.OK
    End Sub
End Class
