' Reads graphics objects from XML and converts their values to and from text. It reads required
' integer and enum attributes, turns attribute strings into typed values, and parses and formats
' floating-point numbers with one fixed culture. It also finds the exported types of the executing
' assembly that carry a GraphicsXMLAttribute and builds them by their XML type name. Clone uses
' these pieces in order: it writes an object to XML, creates a new instance under the same
' registered name, and loads that XML into it.
Imports System
Imports System.Globalization
Imports System.Xml
Imports System.Reflection

Imports System.Collections.Generic

Public Class GraphicsXML
    ''' <summary>
    ''' An empty culture name gives the invariant culture, so "." is always the decimal separator
    ''' whatever the machine's locale. Every Single and Double helper below uses it, so written
    ''' values read back the same way.
    ''' </summary>
    Public Shared DefaultCulture As CultureInfo = New CultureInfo("")

    ''' <summary>
    ''' Both failure cases throw with the node name and attribute name in the message, so a missing
    ''' attribute and a malformed one can be told apart.
    ''' </summary>
    Public Shared Function GetPropertyInteger(ByVal c As XmlNode, ByVal name As String) As Integer
        Dim i As Integer = 0
        Dim attr As XmlNode = c.Attributes.GetNamedItem(name)
        If attr Is Nothing Then Throw New Exception(c.Name & " " & name & " missing")
        If Not [Integer].TryParse(attr.InnerText, i) Then Throw New Exception(c.Name & " " & name & " is invalid")
        Return i
    End Function

    ''' <summary>
    ''' Only the type of e is used and its value is ignored. Enum.Parse matches case-sensitively,
    ''' also accepts numeric text, and throws ArgumentException for an unknown name. The result is
    ''' the member's underlying value as an Integer.
    ''' </summary>
    Public Shared Function GetPropertyEnum(ByVal c As XmlNode, ByVal name As String, ByVal e As [Enum]) As Integer
        Dim attr As XmlNode = c.Attributes.GetNamedItem(name)
        If attr Is Nothing Then Throw New Exception(c.Name & " " & name & " missing")
        Return CInt([Enum].Parse(e.[GetType](), attr.InnerText))
    End Function

    ''' <summary>
    ''' Returns the first one-parameter constructor whose parameter type is a base class of p1's
    ''' type. Otherwise it returns the last parameterless constructor seen, or Nothing. IsSubclassOf
    ''' needs a strict subclass, so a parameter of exactly p1's type does not match and the
    ''' parameterless constructor is chosen instead. p1 must not be Nothing.
    ''' </summary>
    Private Shared Function GetConstructor(ByVal t As Type, ByVal p1 As Object) As ConstructorInfo
        Dim ctors As ConstructorInfo() = t.GetConstructors()
        Dim simple As ConstructorInfo = Nothing
        For Each ctor As ConstructorInfo In ctors
            Dim pa As ParameterInfo() = ctor.GetParameters()
            If pa.Length = 1 Then
                If p1.[GetType]().IsSubclassOf(pa(0).ParameterType) Then Return ctor
            ElseIf pa.Length = 0 Then
                simple = ctor
            End If
        Next
        Return simple
    End Function

    ''' <summary>
    ''' Compares name with TypeName case-sensitively. A matching type that has no usable constructor
    ''' is skipped and the scan goes on. Nothing is returned when no type can be built.
    ''' </summary>
    Public Shared Function CreateByName(ByVal name As String, ByVal p1 As Object) As Object
        For Each t As Type In Assembly.GetExecutingAssembly().GetExportedTypes()
            If t.IsSubclassOf(GetType(GraphicsProperties)) Then
                Dim attr As GraphicsXMLAttribute = GraphicsXMLAttribute.GetAttribute(t)
                If attr IsNot Nothing AndAlso attr.TypeName = name Then
                    Dim ctor As ConstructorInfo = GetConstructor(t, p1)
                    If ctor IsNot Nothing Then
                        ' The parameter count tells which constructor GetConstructor chose, and so
                        ' whether p1 is passed.
                        If ctor.GetParameters().Length = 1 Then
                            Return ctor.Invoke(New Object() {p1})
                        Else
                            Return ctor.Invoke(Nothing)
                        End If
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the same scan as CreateByName, but only collects each attributed subclass of baseClass
    ''' without constructing it.
    ''' </summary>
    Public Shared Function GetTypes(ByVal baseClass As Type) As GraphicsType()
        Dim types As List(Of GraphicsType) = New List(Of GraphicsType)()
        For Each t As Type In Assembly.GetExecutingAssembly().GetExportedTypes()
            If t.IsSubclassOf(baseClass) Then
                Dim attr As GraphicsXMLAttribute = GraphicsXMLAttribute.GetAttribute(t)
                If attr IsNot Nothing Then types.Add(New GraphicsType(t, attr))
            End If
        Next
        Return types.ToArray()
    End Function

    ''' <summary>
    ''' Cases are chosen by the type's short Name, not its full name. Engine types are built empty
    ''' and then filled from the text by their own FromString.
    ''' </summary>
    Public Shared Function CreateFromString(ByVal t As Type, ByVal value As String) As Object
        Select Case t.Name
            Case "String"
                Return value
            Case "Int32"
                Return CInt(value)
            Case "Single"
                Return SingleParse(value)
            Case "Boolean"
                Return CBool(value)
            Case "GraphicsVector"
                Dim vector As GraphicsVector = New GraphicsVector()
                vector.FromString(value)
                Return vector
            Case "GraphicsVector2"
                Dim vector2 As GraphicsVector2 = New GraphicsVector2()
                vector2.FromString(value)
                Return vector2
            Case "GraphicsRange"
                Dim range As GraphicsRange = New GraphicsRange()
                range.FromString(value)
                Return range
            Case "GraphicsRational"
                Dim rational As GraphicsRational = New GraphicsRational()
                rational.FromString(value)
                Return rational
            Case "ColorF"
                Dim color As ColorF = New ColorF()
                color.FromString(value)
                Return color
            ' The order matters here: text that GraphicsVector.TryParse accepts becomes a vector
            ' even if it is also a valid number. Only after that is invariant-culture Single
            ' tried, and the raw string is the last resort.
            Case "Object"
                Dim vector As GraphicsVector = New GraphicsVector()
                If GraphicsVector.TryParse(value, vector) Then Return vector
                Dim f As Single = 0
                If SingleTryParse(value, f) Then Return f
                Return value
            Case Else
        End Select

        ' Enums are handled before the reflection fallback. An unknown name throws.
        If t.IsEnum Then
            Return [Enum].Parse(t, value)
        End If

        ' Look for FromString
        Dim obj As Object = Activator.CreateInstance(t)
        ' The instance just created needs a public parameterless constructor. If the type has no
        ' FromString method, that default-built object is returned unchanged. An overloaded
        ' FromString makes GetMethod throw AmbiguousMatchException.
        Dim method As MethodInfo = t.GetMethod("FromString")
        If method IsNot Nothing Then
            method.Invoke(obj, New Object() {value})
        End If

        Return obj
    End Function

    ''' <summary>
    ''' The result is a separate object holding whatever ToXML writes for src. If no registered type
    ''' matches src's TypeName, CreateByName returns Nothing and the FromXML call throws.
    ''' </summary>
    Public Shared Function Clone(ByVal src As GraphicsProperties, ByVal c As GraphicsCompositionBase) As GraphicsProperties
        Dim d As XmlDocument = New XmlDocument()
        Dim node As XmlNode = src.ToXML(d, GraphicsXMLFlags.None)
        Dim gp As GraphicsProperties = CType(GraphicsXML.CreateByName(src.XMLAttribute.TypeName, c), GraphicsProperties)
        gp.FromXML(node, Nothing, Nothing)
        Return gp
    End Function

    ''' <summary>
    ''' The Float style plus thousands separators in the invariant culture means "1,234.5" gives
    ''' 1234.5. Bad input returns False instead of throwing.
    ''' </summary>
    Public Shared Function SingleTryParse(ByVal s As String, ByRef [out] As Single) As Boolean
        Return [Single].TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, DefaultCulture, [out])
    End Function

    Public Shared Function DoubleTryParse(ByVal s As String, ByRef [out] As Double) As Boolean
        Return [Double].TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, DefaultCulture, [out])
    End Function

    ''' <summary>
    ''' Single.Parse with only a provider accepts the same Float and thousands style as
    ''' SingleTryParse, but throws FormatException on bad input.
    ''' </summary>
    Public Shared Function SingleParse(ByVal s As String) As Single
        Return [Single].Parse(s, DefaultCulture)
    End Function

    Public Shared Function SingleToString(ByVal s As Single) As String
        Return s.ToString(DefaultCulture)
    End Function

    ''' <summary>
    ''' Nothing becomes an empty string. A Single is written in the invariant culture so SingleParse
    ''' can read it back. Any other value uses its own ToString.
    ''' </summary>
    Public Shared Function ObjectToString(ByVal o As Object) As String
        If o Is Nothing Then Return ""
        If TypeOf (o) Is Single Then
            Return SingleToString(CSng(o))
        End If
        Return o.ToString()
    End Function

End Class

''' <summary>
''' Marks a type with the name that identifies it in XML; CreateByName and GetTypes match on
''' TypeName. EditorVisible is a stored flag that defaults to True.
''' </summary>
Public Class GraphicsXMLAttribute
    Inherits Attribute
    Private m_TypeName As String
    Private m_EditorVisible As Boolean
    Public ReadOnly Property TypeName() As String
        Get
            Return m_TypeName
        End Get
    End Property

    Public ReadOnly Property EditorVisible() As Boolean
        Get
            Return m_EditorVisible
        End Get
    End Property

    Public Sub New(ByVal szTypeName As String, Optional ByVal editorVisible As Boolean = True)
        m_TypeName = szTypeName
        m_EditorVisible = editorVisible
    End Sub

    Public Shared Function GetAttribute(ByVal t As Type) As GraphicsXMLAttribute
        ' Inherited attributes are included, so a subclass with no attribute of its own reports
        ' its base's TypeName and also matches that name in CreateByName.
        Dim a As Object() = t.GetCustomAttributes(GetType(GraphicsXMLAttribute), True)
        If a Is Nothing OrElse a.Length = 0 Then Return Nothing
        Return CType(a(0), GraphicsXMLAttribute)
    End Function

    Public Shared Function GetAttribute(ByVal obj As Object) As GraphicsXMLAttribute
        Return GetAttribute(obj.[GetType]())
    End Function

End Class
