' Stand-in for System.DirectoryServices on the IIS 6 metabase ("IIS://server/W3SVC/1/Root"),
' which Mono's DirectoryServices cannot reach: it speaks only LDAP. The metabase is one XML file,
' named by the environment setting MINONEX_METABASE, of nested <Key Name="" Class=""> elements,
' each holding <Property Name="">value</Property> (a multi-valued property holds <Value> elements).
' Only the members the kit calls.
Imports System.Xml

Namespace Global.System.DirectoryServices

    Public Class DirectoryEntry
        Private ReadOnly m_path As String
        Private m_document As XmlDocument
        Private m_key As XmlElement

        Public Sub New(ByVal path As String)
            m_path = path
            ' This binds at once, so a missing key throws here. The constructor in
            ' DirectoryServices binds nothing and fails only on first use, such as reading
            ' Properties.
            RefreshCache()
        End Sub

        Private Sub New(ByVal path As String, ByVal document As XmlDocument, ByVal key As XmlElement)
            m_path = path
            m_document = document
            m_key = key
        End Sub

        Private Shared ReadOnly Property MetabaseFile() As String
            Get
                Return Environment.GetEnvironmentVariable("MINONEX_METABASE")
            End Get
        End Property

        ' Loads the key the path names; a path that names no key fails as the metabase does.
        Public Sub RefreshCache()
            m_document = New XmlDocument()
            m_document.Load(MetabaseFile)
            Dim keyPath As String = m_path.Substring(m_path.IndexOf("://") + 3)
            Dim names As String() = keyPath.Split(New Char() {"/"c, "\"c}, StringSplitOptions.RemoveEmptyEntries)
            m_key = m_document.DocumentElement
            For i As Integer = 1 To names.Length - 1
                m_key = FindChild(m_key, names(i))
                If m_key Is Nothing Then
                    Throw New System.Runtime.InteropServices.COMException("The system cannot find the path specified: " & m_path, -2147024893)
                End If
            Next
        End Sub

        Private Shared Function FindChild(ByVal key As XmlElement, ByVal name As String) As XmlElement
            For Each child As XmlElement In key.SelectNodes("Key")
                If String.Equals(child.GetAttribute("Name"), name, StringComparison.OrdinalIgnoreCase) Then Return child
            Next
            Return Nothing
        End Function

        Public ReadOnly Property Path() As String
            Get
                Return m_path
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return m_key.GetAttribute("Name")
            End Get
        End Property

        Public ReadOnly Property SchemaClassName() As String
            Get
                Return m_key.GetAttribute("Class")
            End Get
        End Property

        Public ReadOnly Property Parent() As DirectoryEntry
            Get
                Dim cut As Integer = m_path.TrimEnd("/"c, "\"c).LastIndexOfAny(New Char() {"/"c, "\"c})
                Return New DirectoryEntry(m_path.Substring(0, cut), m_document, CType(m_key.ParentNode, XmlElement))
            End Get
        End Property

        Public ReadOnly Property Children() As IEnumerable
            Get
                Dim list As New ArrayList
                For Each child As XmlElement In m_key.SelectNodes("Key")
                    list.Add(New DirectoryEntry(m_path.TrimEnd("/"c) & "/" & child.GetAttribute("Name"), m_document, child))
                Next
                Return list
            End Get
        End Property

        Public ReadOnly Property Properties() As PropertyCollection
            Get
                Return New PropertyCollection(m_key)
            End Get
        End Property

        Public Sub CommitChanges()
            m_document.Save(MetabaseFile)
        End Sub
    End Class

    Public Class PropertyCollection
        Private ReadOnly m_key As XmlElement

        Friend Sub New(ByVal key As XmlElement)
            m_key = key
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyValueCollection
            Get
                Return New PropertyValueCollection(m_key, propertyName)
            End Get
        End Property
    End Class

    Public Class PropertyValueCollection
        Private ReadOnly m_key As XmlElement
        Private ReadOnly m_name As String

        Friend Sub New(ByVal key As XmlElement, ByVal propertyName As String)
            m_key = key
            m_name = propertyName
        End Sub

        Private Function Values() As List(Of String)
            Dim list As New List(Of String)
            For Each prop As XmlElement In m_key.SelectNodes("Property")
                If String.Equals(prop.GetAttribute("Name"), m_name, StringComparison.OrdinalIgnoreCase) Then
                    Dim items As XmlNodeList = prop.SelectNodes("Value")
                    If items.Count = 0 Then
                        list.Add(prop.InnerText)
                    Else
                        For Each item As XmlNode In items
                            list.Add(item.InnerText)
                        Next
                    End If
                End If
            Next
            Return list
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return Values().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return Values()(index)
            End Get
        End Property

        ' Nothing for an unset property, the value for one, an array for several.
        Public Property Value() As Object
            Get
                Dim list As List(Of String) = Values()
                If list.Count = 0 Then Return Nothing
                If list.Count = 1 Then Return list(0)
                Return list.ToArray()
            End Get
            Set(ByVal newValue As Object)
                For Each prop As XmlElement In m_key.SelectNodes("Property")
                    If String.Equals(prop.GetAttribute("Name"), m_name, StringComparison.OrdinalIgnoreCase) Then m_key.RemoveChild(prop)
                Next
                Dim added As XmlElement = m_key.OwnerDocument.CreateElement("Property")
                added.SetAttribute("Name", m_name)
                ' The value is stored as one text. Unlike DirectoryServices, an array given here
                ' is not kept as several values.
                added.InnerText = Convert.ToString(newValue)
                m_key.AppendChild(added)
            End Set
        End Property
    End Class

End Namespace
