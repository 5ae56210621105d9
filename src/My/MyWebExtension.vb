' Supplies My.Computer, My.User, My.Log, My.Request and My.Response to web code. Computer, User
' and Log come from provider fields through GetInstance. Request and Response are read from
' HttpContext.Current on every access and are Nothing when no request is active. HideModuleName
' lets callers write My.Request without naming the module.
Namespace My
    ' Properties of the My namespace available to web projects
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MyWebExtension
        ''' <summary>
        ''' Each provider field is created once with the module and hands out its object through
        ''' GetInstance.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.ServerComputer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.WebUser)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.AspLog)

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.ServerComputer
            Get
                Return s_Computer.GetInstance
            End Get
        End Property

        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.WebUser
            Get
                Return s_User.GetInstance
            End Get
        End Property

        <Global.System.ComponentModel.Design.HelpKeyword("My.Request")>
        Friend ReadOnly Property Request() As Global.System.Web.HttpRequest
            <Global.System.Diagnostics.DebuggerHidden()>
            Get
                Dim current As Global.System.Web.HttpContext = Global.System.Web.HttpContext.Current
                ' HttpContext.Current is Nothing outside a request, for example in code run at
                ' application start or on a thread the request did not start, so callers must
                ' check for Nothing.
                If current IsNot Nothing Then
                    Return current.Request
                Else
                    Return Nothing
                End If
            End Get
        End Property

        <Global.System.ComponentModel.Design.HelpKeyword("My.Response")>
        Friend ReadOnly Property Response() As Global.System.Web.HttpResponse
            <Global.System.Diagnostics.DebuggerHidden()>
            Get
                Dim current As Global.System.Web.HttpContext = Global.System.Web.HttpContext.Current
                ' Same check as Request: having no current context yields Nothing rather than an
                ' exception.
                If current IsNot Nothing Then
                    Return current.Response
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.AspLog
            Get
                Return s_Log.GetInstance
            End Get
        End Property
    End Module
End Namespace
