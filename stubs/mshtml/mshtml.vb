' Stand-in for the Windows COM library mshtml, which cannot be had off Windows. It holds only the
' members that fDMHY and fKTXP call and hands the HTML parsing to HtmlAgilityPack.
Namespace mshtml

    Public Interface IHTMLDocument2
        Sub write(ParamArray psarray() As Object)
    End Interface

    Public Interface IHTMLElementCollection
        Inherits IEnumerable
        ReadOnly Property length As Integer
        ''' <summary>The element at position name (from 0), or the first one when no argument is given.</summary>
        Function item(Optional name As Object = Nothing, Optional index As Object = Nothing) As Object
    End Interface

    Public Interface IHTMLElement
        ReadOnly Property innerText As String
        ReadOnly Property tagName As String
        ReadOnly Property children As Object
        ReadOnly Property parentElement As IHTMLElement
        Function getAttribute(strAttributeName As String, Optional lFlags As Integer = 0) As Object
    End Interface

    Public Class HTMLDocumentClass
        Implements IHTMLDocument2

        Private ReadOnly m_Markup As New System.Text.StringBuilder
        Private m_Document As New HtmlDocument

        Public Sub write(ParamArray psarray() As Object) Implements IHTMLDocument2.write
            For Each part As Object In psarray
                m_Markup.Append(part)
            Next
            m_Document.LoadHtml(m_Markup.ToString)
        End Sub

        Public Function getElementsByTagName(v As String) As IHTMLElementCollection
            Return New HTMLElementCollection(m_Document.DocumentNode.Descendants(v.ToLowerInvariant))
        End Function

        Public Sub close()
            m_Markup.Clear()
        End Sub
    End Class

    Friend Class HTMLElementCollection
        Implements IHTMLElementCollection

        Private ReadOnly m_Elements As New List(Of IHTMLElement)

        Public Sub New(nodes As IEnumerable(Of HtmlNode))
            For Each node As HtmlNode In nodes
                m_Elements.Add(New HTMLElement(node))
            Next
        End Sub

        Public ReadOnly Property length As Integer Implements IHTMLElementCollection.length
            Get
                Return m_Elements.Count
            End Get
        End Property

        Public Function item(Optional name As Object = Nothing, Optional index As Object = Nothing) As Object Implements IHTMLElementCollection.item
            ' Unlike mshtml, where a string name looks elements up by id or name and index picks
            ' among the matches, this stub reads name only as a position and ignores index, so a
            ' string that is not a number fails in CInt.
            Dim position As Integer = If(name Is Nothing, 0, CInt(name))
            If position < 0 OrElse position >= m_Elements.Count Then Return Nothing
            Return m_Elements(position)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Elements.GetEnumerator
        End Function
    End Class

    Friend Class HTMLElement
        Implements IHTMLElement

        Private ReadOnly m_Node As HtmlNode

        Public Sub New(node As HtmlNode)
            m_Node = node
        End Sub

        Public ReadOnly Property innerText As String Implements IHTMLElement.innerText
            Get
                Return Regex.Replace(HtmlEntity.DeEntitize(m_Node.InnerText), "\s+", " ").Trim
            End Get
        End Property

        Public ReadOnly Property tagName As String Implements IHTMLElement.tagName
            Get
                Return m_Node.Name.ToUpperInvariant
            End Get
        End Property

        Public ReadOnly Property children As Object Implements IHTMLElement.children
            Get
                Return New HTMLElementCollection(m_Node.ChildNodes.Where(Function(n) n.NodeType = HtmlNodeType.Element))
            End Get
        End Property

        Public ReadOnly Property parentElement As IHTMLElement Implements IHTMLElement.parentElement
            Get
                Dim parent As HtmlNode = m_Node.ParentNode
                If parent Is Nothing OrElse parent.NodeType <> HtmlNodeType.Element Then Return Nothing
                Return New HTMLElement(parent)
            End Get
        End Property

        ''' <summary>
        ''' The document has no address of its own (about:blank), so a root-relative link "/x/y"
        ''' reads back as "about:/x/y", as the callers expect.
        ''' </summary>
        Public Function getAttribute(strAttributeName As String, Optional lFlags As Integer = 0) As Object Implements IHTMLElement.getAttribute
            ' lFlags is ignored here, whereas mshtml uses it to choose how the value comes back,
            ' such as 2 for the text exactly as written.
            Dim attribute As HtmlAttribute = m_Node.Attributes(strAttributeName)
            If attribute Is Nothing Then Return Nothing
            Dim value As String = attribute.DeEntitizeValue
            If String.Equals(strAttributeName, "href", StringComparison.OrdinalIgnoreCase) AndAlso value.StartsWith("/") Then
                Return "about:" & value
            End If
            Return value
        End Function
    End Class
End Namespace
