Partial Class Keyboard
    Inherits System.Windows.Forms.Panel

    Private TB1 As TextBox

End Class
