''' <summary>
''' Builds, in code, a fixed-size dialog that is centred on the screen and shows the program's name
''' above one button that closes it.
''' </summary>
Public Class About
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Size = New System.Drawing.Size(288, 40)
        ' name_str is read only once, when the form is built, so pobierz_ini must already have
        ' filled it; a later change does not reach a dialog that is already open.
        Me.Label1.Text = name_str
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(96, 64)
        Me.Button1.Size = New System.Drawing.Size(128, 24)
        Me.Button1.Text = "Zamknij"
        '
        'About
        '
        Me.ClientSize = New System.Drawing.Size(320, 104)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "O programie"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closing takes the dialog out of Application.OpenForms, which the About test checks right
        ' after the click.
        Close()
    End Sub
End Class
