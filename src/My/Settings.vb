Imports System.Configuration

Namespace My

    ' Each window keeps its head's settings under SettingsKey = head serial. Mono's settings base
    ' class doesn't pass a changed key to its provider, nor does its file provider use it, so each
    ' read and write hands the key on here and HeadSettingsProvider stores each key's values under
    ' their own names.
    <SettingsProvider(GetType(HeadSettingsProvider))>
    Partial Friend NotInheritable Class MySettings

        Default Public Overrides Property Item(propertyName As String) As Object
            Get
                Context("SettingsKey") = SettingsKey
                Return MyBase.Item(propertyName)
            End Get
            Set(value As Object)
                Context("SettingsKey") = SettingsKey
                MyBase.Item(propertyName) = value
            End Set
        End Property
    End Class

    ' Every window saves from its own thread into the one user.config: one at a time.
    Friend Class HeadSettingsProvider
        Inherits LocalFileSettingsProvider

        Private Shared ReadOnly FileLock As New Object()

        Private Shared Function KeyedCopy(p As SettingsProperty, key As String) As SettingsProperty
            Return New SettingsProperty(p) With {.Name = key & "." & p.Name}
        End Function

        Public Overrides Function GetPropertyValues(context As SettingsContext, collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
            SyncLock FileLock
                Return KeyedValues(context, collection)
            End SyncLock
        End Function

        Private Function KeyedValues(context As SettingsContext, collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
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
            Dim renamed As New SettingsPropertyValueCollection()
            For Each v As SettingsPropertyValue In collection
                renamed.Add(New SettingsPropertyValue(If(String.IsNullOrEmpty(key), v.Property, KeyedCopy(v.Property, key))) With {.PropertyValue = v.PropertyValue})
            Next
            SyncLock FileLock
                MyBase.SetPropertyValues(context, renamed)
            End SyncLock
        End Sub
    End Class
End Namespace
