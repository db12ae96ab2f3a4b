' Stand-in for Internet Explorer's mshtml interop library, with only the members that
' WebFormInput calls. A document is an HTML file on disk, read by HtmlAgilityPack; setting an
' element's value or checked state writes the file back at once.
Imports System.Runtime.InteropServices
Imports HtmlAgilityPack

Public Interface IHTMLDocument2
    ReadOnly Property url As String
    ReadOnly Property title As String
    ReadOnly Property activeElement As IHTMLElement
    ReadOnly Property all As HTMLElementCollection
    ReadOnly Property frames As HTMLElementCollection
    Sub close()
End Interface

Public Interface IHTMLElement
    ReadOnly Property tagName As String
End Interface

Public Interface HTMLFormElement
    ReadOnly Property name As String
    ReadOnly Property id As String
End Interface

Public Interface HTMLSelectElement
    Inherits HTMLFormElement
    ReadOnly Property form As HTMLFormElement
    ReadOnly Property disabled As Boolean
    Property value As String
End Interface

Public Interface HTMLTextAreaElement
    Inherits HTMLSelectElement
    ReadOnly Property [readOnly] As Boolean
End Interface

Public Interface HTMLInputElement
    Inherits HTMLTextAreaElement
    ReadOnly Property type As String
    Property checked As Boolean
End Interface

<ComVisible(True)>
Public Class HTMLDocumentClass
    Implements IHTMLDocument2

    Private ReadOnly path As String
    Private ReadOnly doc As New HtmlDocument

    Shared Sub New()
        ' Let a form hold its fields and an option its text, as browsers parse them.
        HtmlNode.ElementsFlags.Remove("form")
        HtmlNode.ElementsFlags.Remove("option")
    End Sub

    Public Sub New(ByVal file As String)
        path = System.IO.Path.GetFullPath(file)
        doc.Load(path)
    End Sub

    ''' <summary>
    ''' Called by ObjectFromLresult of the oleacc.dll stand-in (../win32.c) for the page of a window.
    ''' </summary>
    Public Shared Function Open(ByVal file As String) As IntPtr
        Return Marshal.GetIUnknownForObject(New HTMLDocumentClass(file))
    End Function

    Friend Sub Save()
        doc.Save(path)
    End Sub

    Friend Function Wrap(ByVal node As HtmlNode) As HTMLElementClass
        If node Is Nothing Then Return Nothing
        If node.Name = "input" Then Return New HTMLInputElementClass(Me, node)
        Return New HTMLElementClass(Me, node)
    End Function

    Public ReadOnly Property url As String Implements IHTMLDocument2.url
        Get
            Return New Uri(path).AbsoluteUri
        End Get
    End Property

    Public ReadOnly Property title As String Implements IHTMLDocument2.title
        Get
            Dim node As HtmlNode = doc.DocumentNode.SelectSingleNode("//title")
            Return If(node Is Nothing, "", HtmlEntity.DeEntitize(node.InnerText).Trim())
        End Get
    End Property

    Public ReadOnly Property activeElement As IHTMLElement Implements IHTMLDocument2.activeElement
        Get
            ' The real document gives the element that has focus, or the body; this stub keeps no
            ' focus and gives the first element with an autofocus attribute, else the body.
            Return Wrap(If(doc.DocumentNode.SelectSingleNode("//*[@autofocus]"), doc.DocumentNode.SelectSingleNode("//body")))
        End Get
    End Property

    Public ReadOnly Property all As HTMLElementCollection Implements IHTMLDocument2.all
        Get
            Return New HTMLElementCollection(doc.DocumentNode.Descendants().Where(Function(n) n.NodeType = HtmlNodeType.Element).Select(Function(n) Wrap(n)).ToList())
        End Get
    End Property

    Public ReadOnly Property frames As HTMLElementCollection Implements IHTMLDocument2.frames
        Get
            Dim dir As String = System.IO.Path.GetDirectoryName(path)
            ' Each read builds a new document from each frame's src, taken as a file path beside
            ' this page and read from disk, unlike IE, whose frames are the page's loaded windows.
            Return New HTMLElementCollection(doc.DocumentNode.Descendants().Where(Function(n) (n.Name = "iframe" Or n.Name = "frame") AndAlso n.GetAttributeValue("src", "") <> "").Select(Function(n) New HTMLWindow2(New HTMLDocumentClass(System.IO.Path.Combine(dir, HtmlEntity.DeEntitize(n.GetAttributeValue("src", "")))))).ToList())
        End Get
    End Property

    ''' <summary>
    ''' Empty body: in IE, close ends the output stream that open began and shows what was written
    ''' there; here nothing happens.
    ''' </summary>
    Public Sub close() Implements IHTMLDocument2.close
    End Sub

End Class

''' <summary>
''' The elements of a document, or its frames (HTMLWindow2).
''' </summary>
Public Class HTMLElementCollection
    Private ReadOnly items As IList

    Friend Sub New(ByVal items As IList)
        Me.items = items
    End Sub

    Public ReadOnly Property length As Integer
        Get
            Return items.Count
        End Get
    End Property

    ''' <summary>
    ''' Only an index is taken: IE's item also finds an element by a name or id string, which CInt
    ''' here cannot convert, so such a call throws.
    ''' </summary>
    Public Function item(ByVal index As Object) As Object
        Return items(CInt(index))
    End Function
End Class

Public Class HTMLWindow2
    Public ReadOnly document As IHTMLDocument2

    Friend Sub New(ByVal document As IHTMLDocument2)
        Me.document = document
    End Sub
End Class

''' <summary>
''' Any element: as in IE, only an input element is an HTMLInputElementClass.
''' </summary>
Public Class HTMLElementClass
    Implements IHTMLElement, HTMLTextAreaElement

    Protected ReadOnly owner As HTMLDocumentClass
    Protected ReadOnly node As HtmlNode

    Friend Sub New(ByVal owner As HTMLDocumentClass, ByVal node As HtmlNode)
        Me.owner = owner
        Me.node = node
    End Sub

    Protected Function Attr(ByVal name As String) As String
        Return HtmlEntity.DeEntitize(node.GetAttributeValue(name, ""))
    End Function

    Public ReadOnly Property tagName As String Implements IHTMLElement.tagName
        Get
            Return node.Name.ToUpper()
        End Get
    End Property

    Public ReadOnly Property name As String Implements HTMLFormElement.name
        Get
            Return Attr("name")
        End Get
    End Property

    Public ReadOnly Property id As String Implements HTMLFormElement.id
        Get
            Return Attr("id")
        End Get
    End Property

    Public ReadOnly Property [readOnly] As Boolean Implements HTMLTextAreaElement.readOnly
        Get
            Return node.Attributes("readonly") IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property disabled As Boolean Implements HTMLSelectElement.disabled
        Get
            Return node.Attributes("disabled") IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property form As HTMLFormElement Implements HTMLSelectElement.form
        Get
            Return owner.Wrap(node.Ancestors("form").FirstOrDefault())
        End Get
    End Property

    Private Function OptionValue(ByVal opt As HtmlNode) As String
        Return If(opt.Attributes("value") Is Nothing, HtmlEntity.DeEntitize(opt.InnerText).Trim(), HtmlEntity.DeEntitize(opt.GetAttributeValue("value", "")))
    End Function

    Public Property value As String Implements HTMLSelectElement.value
        Get
            Select Case node.Name
                Case "textarea"
                    Return HtmlEntity.DeEntitize(node.InnerText)
                Case "select"
                    Dim opts As List(Of HtmlNode) = node.Descendants("option").ToList()
                    Dim opt As HtmlNode = If(opts.FirstOrDefault(Function(o) o.Attributes("selected") IsNot Nothing), opts.FirstOrDefault())
                    Return If(opt Is Nothing, "", OptionValue(opt))
                Case Else
                    Return Attr("value")
            End Select
        End Get
        Set(ByVal text As String)
            Select Case node.Name
                Case "textarea"
                    node.InnerHtml = HtmlEntity.Entitize(text, True, True)
                Case "select"
                    For Each opt As HtmlNode In node.Descendants("option")
                        opt.Attributes.Remove("selected")
                        If OptionValue(opt) = text Then opt.SetAttributeValue("selected", "selected")
                    Next
                Case Else
                    node.SetAttributeValue("value", HtmlEntity.Entitize(text, True, True))
            End Select
            owner.Save()
        End Set
    End Property

End Class

Public Class HTMLInputElementClass
    Inherits HTMLElementClass
    Implements HTMLInputElement

    Friend Sub New(ByVal owner As HTMLDocumentClass, ByVal node As HtmlNode)
        MyBase.New(owner, node)
    End Sub

    Public ReadOnly Property type As String Implements HTMLInputElement.type
        Get
            Dim t As String = Attr("type").ToLower()
            Return If(t = "", "text", t)
        End Get
    End Property

    Public Property checked As Boolean Implements HTMLInputElement.checked
        Get
            Return node.Attributes("checked") IsNot Nothing
        End Get
        Set(ByVal blnOn As Boolean)
            node.Attributes.Remove("checked")
            If blnOn Then node.SetAttributeValue("checked", "checked")
            owner.Save()
        End Set
    End Property

End Class
