Partial Public Class PcPlugForm
    Inherits System.Windows.Forms.Form

End Class
