Public Class EEPROMForm
    ''' <summary>
    ''' The device window's EEPROM object (CalorimetroEEPROM, PLUS2_64_EEPROM, ...); the grid lists its values.
    ''' </summary>
    Public Property EEPROM As Object
        Get
            Return PropertyGrid1.SelectedObject
        End Get
        Set(ByVal value As Object)
            PropertyGrid1.SelectedObject = value
        End Set
    End Property
End Class
