''' <summary>
''' Holds no logic; the caller acts on the DialogResult of the button pressed. No password is kept anywhere to check the text against.
''' </summary>
Public Class EEPROM_PW

End Class
