Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Threading

Namespace Localization

    ''' <summary>
    ''' A text that a form or control holds for its code (messages, tool tips, list entries). Like a
    ''' control's text it is set from the form's resources and follows the UI culture.
    ''' </summary>
    Public Class LocalizedText
        Inherits Component

        <Localizable(True)>
        Public Property Text As String = ""

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    Public NotInheritable Class UICultureChanger

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Raised after the UI culture changed and the open forms took the new texts.
        ''' </summary>
        Public Shared Event UICultureChanged As EventHandler

        ''' <summary>
        ''' Sets the UI culture, reads the texts of the open forms, their user controls and the
        ''' components they hold anew from their resources, then raises UICultureChanged.
        ''' </summary>
        Public Shared Sub ChangeUICulture(culture As CultureInfo)
            Thread.CurrentThread.CurrentUICulture = culture
            CultureInfo.DefaultThreadCurrentUICulture = culture
            For Each form In Application.OpenForms.Cast(Of Form).ToList
                ApplyTexts(form)
            Next
            RaiseEvent UICultureChanged(Nothing, EventArgs.Empty)
        End Sub

        Private Shared Sub ApplyTexts(owner As Object)
            Dim resources As New ComponentResourceManager(owner.GetType)
            Try
                resources.GetResourceSet(CultureInfo.InvariantCulture, True, True)
            Catch ex As MissingManifestResourceException
                Return
            End Try
            ApplyTexts(resources, owner, "$this")
            ' The designer names the resources after the fields; VB keeps WithEvents fields as _Name.
            For Each field In owner.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                Dim value = TryCast(field.GetValue(owner), Component)
                If value Is Nothing Then Continue For
                ApplyTexts(resources, value, field.Name.TrimStart("_"c))
                If TypeOf value Is UserControl Then ApplyTexts(value)
            Next
        End Sub

        Private Shared Sub ApplyTexts(resources As ComponentResourceManager, target As Object, name As String)
            For Each propertyName In {"Text", "ToolTipText", "HeaderText"}
                Dim text = resources.GetString(name & "." & propertyName)
                Dim descriptor = TypeDescriptor.GetProperties(target).Find(propertyName, False)
                If text IsNot Nothing AndAlso descriptor IsNot Nothing AndAlso Not descriptor.IsReadOnly Then descriptor.SetValue(target, text)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Lets the user choose the UI culture; OK changes it through UICultureChanger.
    ''' </summary>
    Public Class CultureSelectionDialog
        Inherits Form

        Private ReadOnly ListBoxCultures As New ListBox With {.DisplayMember = "NativeName", .IntegralHeight = False}

        Public Sub New()
            Dim buttonOK = Forms.DialogButton("OK", DialogResult.OK)
            Forms.Arrange(Me, "Language", New Size(320, 400), ListBoxCultures, buttonOK, Forms.DialogButton("Cancel", DialogResult.Cancel))
            ' The program's own language and those it has satellite resources for.
            Dim program = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
            Dim neutral = If(program.GetCustomAttribute(Of NeutralResourcesLanguageAttribute)()?.CultureName, "en")
            Dim satellite = program.GetName.Name & ".resources.dll"
            ListBoxCultures.Items.AddRange(CultureInfo.GetCultures(CultureTypes.AllCultures).Where(Function(c) c.Name <> "" AndAlso
                (c.Name = neutral OrElse File.Exists(Path.Combine(Path.GetDirectoryName(program.Location), c.Name, satellite)))).OrderBy(Function(c) c.NativeName).ToArray)
            Dim current = CultureInfo.CurrentUICulture
            ListBoxCultures.SelectedItem = If(ListBoxCultures.Items.Contains(current), current, ListBoxCultures.Items.Cast(Of CultureInfo).FirstOrDefault(Function(c) c.Name = current.Parent.Name OrElse c.Name = neutral))
            AddHandler buttonOK.Click, Sub(s, e) If ListBoxCultures.SelectedItem IsNot Nothing Then UICultureChanger.ChangeUICulture(CType(ListBoxCultures.SelectedItem, CultureInfo))
            AddHandler ListBoxCultures.DoubleClick, Sub(s, e) buttonOK.PerformClick()
        End Sub

    End Class

End Namespace
