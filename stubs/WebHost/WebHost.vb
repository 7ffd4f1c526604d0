' Stand-in for the xsp4 web server: Debian's mono-xsp4 4.2 can't start under Mono 6.8 (it needs
' TLS types that Mono.Security no longer has). This serves an ASP.NET site folder on a loopback
' port through System.Web's own hosting and an HttpListener.
' Usage: mono WebHost.exe SiteFolder Port
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

''' <summary>
''' Serves an ASP.NET site folder on a loopback port. Main copies its own assembly into the site's
''' bin folder and creates Listener inside the site's application domain. Run then hands each
''' HttpListener request to a pool thread, which drives HttpRuntime through ListenerWorkerRequest.
''' That class collects the whole response in memory and sends it once when the request ends.
''' </summary>
Public Module WebHost
    Public Sub Main(ByVal Args() As String)
        Dim Root As String = Path.GetFullPath(Args(0))
        ' ASP.NET loads the listener class from the site's bin folder.
        Dim Exe As String = GetType(WebHost).Assembly.Location
        File.Copy(Exe, Path.Combine(Root, "bin", Path.GetFileName(Exe)), True)
        Dim Host As Listener = CType(ApplicationHost.CreateApplicationHost(GetType(Listener), "/", Root), Listener)
        Host.Run(Integer.Parse(Args(1)))
    End Sub
End Module

Public Class Listener
    Inherits MarshalByRefObject

    Public Sub Run(ByVal Port As Integer)
        Dim Http As New HttpListener
        Http.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Http.Start()
        Console.WriteLine("Serving " & HttpRuntime.AppDomainAppPath & " at http://127.0.0.1:" & Port & "/")
        Do
            Dim Context As HttpListenerContext = Http.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() HttpRuntime.ProcessRequest(New ListenerWorkerRequest(Context)))
        Loop
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' One request: read from the HttpListener request, the response buffered and sent at its end.
''' </summary>
Public Class ListenerWorkerRequest
    Inherits HttpWorkerRequest

    Private ReadOnly Context As HttpListenerContext
    Private ReadOnly Output As New MemoryStream
    Private Sent As Boolean
    Private DeclaredLength As Long = -1

    Public Sub New(ByVal Context As HttpListenerContext)
        Me.Context = Context
    End Sub

    Public Overrides Function GetUriPath() As String
        Return Uri.UnescapeDataString(Context.Request.Url.AbsolutePath)
    End Function

    Public Overrides Function GetQueryString() As String
        Return Context.Request.Url.Query.TrimStart("?"c)
    End Function

    Public Overrides Function GetRawUrl() As String
        Return Context.Request.RawUrl
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return Context.Request.HttpMethod
    End Function

    Public Overrides Function GetHttpVersion() As String
        Return "HTTP/" & Context.Request.ProtocolVersion.ToString()
    End Function

    Public Overrides Function GetRemoteAddress() As String
        Return Context.Request.RemoteEndPoint.Address.ToString()
    End Function

    Public Overrides Function GetRemotePort() As Integer
        Return Context.Request.RemoteEndPoint.Port
    End Function

    Public Overrides Function GetLocalAddress() As String
        Return Context.Request.LocalEndPoint.Address.ToString()
    End Function

    Public Overrides Function GetLocalPort() As Integer
        Return Context.Request.LocalEndPoint.Port
    End Function

    Public Overrides Function GetServerName() As String
        Return Context.Request.Url.Host
    End Function

    Public Overrides Function GetAppPath() As String
        Return HttpRuntime.AppDomainAppVirtualPath
    End Function

    Public Overrides Function GetAppPathTranslated() As String
        Return HttpRuntime.AppDomainAppPath
    End Function

    Public Overrides Function GetFilePath() As String
        Return GetUriPath()
    End Function

    Public Overrides Function GetFilePathTranslated() As String
        Return MapPath(GetUriPath())
    End Function

    Public Overrides Function GetPathInfo() As String
        Return ""
    End Function

    Public Overrides Function MapPath(ByVal VirtualPath As String) As String
        Return Path.Combine(HttpRuntime.AppDomainAppPath, VirtualPath.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal Index As Integer) As String
        Return Context.Request.Headers(GetKnownRequestHeaderName(Index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal Name As String) As String
        Return Context.Request.Headers(Name)
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Dim Unknown As New List(Of String())
        For Each Name As String In Context.Request.Headers.AllKeys
            If GetKnownRequestHeaderIndex(Name) < 0 Then Unknown.Add(New String() {Name, Context.Request.Headers(Name)})
        Next
        Return Unknown.ToArray()
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return Nothing
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return False
    End Function

    Public Overrides Function GetTotalEntityBodyLength() As Integer
        Return CInt(Math.Max(Context.Request.ContentLength64, 0))
    End Function

    Public Overrides Function ReadEntityBody(ByVal Buffer() As Byte, ByVal Size As Integer) As Integer
        Return Context.Request.InputStream.Read(Buffer, 0, Size)
    End Function

    Public Overrides Sub SendStatus(ByVal StatusCode As Integer, ByVal StatusDescription As String)
        Context.Response.StatusCode = StatusCode
        Context.Response.StatusDescription = StatusDescription
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal Index As Integer, ByVal Value As String)
        SendUnknownResponseHeader(GetKnownResponseHeaderName(Index), Value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal Name As String, ByVal Value As String)
        Select Case Name.ToLower()
            Case "content-length"
                If DeclaredLength < 0 Then DeclaredLength = CLng(Value)
            Case "transfer-encoding", "connection", "keep-alive"
            Case "content-type"
                Context.Response.ContentType = Value
            Case Else
                Context.Response.AppendHeader(Name, Value)
        End Select
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal Data() As Byte, ByVal Length As Integer)
        If Not Sent Then Output.Write(Data, 0, Length)
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal FileName As String, ByVal Offset As Long, ByVal Length As Long)
        Using Stream As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            Dim Data(CInt(If(Length < 0, Stream.Length - Offset, Length)) - 1) As Byte
            Stream.Seek(Offset, SeekOrigin.Begin)
            Stream.Read(Data, 0, Data.Length)
            Output.Write(Data, 0, Data.Length)
        End Using
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal Handle As IntPtr, ByVal Offset As Long, ByVal Length As Long)
        Throw New NotSupportedException()
    End Sub

    ''' <summary>
    ''' The final flush (Response.End among them) sends the response; what is written after it is dropped.
    ''' </summary>
    Public Overrides Sub FlushResponse(ByVal FinalFlush As Boolean)
        If FinalFlush Then EndOfRequest()
    End Sub

    Public Overrides Sub EndOfRequest()
        SyncLock Output
            If Sent Then Return
            Sent = True
        End SyncLock
        Try
            ' As over HTTP, a client reads no more than the Content-Length that the page declares.
            Dim Length As Long = If(DeclaredLength >= 0, Math.Min(DeclaredLength, Output.Length), Output.Length)
            Context.Response.ContentLength64 = Length
            Context.Response.OutputStream.Write(Output.GetBuffer(), 0, CInt(Length))
            Context.Response.Close()
        Catch
        End Try
    End Sub
End Class
