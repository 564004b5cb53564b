Imports System.Xml
Imports System.IO
Imports System.IO.Packaging

''' <summary>
''' Contains the logic for reading and writing a composition in ZIP format (.ZCP)
''' </summary>
''' <remarks>The composition format is designed to be zipped and has the following structure
''' --- /document.xml
''' --- /resources.xml
''' --- /&lt;guid&gt;
''' The document xml is an XML document that contains the document itself
''' The resources.xml is an XML document containing the resources used by the document
''' &lt;guid&gt;  are binary files/resources containing actual media, referred to by their guid in the resources.xml
''' </remarks>
Public Class GraphicsDocumentZip
    Inherits GraphicsDocumentXML

    Private m_Cache As GraphicsBitmapCache

    ''' <summary>Creates a document/resources for exporting, generalize=create full path resource where resource are stored separately in same structure in temp folder </summary>
    Public Sub New(ByVal x As XmlDocument, ByVal c As GraphicsBitmapCache, ByVal generalize As Boolean)
        MyBase.New(x)
        m_Cache = c
        m_Generalize = generalize
    End Sub

    Public Property Thumbnail() As Byte()
        Get
            Return m_Thumbnail
        End Get
        Set(ByVal value As Byte())
            m_Thumbnail = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the thumbnail of a file
    ''' </summary>
    Public Shared Function GetThumbnail(ByVal szFilename As String) As Byte()

        ' The package is opened read-only, and the thumbnail bytes are fully copied out before it
        ' is closed.
        Using z As ZipPackage = CType(Package.Open(szFilename, FileMode.Open, FileAccess.Read), ZipPackage)
            Return GetThumbnailInternal(z)
        End Using

    End Function

    Private m_CacheFilenames As New List(Of String)
    Private m_Thumbnail As Byte()

    ''' <summary>
    ''' Creates a new ZIP composition by reading the contents of the given stream
    ''' </summary>
    Public Sub New(ByVal str As Stream, ByVal dev As GraphicsDevice)

        ' The implicit base constructor creates an empty XmlDocument, and Init below fills it from
        ' document.xml.
        m_Cache = dev.BitmapCache

        Using z As ZipPackage = CType(Package.Open(str, FileMode.Open, FileAccess.Read), ZipPackage)
            ' GetPart throws if the part is missing, so document.xml and resources.xml are
            ' required while the thumbnail is optional.
            Dim szXml As String = ReadXML(z, "/document.xml")
            Init(szXml)

            szXml = ReadXML(z, "/resources.xml")

            Dim d As New XmlDocument

            d.LoadXml(szXml)

            ' We create the bitmaps from the resources used by the document
            For Each n As XmlNode In d.SelectNodes("resources/resource")
                Dim f As XmlNode = n.Attributes.GetNamedItem("filename")

                If f IsNot Nothing Then
                    Dim szResourceFile As String = f.InnerText
                    Dim bmps As New List(Of GraphicsBitmapResource)


                    ' Each source names a binary part through its guid attribute, and a source
                    ' without one is skipped.
                    For Each s As XmlNode In n.SelectNodes("source")

                        Dim guidAttr As XmlNode = s.Attributes.GetNamedItem("guid")

                        If guidAttr IsNot Nothing Then
                            Using strm As Stream = ReadStream(z, "/" + guidAttr.InnerText)
                                Dim bmp As GraphicsBitmapResource = Nothing

                                ' bmp is used right after this call, so the dispatcher work must
                                ' have finished by the time Invoke returns.
                                GraphicsDispatcher.Current.Invoke(Sub()
                                                                      bmp = dev.CreateBitmap(s.InnerText, strm)
                                                                  End Sub)

                                bmp.Shared = True

                                ' Now add the bitmap sources, these are shared
                                strm.Position = 0
                                ' A zero-length part gives b(0 To -1), which is an empty array.
                                Dim b(0 To CInt(strm.Length - 1)) As Byte
                                ReadFully(strm, b)

                                bmp.SourceData = b

                                bmps.Add(bmp)
                            End Using
                        End If
                    Next

                    ' Log the event
                    GraphicsLogging.WriteInfo(szResourceFile, "DocumentBitmapAdd")
                    ' Filenames are recorded here so that DisposeInternal can release exactly the
                    ' cache entries this document added.
                    m_Cache.AddFromDocument(szResourceFile, bmps.ToArray)
                    m_CacheFilenames.Add(szResourceFile)
                End If
            Next

            ' The thumbnail has to be read while the package is still open.
            m_Thumbnail = GetThumbnailInternal(z)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the filenames for the bitmaps referenced by the XML document
    ''' </summary>
    Public Function GetCacheFilenames() As String()
        Return m_CacheFilenames.ToArray
    End Function

    ''' <summary>
    ''' Remove all references to this document in the shared cache
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        ' A document built from an XmlDocument adds no filenames, so in that case the loop below
        ' does nothing.
        If m_CacheFilenames IsNot Nothing AndAlso m_Cache IsNot Nothing Then
            For Each s As String In m_CacheFilenames
                GraphicsLogging.WriteInfo(s, "DocumentBitmapRemove")
                m_Cache.RemoveFromDocument(s)
            Next
        End If

        MyBase.DisposeInternal()
    End Sub

    Private Shared Function GetThumbnailInternal(ByVal z As ZipPackage) As Byte()
        Dim s As String = "/thumbnail.png"

        ' If there is no thumbnail part, Nothing is returned.
        If z.PartExists(New Uri(s, UriKind.Relative)) Then
            Using strm As Stream = ReadStream(z, s)
                Dim b(0 To CInt(strm.Length - 1)) As Byte

                ReadFully(strm, b)
                Return b
            End Using
        End If

        Return Nothing
    End Function

    Private Function ReadXML(ByVal z As ZipPackage, ByVal url As String) As String
        Using strm As Stream = z.GetPart(New Uri(url, UriKind.Relative)).GetStream
            Dim b(0 To CInt(strm.Length - 1)) As Byte
            ReadFully(strm, b)
            Return System.Text.Encoding.UTF8.GetString(b)
        End Using
    End Function

    Private Shared Function ReadStream(ByVal z As ZipPackage, ByVal url As String) As Stream
        Return z.GetPart(New Uri(url, UriKind.Relative)).GetStream
    End Function

    Private Shared Sub ReadFully(ByVal strm As Stream, ByVal b() As Byte)
        Dim off As Integer = 0
        While off < b.Length
            Dim n As Integer = strm.Read(b, off, b.Length - off)
            If n <= 0 Then Exit While
            off += n
        End While
    End Sub

    Private m_Generalize As Boolean

    Public Overrides Sub Save(ByVal szFilename As String)
        ' FileMode.Create overwrites an existing file.
        Using z As ZipPackage = CType(Package.Open(szFilename, FileMode.Create), ZipPackage)
            Dim xml As New XmlDocument
            Dim rsc As XmlNode = xml.CreateElement("resources")
            ' The //Bitmap nodes are selected once, and generalization edits m_Document itself.
            ' After Save, the in-memory document keeps the rewritten Source paths.
            Dim collection As XmlNodeList = m_Document.SelectNodes("//Bitmap")

            ' Write the resources XML file
            For Each URL As String In m_Cache.GetURLsInUse
                ' g is created once per URL, so all sources of one resource share one folder
                ' prefix. For example, "C:\img\a.png" becomes "<g>\a.png".
                Dim g As Guid = Guid.NewGuid
                Dim szResourceFile As String = URL

                If m_Generalize = True Then
                    ' Replace all instances of the id in the composition node with the new guid value
                    szResourceFile = g.ToString & "\" & Path.GetFileName(URL)
                    For Each n As XmlNode In collection
                        Dim sourceAttr As XmlNode = n.Attributes.GetNamedItem("Source")

                        ' The comparison is exact and case-sensitive, so a Source that differs
                        ' only in case is not rewritten.
                        If sourceAttr IsNot Nothing AndAlso sourceAttr.InnerText = URL Then
                            sourceAttr.InnerText = szResourceFile
                        End If
                    Next
                End If

                Dim res As XmlNode = xml.CreateElement("resource")
                Dim a As XmlAttribute = xml.CreateAttribute("filename")

                a.InnerText = szResourceFile
                res.Attributes.Append(a)

                For Each r As GraphicsBitmapResource In m_Cache.GetResources(URL)
                    ' A source with neither data nor an existing file is dropped, and the resource
                    ' is still written even if it ends up with no sources.
                    If r.SourceData IsNot Nothing OrElse File.Exists(r.Source) Then
                        Dim n As XmlNode = xml.CreateElement("source")
                        ' partGuid names the binary part. The loader finds the part again through this
                        ' guid attribute.
                        Dim partGuid As Guid = Guid.NewGuid
                        Dim guidAttr As XmlAttribute = xml.CreateAttribute("guid")

                        guidAttr.InnerText = partGuid.ToString

                        n.Attributes.Append(guidAttr)

                        Dim szSourceFile As String = r.Source

                        If (m_Generalize = True) Then
                            szSourceFile = g.ToString & "\" & Path.GetFileName(r.Source)
                        End If

                        n.InnerText = szSourceFile

                        ' Write the actual data
                        Dim b() As Byte = r.SourceData

                        If b Is Nothing Then
                            b = File.ReadAllBytes(r.Source)
                        End If

                        WriteBinary(z, "/" & partGuid.ToString, b, "application/octet-stream")

                        res.AppendChild(n)
                    End If
                Next

                rsc.AppendChild(res)
            Next

            xml.AppendChild(rsc)
            WriteXML(z, "/resources.xml", xml.OuterXml)

            ' Write the document XML file
            Dim txt As String = ToXML()
            ' The document XML is serialized only after the resource loop, so it contains the
            ' Source values rewritten by generalization.
            WriteXML(z, "/document.xml", txt)

            ' Write the thumbnail
            If m_Thumbnail IsNot Nothing Then
                WriteBinary(z, "/thumbnail.png", m_Thumbnail, "image/png")
            End If

        End Using
    End Sub


    Private Sub WriteXML(ByVal z As ZipPackage, ByVal filename As String, ByVal xml As String)
        ' GetBytes writes no BOM, which matches ReadXML decoding the raw bytes.
        WriteBinary(z, filename, System.Text.Encoding.UTF8.GetBytes(xml), "text/xml")
    End Sub

    Private Sub WriteBinary(ByVal z As ZipPackage, ByVal filename As String, ByVal b() As Byte, ByVal mime As String)
        ' CreatePart throws on a duplicate part name, and fresh guids keep the names unique.
        Using strm As Stream = z.CreatePart(New Uri(filename, UriKind.Relative), mime).GetStream
            strm.Write(b, 0, b.Length)
        End Using
    End Sub
End Class
