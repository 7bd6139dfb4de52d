Imports System.Configuration

Namespace My

    ' Each window keeps its head's settings under SettingsKey = head serial. Mono's settings base
    ' class neither passes a changed key to its provider nor does its file provider use it, so the
    ' key is handed on here and HeadSettingsProvider stores each key's values under their own names.
    <SettingsProvider(GetType(HeadSettingsProvider))>
    Partial Friend NotInheritable Class MySettings

        Public Shadows Property SettingsKey As String
            Get
                Return MyBase.SettingsKey
            End Get
            Set(value As String)
                MyBase.SettingsKey = value
                Context("SettingsKey") = value
            End Set
        End Property
    End Class

    Friend Class HeadSettingsProvider
        Inherits LocalFileSettingsProvider

        Private Shared Function KeyedCopy(p As SettingsProperty, key As String) As SettingsProperty
            Return New SettingsProperty(p) With {.Name = key & "." & p.Name}
        End Function

        Public Overrides Function GetPropertyValues(context As SettingsContext, collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
            Dim key As String = CStr(context("SettingsKey"))
            If String.IsNullOrEmpty(key) Then Return MyBase.GetPropertyValues(context, collection)
            Dim renamed As New SettingsPropertyCollection()
            For Each p As SettingsProperty In collection
                renamed.Add(KeyedCopy(p, key))
            Next
            Dim stored As SettingsPropertyValueCollection = MyBase.GetPropertyValues(context, renamed)
            Dim values As New SettingsPropertyValueCollection()
            For Each p As SettingsProperty In collection
                values.Add(New SettingsPropertyValue(p) With {.PropertyValue = stored(key & "." & p.Name).PropertyValue, .IsDirty = False})
            Next
            Return values
        End Function

        Public Overrides Sub SetPropertyValues(context As SettingsContext, collection As SettingsPropertyValueCollection)
            Dim key As String = CStr(context("SettingsKey"))
            If String.IsNullOrEmpty(key) Then
                MyBase.SetPropertyValues(context, collection)
                Return
            End If
            Dim renamed As New SettingsPropertyValueCollection()
            For Each v As SettingsPropertyValue In collection
                renamed.Add(New SettingsPropertyValue(KeyedCopy(v.Property, key)) With {.PropertyValue = v.PropertyValue})
            Next
            MyBase.SetPropertyValues(context, renamed)
        End Sub
    End Class
End Namespace
