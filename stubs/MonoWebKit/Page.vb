' Stand-in browser engine for Mono's WebBrowser control: the loaded page, whose scripts run in a
' Jint engine of its own. Only InvokeScript works; the page has no DOM, so every other member
' throws NotSupportedException.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Jint
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    Public Class Page
        Implements IDocument

        Private Shared ReadOnly ScriptTag As New Regex("<script([^>]*)>([\s\S]*?)</script\s*>", RegexOptions.IgnoreCase)
        Private Shared ReadOnly SrcAttribute As New Regex("\bsrc\s*=\s*[""']([^""']+)[""']", RegexOptions.IgnoreCase)
        Private engine As Engine

        ''' <summary>Runs the page's script tags in order: inline ones, and src relative to the page.</summary>
        Friend Sub Open(file As String)
            engine = New Engine()
            Dim folder = Path.GetDirectoryName(Path.GetFullPath(file))
            ' Every script tag is run whatever its type attribute says, and so is one inside an
            ' HTML comment, unlike a browser, which runs neither a script of a type other than
            ' JavaScript nor a commented-out one.
            For Each tag As Match In ScriptTag.Matches(IO.File.ReadAllText(file))
                Dim src = SrcAttribute.Match(tag.Groups(1).Value)
                If src.Success Then
                    ' The src value is joined to the page's folder as a file path and read from
                    ' disk, so a URL with a scheme such as http is not fetched as a browser would
                    ' fetch it.
                    Dim scriptFile = Path.Combine(folder, src.Groups(1).Value)
                    engine.Execute(IO.File.ReadAllText(scriptFile), scriptFile)
                Else
                    engine.Execute(tag.Groups(2).Value)
                End If
            Next
        End Sub

        Public Function InvokeScript(script As String) As String Implements IDocument.InvokeScript
            Return engine.Evaluate(script).ToString()
        End Function

        Public Function CreateAttribute(name As String) As IAttribute Implements IDocument.CreateAttribute
            Throw New NotSupportedException()
        End Function

        Public Function CreateElement(tagName As String) As IElement Implements IDocument.CreateElement
            Throw New NotSupportedException()
        End Function

        Public Function GetElement(x As Integer, y As Integer) As IElement Implements IDocument.GetElement
            Throw New NotSupportedException()
        End Function

        Public Function GetElementById(id As String) As IElement Implements IDocument.GetElementById
            Throw New NotSupportedException()
        End Function

        Public Function GetElementsByTagName(id As String) As IElementCollection Implements IDocument.GetElementsByTagName
            Throw New NotSupportedException()
        End Function

        Public Overloads Function GetHashCode() As Integer Implements IDocument.GetHashCode, INode.GetHashCode
            Return MyBase.GetHashCode()
        End Function

        Public Overloads Function Equals(obj As Object) As Boolean Implements INode.Equals
            Return MyBase.Equals(obj)
        End Function

        Public Sub Write(text As String) Implements IDocument.Write
            Throw New NotSupportedException()
        End Sub

        Public ReadOnly Property Active As IElement Implements IDocument.Active
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property ActiveLinkColor As String Implements IDocument.ActiveLinkColor
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Anchors As IElementCollection Implements IDocument.Anchors
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Applets As IElementCollection Implements IDocument.Applets
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property BackColor As String Implements IDocument.BackColor
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Property Background As String Implements IDocument.Background
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Body As IElement Implements IDocument.Body
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property Charset As String Implements IDocument.Charset
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Property Cookie As String Implements IDocument.Cookie
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property DocType As IDocumentType Implements IDocument.DocType
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property DocumentElement As IElement Implements IDocument.DocumentElement
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Domain As String Implements IDocument.Domain
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property ForeColor As String Implements IDocument.ForeColor
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Forms As IElementCollection Implements IDocument.Forms
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Images As IElementCollection Implements IDocument.Images
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Implementation As IDOMImplementation Implements IDocument.Implementation
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property LinkColor As String Implements IDocument.LinkColor
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Links As IElementCollection Implements IDocument.Links
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Stylesheets As IStylesheetList Implements IDocument.Stylesheets
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property Title As String Implements IDocument.Title
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Url As String Implements IDocument.Url
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property VisitedLinkColor As String Implements IDocument.VisitedLinkColor
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Window As IWindow Implements IDocument.Window
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Event LoadStopped As EventHandler Implements IDocument.LoadStopped

        Public Function AppendChild(child As INode) As INode Implements INode.AppendChild
            Throw New NotSupportedException()
        End Function

        Public Sub AttachEventHandler(eventName As String, handler As [Delegate]) Implements INode.AttachEventHandler
            Throw New NotSupportedException()
        End Sub

        Public Sub AttachEventHandler(eventName As String, handler As EventHandler) Implements INode.AttachEventHandler
            Throw New NotSupportedException()
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As [Delegate]) Implements INode.DetachEventHandler
            Throw New NotSupportedException()
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As EventHandler) Implements INode.DetachEventHandler
            Throw New NotSupportedException()
        End Sub

        Public Sub FireEvent(eventName As String) Implements INode.FireEvent
            Throw New NotSupportedException()
        End Sub

        Public Function InsertBefore(newChild As INode, refChild As INode) As INode Implements INode.InsertBefore
            Throw New NotSupportedException()
        End Function

        Public Function RemoveChild(child As INode) As INode Implements INode.RemoveChild
            Throw New NotSupportedException()
        End Function

        Public Function ReplaceChild(newChild As INode, oldChild As INode) As INode Implements INode.ReplaceChild
            Throw New NotSupportedException()
        End Function

        Public ReadOnly Property AccessibleObject As IntPtr Implements INode.AccessibleObject
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Attributes As IAttributeCollection Implements INode.Attributes
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property ChildNodes As INodeList Implements INode.ChildNodes
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property FirstChild As INode Implements INode.FirstChild
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property LastChild As INode Implements INode.LastChild
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property LocalName As String Implements INode.LocalName
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property [Next] As INode Implements INode.Next
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Owner As IDocument Implements INode.Owner
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Parent As INode Implements INode.Parent
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Previous As INode Implements INode.Previous
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Type As NodeType Implements INode.Type
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Property Value As String Implements INode.Value
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Event Click As NodeEventHandler Implements INode.Click
        Public Event DoubleClick As NodeEventHandler Implements INode.DoubleClick
        Public Event KeyDown As NodeEventHandler Implements INode.KeyDown
        Public Event KeyPress As NodeEventHandler Implements INode.KeyPress
        Public Event KeyUp As NodeEventHandler Implements INode.KeyUp
        Public Event MouseDown As NodeEventHandler Implements INode.MouseDown
        Public Event MouseEnter As NodeEventHandler Implements INode.MouseEnter
        Public Event MouseLeave As NodeEventHandler Implements INode.MouseLeave
        Public Event MouseMove As NodeEventHandler Implements INode.MouseMove
        Public Event MouseOver As NodeEventHandler Implements INode.MouseOver
        Public Event MouseUp As NodeEventHandler Implements INode.MouseUp
        Public Event OnBlur As NodeEventHandler Implements INode.OnBlur
        Public Event OnFocus As NodeEventHandler Implements INode.OnFocus
    End Class

End Namespace
