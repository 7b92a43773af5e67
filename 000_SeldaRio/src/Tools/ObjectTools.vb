Namespace Tools

    Public NotInheritable Class ObjectTools

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Copies the value of every public readable property of the source to the public writable
        ''' property of the same name and a fitting type on the target.
        ''' </summary>
        Public Shared Sub CopyPropertiesTo(Of TS, TD)(source As TS, target As TD)
            For Each sourceProperty In GetType(TS).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                If Not sourceProperty.CanRead OrElse sourceProperty.GetIndexParameters().Length > 0 Then Continue For
                Dim targetProperty = GetType(TD).GetProperty(sourceProperty.Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                If targetProperty Is Nothing OrElse Not targetProperty.CanWrite OrElse targetProperty.GetSetMethod() Is Nothing Then Continue For
                If Not targetProperty.PropertyType.IsAssignableFrom(sourceProperty.PropertyType) Then Continue For
                targetProperty.SetValue(target, sourceProperty.GetValue(source))
            Next
        End Sub

    End Class

    Public Class ExceptionThrownEventArgs
        Inherits EventArgs

        Public ReadOnly Property Exception As Exception

        Public Sub New(ex As Exception)
            _Exception = ex
        End Sub

    End Class

End Namespace
