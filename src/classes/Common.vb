Namespace Passwordstate

    Public Class Common

        ' Takes the user that the web server signed in into the session; a request with no signed-in user goes no further.
        Public Shared Sub QuerySessionStatus(ByVal pageUrl As String)
            Dim context = HttpContext.Current
            If context.Session("UserID") = "" Then context.Session("UserID") = context.Request.ServerVariables("REMOTE_USER")
            If context.Session("UserID") = "" Then
                context.Response.StatusCode = 401
                context.Response.End()
            End If
        End Sub

        ' The style block for the page's head: the BaseColor class in the colour that web.config sets.
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">.BaseColor { background-color: " & ConfigurationManager.AppSettings("BaseColor") & "; }</style>"
        End Function

    End Class

End Namespace
