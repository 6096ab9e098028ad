''' <summary>
''' The About dialog: the program's product name and version, and a button that closes it.
''' </summary>
Public Class info
    Inherits Form

    Public Sub New()
        Dim lblInfo As New Label() With {.AutoSize = True, .Location = New Point(12, 12),
            .Text = Application.ProductName & " " & Application.ProductVersion}
        Dim cmdOK As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(12, 40)}
        Controls.Add(lblInfo)
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
        Text = "About"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(220, 75)
    End Sub
End Class
