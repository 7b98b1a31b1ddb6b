' Stand-in for the browser engine behind the WebBrowser control (Internet Explorer on Windows).
' Mono's WebBrowser control loads it as the assembly mono-webkit when MONO_BROWSER_ENGINE=webkit
' and casts a new Mono.WebKit.WebBrowser to Mono.WebBrowser.IWebBrowser. Visual Basic can't declare
' that interface (the delegate of its CreateNewWindow event returns a value), so creating the class
' hands out instead a Forward, a proxy that passes each call on to the member of the same name and
' signature of a plain class here; the DOM is handed out the same way. What the program never
' reaches does nothing.
Imports System.Net
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Runtime.Remoting.Services
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit
    <Engine>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class EngineAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            ' A proxy of the interface, not of the context-bound class, which Mono would call directly
            ' from a thread without a context, such as the finalizer's.
            Return New Forward(GetType(IWebBrowser), New Browser()).GetTransparentProxy()
        End Function
    End Class

    Public Class Forward
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private ReadOnly Target As Object

        Public Sub New(type As Type, target As Object)
            MyBase.New(type)
            Me.Target = target
        End Sub

        Public Shared Function Wrap(Of T)(target As Object) As T
            Return New Forward(GetType(T), target).GetTransparentProxy()
        End Function

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then Return EnterpriseServicesHelper.CreateConstructionReturnMessage(msg, GetTransparentProxy())
            Dim c As IMethodCallMessage = msg
            Dim method As MethodInfo = Target.GetType().GetMethod(c.MethodName, c.MethodSignature)
            Dim result As Object = Nothing
            If method IsNot Nothing Then result = method.Invoke(Target, c.Args)
            If result Is Target Then result = GetTransparentProxy()
            Dim type As Type = CType(c.MethodBase, MethodInfo).ReturnType
            If result Is Nothing AndAlso type.IsValueType AndAlso type IsNot GetType(Void) Then result = Activator.CreateInstance(type)
            Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
        End Function

        Public Function CanCastTo(type As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return True
        End Function

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName
    End Class

    ' The engine (IWebBrowser and its INavigation).
    Public Class Browser
        Private Page As IDocument

        Public Event LoadStarted As LoadStartedEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler

        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            Return True
        End Function

        Public ReadOnly Property Document As IDocument
            Get
                Return Page
            End Get
        End Property

        Public ReadOnly Property Navigation As Browser
            Get
                Return Me
            End Get
        End Property

        ' Fetches the page off the UI thread, then raises the load events on it, as a browser does.
        ' A page that can't be fetched completes as an empty document, as an error page would.
        Public Sub Go(url As String)
            If Not url.Contains("://") Then url = "http://" & url
            Dim ui As SynchronizationContext = SynchronizationContext.Current
            ThreadPool.QueueUserWorkItem(
                Sub()
                    Dim html As String = ""
                    Try
                        html = New WebClient().DownloadString(url)
                    Catch ex As WebException
                    End Try
                    Dim parsed As IDocument = Forward.Wrap(Of IDocument)(Node.Parse(html))
                    ui.Post(
                        Sub()
                            RaiseEvent LoadStarted(Me, New LoadStartedEventArgs(url, ""))
                            Page = parsed
                            RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(url))
                            RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(url))
                        End Sub, Nothing)
                End Sub)
        End Sub
    End Class

    ' A page, an element or a run of text (IDocument and IElement).
    Public Class Node
        Private Shared ReadOnly Tokens As New Regex("<!--.*?-->|<![^>]*>|<(/?)([A-Za-z][\w:-]*)([^>]*)>|([^<]+)", RegexOptions.Singleline)
        Private Shared ReadOnly Attribute As New Regex("([^\s=/]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
        Private Shared ReadOnly Empty As String() = {"AREA", "BASE", "BR", "COL", "EMBED", "HR", "IMG", "INPUT", "LINK", "META", "PARAM", "SOURCE", "WBR"}

        Private Tag As String
        Private Attributes As String
        Private Text As String
        Private ReadOnly Kids As New List(Of Node)

        Public Shared Function Parse(html As String) As Node
            Dim open As New List(Of Node) From {New Node()}
            For Each m As Match In Tokens.Matches(html)
                Dim current As Node = open(open.Count - 1)
                Dim name As String = m.Groups(2).Value.ToUpperInvariant()
                If m.Groups(4).Success Then
                    current.Kids.Add(New Node With {.Text = m.Value})
                ElseIf m.Groups(2).Success AndAlso m.Groups(1).Value = "" Then
                    Dim element As New Node With {.Tag = name}
                    For Each a As Match In Attribute.Matches(m.Groups(3).Value)
                        element.Attributes &= " " & a.Groups(1).Value
                        If a.Groups(2).Success OrElse a.Groups(3).Success OrElse a.Groups(4).Success Then
                            element.Attributes &= "=""" & a.Groups(2).Value & a.Groups(3).Value & a.Groups(4).Value & """"
                        End If
                    Next
                    current.Kids.Add(element)
                    If Not element.IsEmpty AndAlso Not m.Groups(3).Value.EndsWith("/") Then open.Add(element)
                ElseIf m.Groups(2).Success Then
                    Dim at As Integer = open.FindLastIndex(Function(n) n.Tag = name)
                    If at > 0 Then open.RemoveRange(at, open.Count - at)
                End If
            Next
            Return open(0)
        End Function

        ' The matching descendants in document order, whatever the case of the name.
        Public Function GetElementsByTagName(name As String) As IElementCollection
            Dim found As New List(Of IElement)
            Collect(name.ToUpperInvariant(), found)
            Return Forward.Wrap(Of IElementCollection)(found)
        End Function

        Private Sub Collect(name As String, found As List(Of IElement))
            For Each k As Node In Kids
                If k.Tag = name Then found.Add(Forward.Wrap(Of IElement)(k))
                k.Collect(name, found)
            Next
        End Sub

        ' An element that has no content and no end tag, such as BR.
        Private ReadOnly Property IsEmpty As Boolean
            Get
                Return Array.IndexOf(Empty, Tag) >= 0
            End Get
        End Property

        Public ReadOnly Property InnerHTML As String
            Get
                Return String.Concat(Kids.Select(Function(k) k.OuterHTML))
            End Get
        End Property

        Public ReadOnly Property OuterHTML As String
            Get
                If Tag Is Nothing Then Return Text & InnerHTML
                Dim start As String = "<" & Tag & Attributes & ">"
                If IsEmpty Then Return start
                Return start & InnerHTML & "</" & Tag & ">"
            End Get
        End Property
    End Class
End Namespace
