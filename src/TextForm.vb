' Shows a text, read only, in a window of its own.
Public Class TextForm
    Inherits Form

    ''' <summary>
    ''' Fills the form; word wrap off with both scroll bars keeps long lines unbroken.
    ''' </summary>
    Private ReadOnly tbText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True,
        .ScrollBars = ScrollBars.Both, .WordWrap = False, .BackColor = Color.Gray, .ForeColor = Color.Black}

    Public Sub New()
        Text = "BSP Tool"
        BackColor = Color.Gray
        ClientSize = New Size(617, 409)
        Controls.Add(tbText)
    End Sub

    Public Shared Sub ShowText(text As String, owner As IWin32Window)
        Using form As New TextForm
            form.tbText.Text = text
            ' Blocks until the window closes; a dialog is not disposed on closing, hence the
            ' Using.
            form.ShowDialog(owner)
        End Using
    End Sub
End Class
