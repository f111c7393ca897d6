''' <summary>
''' Declares a Windows Forms form; the body shown adds no members to Form.
''' </summary>
Public Class Licencja
    Inherits System.Windows.Forms.Form
End Class
