' Stand-in for the HtmlParser library (outside code that no registry serves). It keeps only the
' members ObviLin calls and hands the parsing to HtmlAgilityPack. Every node, text included, is an
' HtmlElement; whitespace-only text and comments are left out of Nodes.
Namespace HtmlParser

    Public Class HtmlDocument

        Private ReadOnly _nodes As HtmlNodeCollection

        Private Sub New(ByVal nodes As HtmlNodeCollection)
            _nodes = nodes
        End Sub

        Public Shared Function Create(ByVal html As String) As HtmlDocument
            Dim doc As New HtmlAgilityPack.HtmlDocument()
            doc.LoadHtml(html)
            Return New HtmlDocument(HtmlNodeCollection.Wrap(doc.DocumentNode.ChildNodes))
        End Function

        Public ReadOnly Property Nodes() As HtmlNodeCollection
            Get
                Return _nodes
            End Get
        End Property

    End Class

    Public Class HtmlNode

        Friend ReadOnly Source As HtmlAgilityPack.HtmlNode
        Private _nodes As HtmlNodeCollection

        Friend Sub New(ByVal source As HtmlAgilityPack.HtmlNode)
            Me.Source = source
        End Sub

        Public ReadOnly Property Nodes() As HtmlNodeCollection
            Get
                If _nodes Is Nothing Then _nodes = HtmlNodeCollection.Wrap(Source.ChildNodes)
                Return _nodes
            End Get
        End Property

        ''' <summary>Nothing when the node has no children.</summary>
        Public ReadOnly Property FirstChild() As HtmlNode
            Get
                Return Nodes(0)
            End Get
        End Property

        Public ReadOnly Property LastChild() As HtmlNode
            Get
                Return Nodes(Nodes.Count - 1)
            End Get
        End Property

    End Class

    Public Class HtmlElement
        Inherits HtmlNode

        Friend Sub New(ByVal source As HtmlAgilityPack.HtmlNode)
            MyBase.New(source)
        End Sub

        ''' <summary>The tag name in lower case; "#text" for text.</summary>
        Public ReadOnly Property Name() As String
            Get
                Return Source.Name
            End Get
        End Property

        ''' <summary>The decoded text of the node and all its children, trimmed.</summary>
        Public ReadOnly Property Text() As String
            Get
                Return HtmlAgilityPack.HtmlEntity.DeEntitize(Source.InnerText).Trim()
            End Get
        End Property

        ''' <summary>The node's own markup, its tags included.</summary>
        Public ReadOnly Property Html() As String
            Get
                Return Source.OuterHtml
            End Get
        End Property

    End Class

    ''' <summary>A list of elements read by position; a position out of range gives Nothing.</summary>
    Public Class HtmlElementIndexer
        Implements IEnumerable

        Protected ReadOnly Items As New List(Of HtmlElement)

        Default Public ReadOnly Property Item(ByVal index As Integer) As HtmlElement
            Get
                If index < 0 OrElse index >= Items.Count Then Return Nothing
                Return Items(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

    End Class

    Public Class HtmlNodeCollection
        Inherits HtmlElementIndexer

        Friend Shared Function Wrap(ByVal nodes As HtmlAgilityPack.HtmlNodeCollection) As HtmlNodeCollection
            Dim result As New HtmlNodeCollection()
            For Each n As HtmlAgilityPack.HtmlNode In nodes
                If n.NodeType = HtmlAgilityPack.HtmlNodeType.Comment Then Continue For
                If n.NodeType = HtmlAgilityPack.HtmlNodeType.Text AndAlso String.IsNullOrWhiteSpace(n.InnerText) Then Continue For
                result.Items.Add(New HtmlElement(n))
            Next
            Return result
        End Function

        ''' <summary>Elements with this tag name, in document order; with searchChildren also those
        ''' below them.</summary>
        Public Function FindByName(ByVal name As String, Optional ByVal searchChildren As Boolean = True) As HtmlNodeCollection
            Return Find(Function(e) String.Equals(e.Name, name, StringComparison.OrdinalIgnoreCase), searchChildren)
        End Function

        Public Function FindByAttributeName(ByVal attributeName As String, Optional ByVal searchChildren As Boolean = True) As HtmlNodeCollection
            Return Find(Function(e) e.Source.Attributes.Contains(attributeName), searchChildren)
        End Function

        Public Function FindByAttributeNameValue(ByVal attributeName As String, ByVal attributeValue As String, Optional ByVal searchChildren As Boolean = True) As HtmlNodeCollection
            Return Find(Function(e) e.Source.Attributes.Contains(attributeName) AndAlso
                            String.Equals(e.Source.GetAttributeValue(attributeName, String.Empty), attributeValue, StringComparison.OrdinalIgnoreCase), searchChildren)
        End Function

        Private Function Find(ByVal match As Func(Of HtmlElement, Boolean), ByVal searchChildren As Boolean) As HtmlNodeCollection
            Dim result As New HtmlNodeCollection()
            Collect(Me, match, searchChildren, result)
            Return result
        End Function

        Private Shared Sub Collect(ByVal nodes As HtmlNodeCollection, ByVal match As Func(Of HtmlElement, Boolean), ByVal searchChildren As Boolean, ByVal result As HtmlNodeCollection)
            For Each e As HtmlElement In nodes.Items
                If match(e) Then result.Items.Add(e)
                If searchChildren Then Collect(e.Nodes, match, True, result)
            Next
        End Sub

    End Class

End Namespace
