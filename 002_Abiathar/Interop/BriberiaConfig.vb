Imports System.Globalization
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>
''' A configuration whose public fields are its data. It is kept in a hand-editable XML file: an element per field,
''' nested configurations as nested elements, list entries as Item elements, and null="true" for a field that is Nothing.
''' </summary>
Public Class BriberiaConfig
    ''' <summary>
    ''' Loads the file into this object. Fields the file lacks keep their values, and a missing file keeps them all;
    ''' a file that can't be read throws.
    ''' </summary>
    Public Sub Load(FileName As String)
        If Not IO.File.Exists(FileName) Then Exit Sub
        LoadXml(XDocument.Load(FileName).Root)
    End Sub

    ''' <summary>
    ''' Reads the element's data into this object, as Load reads a file
    ''' </summary>
    Public Sub LoadXml(Element As XElement)
        ReadValue(Element, Me.GetType(), Me)
    End Sub

    ''' <summary>
    ''' This object's data as an element of the name, as Save writes it; a file can hold several, such as a project's sections
    ''' </summary>
    Public Function ToXml(Name As String) As XElement
        Return WriteValue(Name, Me, False)
    End Function

    ''' <summary>
    ''' Writes every field but those marked BriberiaConfLoadOnly
    ''' </summary>
    Public Sub Save(FileName As String)
        ToXml(Me.GetType().Name).Save(FileName)
    End Sub

    ''' <summary>
    ''' A deep copy
    ''' </summary>
    Public Function Duplicate() As BriberiaConfig
        Return ReadValue(WriteValue("Copy", Me, True), Me.GetType(), Nothing)
    End Function

    Private Shared Function DataFields(Type As Type) As IEnumerable(Of FieldInfo)
        Return Type.GetFields(BindingFlags.Public Or BindingFlags.Instance).Where(Function(f) Not f.IsInitOnly)
    End Function

    Private Shared Function IsScalar(Type As Type) As Boolean
        Return Type.IsPrimitive OrElse Type.IsEnum OrElse Type Is GetType(String) OrElse Type Is GetType(Decimal)
    End Function

    ''' <summary>
    ''' The element type of a List(Of T), else Nothing
    ''' </summary>
    Private Shared Function ListItemType(Type As Type) As Type
        If Type.IsGenericType AndAlso Type.GetGenericTypeDefinition() Is GetType(List(Of )) Then Return Type.GetGenericArguments()(0)
        Return Nothing
    End Function

    Private Shared Function WriteValue(Name As String, Value As Object, Full As Boolean) As XElement
        If Value Is Nothing Then Return New XElement(Name, New XAttribute("null", "true"))
        Dim Type As Type = Value.GetType()
        If IsScalar(Type) Then Return New XElement(Name, Convert.ToString(Value, CultureInfo.InvariantCulture))
        Dim Element As New XElement(Name)
        If ListItemType(Type) IsNot Nothing Then
            For Each Item In CType(Value, IEnumerable)
                Element.Add(WriteValue("Item", Item, Full))
            Next
            Return Element
        End If
        For Each Field In DataFields(Type)
            If Full OrElse Not Field.IsDefined(GetType(BriberiaConfLoadOnlyAttribute), True) Then
                Element.Add(WriteValue(Field.Name, Field.GetValue(Value), Full))
            End If
        Next
        Return Element
    End Function

    ''' <summary>
    ''' Reads an element as a value of the type; an object's fields are read into Existing where there is one
    ''' </summary>
    Private Shared Function ReadValue(Element As XElement, Type As Type, Existing As Object) As Object
        If CStr(Element.Attribute("null")) = "true" Then Return Nothing
        If Type.IsEnum Then Return [Enum].Parse(Type, Element.Value)
        If IsScalar(Type) Then Return Convert.ChangeType(Element.Value, Type, CultureInfo.InvariantCulture)
        Dim ItemType As Type = ListItemType(Type)
        If ItemType IsNot Nothing Then
            Dim List As IList = Activator.CreateInstance(Type)
            For Each Item In Element.Elements("Item")
                List.Add(ReadValue(Item, ItemType, Nothing))
            Next
            Return List
        End If
        Dim Target As Object = If(Existing, Activator.CreateInstance(Type))
        For Each Field In DataFields(Target.GetType())
            Dim FieldElement As XElement = Element.Element(Field.Name)
            If FieldElement IsNot Nothing Then Field.SetValue(Target, ReadValue(FieldElement, Field.FieldType, Field.GetValue(Target)))
        Next
        Return Target
    End Function
End Class

''' <summary>
''' Marks a class that hosts configuration data
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class BriberiaConfHostAttribute
    Inherits Attribute
End Class

''' <summary>
''' Marks a field that is read from a configuration file but not written back
''' </summary>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class BriberiaConfLoadOnlyAttribute
    Inherits Attribute
End Class
