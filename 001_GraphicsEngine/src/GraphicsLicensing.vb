Imports System.Xml

Public Class GraphicsLicensing

    Private m_Enabled As Boolean = False
    Private m_Animations As Boolean = False
    Private m_PSDImport As Boolean = False

    Sub New()
        Dim Filename As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\calneRel\es.xml"
        ' The path sits under the machine-wide common application data folder, so the same
        ' settings apply to every user on the computer; a missing file leaves all three flags
        ' False.
        If IO.File.Exists(Filename) Then
            'Read XML
            Dim xml As New XmlDocument
            ' LoadXml throws on malformed content, and nothing here catches it, so a corrupt file
            ' makes the constructor fail.
            xml.LoadXml(IO.File.ReadAllText(Filename))
            ' The XPath "//" matches the first maximumHeight element at any depth in the file.
            Dim max As XmlNode = xml.SelectSingleNode("//maximumHeight")
            If max IsNot Nothing Then
                Dim value As Integer = 0
                ' Text that is not an integer leaves everything disabled; any integer, even zero,
                ' sets Enabled.
                If Integer.TryParse(max.InnerText, value) Then
                    m_Enabled = True
                    ' For example, 2160 or 4320 also turns on Animations and PSDImport, while 1080
                    ' only sets Enabled.
                    If value >= 2160 Then
                        m_Animations = True
                        m_PSDImport = True
                    End If
                End If

            End If
        End If

    End Sub

    Public ReadOnly Property Enabled As Boolean
        Get
            Return m_Enabled
        End Get
    End Property

    Public ReadOnly Property Animations As Boolean
        Get
            Return m_Animations
        End Get
    End Property

    Public ReadOnly Property PSDImport As Boolean
        Get
            Return m_PSDImport
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            ' The Advanced or Standard label follows Animations alone, not Enabled.
            If m_Animations = True Then
                Return My.Application.Info.Title & " Advanced - " & My.Application.Info.Version.ToString
            Else
                Return My.Application.Info.Title & " Standard - " & My.Application.Info.Version.ToString
            End If
        End Get
    End Property

End Class
