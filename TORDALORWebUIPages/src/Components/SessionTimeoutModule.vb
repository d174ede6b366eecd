Namespace Global.TORDALOR.Web.Components
    ''' <summary>
    ''' Under Mono 6.8 an InProc session keeps the time-out it began with (web.config: 20 minutes), so a later
    ''' Session.Timeout = n (login.aspx.vb, GetTimeOut) is lost. This module keeps each page's Session.Timeout and
    ''' the time of the request in the session, and empties a session left idle longer than that on its next
    ''' request, which Default.aspx then treats as timed out. Mono never ends an expired session here (no Session_End).
    ''' Registered in web.config (system.web/httpModules).
    ''' </summary>
    Public Class SessionTimeoutModule
        Implements System.Web.IHttpModule

        Private Const KeyTimeout As String = "SessionTimeoutModule.Timeout"
        Private Const KeyLast As String = "SessionTimeoutModule.Last"

        Public Sub Init(ByVal app As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
            AddHandler app.PostAcquireRequestState, AddressOf CheckIdle
            AddHandler app.PostRequestHandlerExecute, AddressOf KeepTimeout
        End Sub

        Private Shared Sub CheckIdle(ByVal sender As Object, ByVal e As EventArgs)
            Dim objSession = CType(sender, System.Web.HttpApplication).Context.Session
            If objSession Is Nothing OrElse objSession(KeyLast) Is Nothing Then Return
            objSession.Timeout = objSession(KeyTimeout)
            If Now > CDate(objSession(KeyLast)).AddMinutes(objSession.Timeout) Then objSession.Clear()
        End Sub

        Private Shared Sub KeepTimeout(ByVal sender As Object, ByVal e As EventArgs)
            Dim objSession = CType(sender, System.Web.HttpApplication).Context.Session
            If objSession Is Nothing Then Return
            objSession(KeyTimeout) = objSession.Timeout
            objSession(KeyLast) = Now
        End Sub

        Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
        End Sub
    End Class
End Namespace
