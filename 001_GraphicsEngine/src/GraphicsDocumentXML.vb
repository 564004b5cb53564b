' Loads a composition from a stream, a string or an existing XmlDocument, and requires a root
' Composition element with Width and Height attributes that set the base document's size. Every
' loading constructor ends in the parameterless Init, which validates the document and throws
' GraphicsException if any of these is missing. The loaded XML can be serialized as indented text
' for saving, or hashed with SHA-256 into a Base64 signature.
Imports System.Xml
Imports System.IO

''' <summary>
''' Base class for XML based document formats
''' </summary>
Public Class GraphicsDocumentXML
    Inherits GraphicsDocument

    Protected m_Document As XmlDocument
    Private m_Composition As XmlNode

    Public Sub New(s As Stream)
        Using r As New StreamReader(s)
            Dim xml As String = r.ReadToEnd()
            m_Document = New XmlDocument
            Init(xml)
        End Using
    End Sub

    ''' <summary>
    ''' Creates a GraphicsDocumentXML
    ''' </summary>
    Public Sub New(ByVal xml As String)
        m_Document = New XmlDocument

        Init(xml)
    End Sub

    Public Sub New(ByVal x As XmlDocument)
        m_Document = x
        Init()
    End Sub

    ''' <summary>
    ''' Init is not called here, so CompositionElement returns Nothing until a subclass calls one of
    ''' the Init overloads.
    ''' </summary>
    Public Sub New()
        m_Document = New XmlDocument

    End Sub

    ''' <summary>
    ''' Loads a GraphicsDocumentXML from XML
    ''' </summary>
    Protected Sub Init(ByVal xml As String)
        m_Document.LoadXml(xml)
        Init()
    End Sub

    ''' <summary>
    ''' One hash object is shared by all instances, so CreateSignature locks it before computing.
    ''' </summary>
    Private Shared m_Hash As System.Security.Cryptography.HashAlgorithm = System.Security.Cryptography.SHA256.Create

    ''' <summary>
    ''' Returns the signature for the document (can be used by XML signature and signing process)
    ''' </summary>
    Public Function CreateSignature() As String
        SyncLock m_Hash
            ' The hash covers OuterXml exactly, so any change in whitespace or attribute order
            ' gives a different signature.
            Return Convert.ToBase64String(m_Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(m_Document.OuterXml)))
        End SyncLock
    End Function

    Protected Sub Init()
        ' This path matches only a root element named Composition.
        m_Composition = m_Document.SelectSingleNode("Composition")

        If m_Composition Is Nothing Then
            Throw New GraphicsException("Invalid document format, missing Composition")
        End If

        Dim n As XmlNode = m_Composition.Attributes.GetNamedItem("Width")

        If n Is Nothing Then
            Throw New GraphicsException("Invalid document format, missing Width")
        End If

        ' CInt rounds fractional text to the nearest even number, so "10.5" gives 10, and
        ' non-numeric text throws.
        m_Width = CInt(n.InnerText)

        n = m_Composition.Attributes.GetNamedItem("Height")

        If n Is Nothing Then
            Throw New GraphicsException("Invalid document format, missing Height")
        End If

        m_Height = CInt(n.InnerText)

    End Sub

    Public ReadOnly Property CompositionElement() As XmlNode
        Get
            Return m_Composition
        End Get
    End Property

    Public Function ToXML() As String
        Dim sb As New System.Text.StringBuilder

        Using w As XmlWriter = XmlWriter.Create(sb,
                                               New XmlWriterSettings() With {.Indent = True,
                                               .NewLineHandling = NewLineHandling.Replace})


            m_Document.Save(w)
        End Using

        Return sb.ToString
    End Function


    Public Overridable Sub Save(ByVal szFilename As String)
        Dim s As String = ToXML()

        File.WriteAllText(szFilename, s, System.Text.Encoding.UTF8)
    End Sub
End Class
