Module Functions
    ' Key filters for number boxes: each returns True for a key to reject (the caller stores it in
    ' e.Handled). Backspace (8) and Enter (13) always pass.

    Public Function onlyNumbers(ByVal KeyChar As Char) As Boolean
        Return "0123456789-.,".IndexOf(KeyChar) = -1 And Asc(KeyChar) <> 8 And Asc(KeyChar) <> 13
    End Function

    ''' <summary>
    ''' Same filter without the minus sign.
    ''' </summary>
    Public Function onlyNumbers2(ByVal KeyChar As Char) As Boolean
        Return "0123456789.,".IndexOf(KeyChar) = -1 And Asc(KeyChar) <> 8 And Asc(KeyChar) <> 13
    End Function

    ''' <summary>
    ''' One statistics-duration box as a number; a box that is empty or not numeric counts as 0.
    ''' </summary>
    Public Function StatPartToDouble(ByVal text As String) As Double
        If IsNumeric(text) Then Return CDbl(text)
        Return 0
    End Function

    ''' <summary>
    ''' One statistics-duration box as a whole number when its duration is worked out; an empty
    ''' box counts as 0.
    ''' </summary>
    Public Function StatBoxToInt16(ByVal text As String) As Integer
        Return If(text.Trim() = "", 0, Convert.ToInt16(text))
    End Function
End Module
