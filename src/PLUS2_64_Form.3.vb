Partial Public Class PLUS2_64_Form
    Inherits System.Windows.Forms.Form

End Class
