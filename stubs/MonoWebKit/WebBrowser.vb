' Stand-in browser engine for Mono's WebBrowser control (Mono loads the assembly mono-webkit when
' MONO_BROWSER_ENGINE=webkit). It does not draw pages: Navigation.Go reads a local page, runs its
' script tags with Jint and raises LoadFinished; Document.InvokeScript evaluates code in that
' page's engine; Reload runs the page again. Every other member does nothing or throws
' NotSupportedException.
Imports System.Reflection
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    ''' <summary>
    ''' The class that Mono creates. Visual Basic cannot declare IWebBrowser's CreateNewWindow event
    ''' (its handlers answer a value), so creating this class gives a BrowserEngine's proxy for
    ''' IWebBrowser instead.
    ''' </summary>
    <EngineProxy>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class EngineProxyAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return DirectCast(New BrowserEngine().GetTransparentProxy(), MarshalByRefObject)
        End Function
    End Class

    ''' <summary>Answers the calls made on IWebBrowser, and is its Navigation.</summary>
    Public Class BrowserEngine
        Inherits RealProxy
        Implements INavigation

        Private ReadOnly page As New Page()
        Private url As String
        Private ReadOnly handlers As New Dictionary(Of String, [Delegate])

        Public Sub New()
            MyBase.New(GetType(IWebBrowser))
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then Return New Constructed(GetTransparentProxy())
            Dim c = DirectCast(msg, IMethodCallMessage)
            Dim result As Object = Nothing
            Select Case c.MethodName
                Case "Load", "get_Initialized"
                    result = True
                Case "get_Document"
                    result = page
                Case "get_Navigation"
                    result = Me
                Case Else
                    If c.MethodName.StartsWith("add_") Then
                        Dim name = c.MethodName.Substring(4)
                        handlers(name) = [Delegate].Combine(Handler(name), DirectCast(c.Args(0), [Delegate]))
                    ElseIf c.MethodName.StartsWith("remove_") Then
                        Dim name = c.MethodName.Substring(7)
                        handlers(name) = [Delegate].Remove(Handler(name), DirectCast(c.Args(0), [Delegate]))
                    ElseIf DirectCast(c.MethodBase, MethodInfo).ReturnType IsNot GetType(Void) Then
                        Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
                    End If
            End Select
            Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
        End Function

        Private Function Handler(name As String) As [Delegate]
            Dim found As [Delegate] = Nothing
            handlers.TryGetValue(name, found)
            Return found
        End Function

        Public Sub Go(url As String) Implements INavigation.Go
            Me.url = url
            page.Open(If(url.StartsWith("file:", StringComparison.OrdinalIgnoreCase), New Uri(url).LocalPath, url))
            Dim loadFinished = DirectCast(Handler("LoadFinished"), LoadFinishedEventHandler)
            If loadFinished IsNot Nothing Then loadFinished(GetTransparentProxy(), New LoadFinishedEventArgs(url))
        End Sub

        Public Sub Go(url As String, flags As LoadFlags) Implements INavigation.Go
            Go(url)
        End Sub

        Public Sub Go(index As Integer) Implements INavigation.Go
            Throw New NotSupportedException()
        End Sub

        Public Sub Go(index As Integer, relative As Boolean) Implements INavigation.Go
            Throw New NotSupportedException()
        End Sub

        Public Function Back() As Boolean Implements INavigation.Back
            Return False
        End Function

        Public Function Forward() As Boolean Implements INavigation.Forward
            Return False
        End Function

        Public Sub Home() Implements INavigation.Home
            Throw New NotSupportedException()
        End Sub

        ''' <summary>WebBrowser drops its document when it is disabled or enabled, and reloads.</summary>
        Public Sub Reload() Implements INavigation.Reload
            If url IsNot Nothing Then Go(url)
        End Sub

        Public Sub Reload(option1 As ReloadOption) Implements INavigation.Reload
            Reload()
        End Sub

        Public Sub [Stop]() Implements INavigation.Stop
        End Sub

        Public ReadOnly Property CanGoBack As Boolean Implements INavigation.CanGoBack
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean Implements INavigation.CanGoForward
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property HistoryCount As Integer Implements INavigation.HistoryCount
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>The answer to the construction call that the proxy is sent: the proxy itself.</summary>
    Friend Class Constructed
        Inherits ReturnMessage
        Implements IConstructionReturnMessage

        Public Sub New(proxy As Object)
            MyBase.New(proxy, New Object() {}, 0, Nothing, Nothing)
        End Sub

        Public Shadows ReadOnly Property OutArgs As Object() Implements IMethodReturnMessage.OutArgs
            Get
                Return New Object() {}
            End Get
        End Property
    End Class

End Namespace
