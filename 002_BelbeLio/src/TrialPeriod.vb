''' <summary>
''' Shown at start to a copy that is not registered while its trial runs. It only informs: OK
''' closes it and the add-in loads.
''' </summary>
Public Class TrialPeriod
    Inherits Form

    Public Sub New()
        Text = "BelbeLio"
        ClientSize = New Drawing.Size(340, 110)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Dim message As New Label With {.Text = "This copy of BelbeLio is not registered and runs in its 14-day trial period.",
                                       .Location = New Drawing.Point(12, 12), .Size = New Drawing.Size(316, 40)}
        Dim okButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(253, 72)}
        Controls.AddRange({message, okButton})
        AcceptButton = okButton
    End Sub
End Class
