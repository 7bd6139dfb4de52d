' Stand-in for the third-party TheCodeKing.ActiveButtons library (title-bar buttons). StartForm
' only declares variables of these two types and never uses them, so they carry no members.
Namespace TheCodeKing.ActiveButtons.Controls

    Public Interface IActiveMenu
    End Interface

    Public Class ActiveButton
        Inherits System.Windows.Forms.Button
    End Class
End Namespace
