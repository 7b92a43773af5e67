Imports System.Globalization
Imports System.Reflection
Imports System.Xml

Namespace XML

    ''' <summary>
    ''' Writes an object as an XML document and reads it back. An object is a Complex element with
    ''' its full type name in "type" and its public read/write properties under Properties; a value
    ''' with a text form (string, number, enum by name, date, TimeSpan) is a
    ''' Simple element with "value"; a list is a Collection element with its entries under
    ''' Items. A property's element has its name in "name"; a property that is Nothing is left out.
    ''' Reading creates the type that "type" names and skips properties the type does not have.
    ''' </summary>
    Public Class XMLDocumentSerializer

        ''' <summary>
        ''' The property of this name is neither written nor read on the given type and the types
        ''' that derive from it.
        ''' </summary>
        Public Class PropertyToIgnore
            Public ReadOnly Property Type As Type
            Public ReadOnly Property Name As String

            Public Sub New(type As Type, name As String)
                _Type = type
                _Name = name
            End Sub
        End Class

        Public ReadOnly Property PropertiesToIgnore As New List(Of PropertyToIgnore)

        Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance

        Public Function Serialize(obj As Object, rootName As String) As String
            Dim doc As New XmlDocument
            WriteValue(doc, rootName, obj, GetType(Object))
            Using text As New StringWriter(CultureInfo.InvariantCulture)
                Using writer = XmlWriter.Create(text, New XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
                    doc.Save(writer)
                End Using
                Return text.ToString
            End Using
        End Function

        Public Function Deserialize(doc As XmlDocument, rootName As String, type As Type) As Object
            Dim root = doc.DocumentElement
            If root Is Nothing OrElse root.GetAttribute("name") <> rootName Then
                Throw New XmlException(String.Format("The document has no root element named '{0}'", rootName))
            End If
            Return ReadValue(root, type)
        End Function

        Private Sub WriteValue(parent As XmlNode, name As String, value As Object, declaredType As Type)
            If value Is Nothing Then Return
            Dim doc = If(TryCast(parent, XmlDocument), parent.OwnerDocument)
            Dim type = value.GetType
            Dim kind = If(IsSimple(type), "Simple", If(GetType(IList).IsAssignableFrom(type), "Collection", "Complex"))
            Dim element = doc.CreateElement(kind)
            parent.AppendChild(element)
            If name IsNot Nothing Then element.SetAttribute("name", name)
            If kind = "Complex" OrElse (kind = "Simple" AndAlso type IsNot If(Nullable.GetUnderlyingType(declaredType), declaredType)) Then
                element.SetAttribute("type", type.FullName)
            End If
            Select Case kind
                Case "Simple"
                    element.SetAttribute("value", ToText(value))
                Case "Collection"
                    Dim items = element.AppendChild(doc.CreateElement("Items"))
                    For Each item In CType(value, IEnumerable)
                        WriteValue(items, Nothing, item, ElementType(type))
                    Next
                Case Else
                    Dim properties = element.AppendChild(doc.CreateElement("Properties"))
                    For Each p In type.GetProperties(Flags)
                        If IsSerialized(p, type) Then WriteValue(properties, p.Name, p.GetValue(value), p.PropertyType)
                    Next
            End Select
        End Sub

        Private Function ReadValue(element As XmlElement, declaredType As Type) As Object
            Dim type = If(element.HasAttribute("type"), FindType(element.GetAttribute("type"), declaredType), declaredType)
            Select Case element.Name
                Case "Simple"
                    Return FromText(element.GetAttribute("value"), type)
                Case "Collection"
                    Dim itemType = ElementType(type)
                    Dim items = element.SelectNodes("Items/*").OfType(Of XmlElement).Select(Function(item) ReadValue(item, itemType)).ToList
                    If type.IsInterface OrElse type.IsAbstract Then type = GetType(List(Of )).MakeGenericType(itemType)
                    Dim list = CType(Activator.CreateInstance(type, True), IList)
                    items.ForEach(Sub(item) list.Add(item))
                    Return list
                Case "Complex"
                    Dim obj = Activator.CreateInstance(type, True)
                    For Each child In element.SelectNodes("Properties/*").OfType(Of XmlElement)
                        Dim p = type.GetProperty(child.GetAttribute("name"), Flags)
                        If p IsNot Nothing AndAlso IsSerialized(p, type) Then p.SetValue(obj, ReadValue(child, p.PropertyType))
                    Next
                    Return obj
                Case Else
                    Throw New XmlException(String.Format("Unknown element '{0}'", element.Name))
            End Select
        End Function

        Private Function IsSerialized(p As PropertyInfo, type As Type) As Boolean
            Return p.GetGetMethod() IsNot Nothing AndAlso p.GetSetMethod() IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 AndAlso
                Not PropertiesToIgnore.Any(Function(i) i.Name = p.Name AndAlso i.Type.IsAssignableFrom(type))
        End Function

        Private Shared Function IsSimple(type As Type) As Boolean
            type = If(Nullable.GetUnderlyingType(type), type)
            Return type.IsPrimitive OrElse type.IsEnum OrElse {GetType(String), GetType(Date), GetType(TimeSpan)}.Contains(type)
        End Function

        Private Shared Function ToText(value As Object) As String
            If TypeOf value Is Date Then Return CDate(value).ToString("o", CultureInfo.InvariantCulture)
            Return TypeDescriptor.GetConverter(value.GetType).ConvertToInvariantString(value)
        End Function

        ''' <summary>
        ''' A TimeSpan is read with TimeSpan.Parse, so a bare number of older files counts as days.
        ''' </summary>
        Private Shared Function FromText(text As String, type As Type) As Object
            type = If(Nullable.GetUnderlyingType(type), type)
            If type Is GetType(Object) OrElse type Is GetType(String) Then Return text
            If type Is GetType(Date) Then Return Date.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            Return TypeDescriptor.GetConverter(type).ConvertFromInvariantString(text)
        End Function

        Private Shared Function ElementType(type As Type) As Type
            Dim enumerable = {type}.Concat(type.GetInterfaces).FirstOrDefault(Function(t) t.IsGenericType AndAlso t.GetGenericTypeDefinition Is GetType(IEnumerable(Of )))
            Return If(enumerable Is Nothing, GetType(Object), enumerable.GetGenericArguments(0))
        End Function

        ''' <summary>
        ''' Looks for the full type name in every loaded assembly; a name that is not found falls
        ''' back to the declared type.
        ''' </summary>
        Private Shared Function FindType(name As String, declaredType As Type) As Type
            Dim found = If(Type.GetType(name), AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(name)).FirstOrDefault(Function(t) t IsNot Nothing))
            Return If(found, declaredType)
        End Function

    End Class

    Public Class GenericXMLDocumentSerializer(Of T)
        Inherits XMLDocumentSerializer

        Public Overloads Function Deserialize(doc As XmlDocument, rootName As String) As T
            Return CType(Deserialize(doc, rootName, GetType(T)), T)
        End Function

    End Class

End Namespace
