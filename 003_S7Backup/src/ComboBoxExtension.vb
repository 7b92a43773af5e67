Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Public Module ComboBoxExtension
    <Extension>
    Public Sub RefreshItems(ByVal cb As ComboBox)
        Dim i As Integer = cb.SelectedIndex

        ' Reflection reaches the control's own non-public instance RefreshItems, which this
        ' extension shadows by name but cannot call directly.
        Dim method As MethodInfo = cb.GetType().GetMethod("RefreshItems", BindingFlags.NonPublic Or BindingFlags.Instance)

        ' Nothing passes an empty argument list.
        method.Invoke(cb, Nothing)

        ' This restores the selection, which the rebuild can reset.
        cb.SelectedIndex = i
    End Sub
End Module
