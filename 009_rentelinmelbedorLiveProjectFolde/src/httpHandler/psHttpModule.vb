Imports System.Web


Namespace httpHandler
Public Class psHttpModule
    Implements System.Web.IHttpModule
    Sub Dispose() Implements System.Web.IHttpModule.Dispose

    End Sub

    Sub Init(ByVal context As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler context.ResolveRequestCache, AddressOf Me.ResolveRequestCache

    End Sub

    Sub ResolveRequestCache(ByVal s As Object, ByVal e As System.EventArgs)
        Dim app As System.Web.HttpApplication = CType(s, System.Web.HttpApplication)
        Dim appName As String
        Dim txOptions As String
        Dim qsPos As Integer
        Dim requestPath As String
        Dim projectNumber As String
        Dim file As String
        Dim Part As String()

        ' get the virtual folder this web site is using.
        appName = app.Request.ApplicationPath.Trim("/"c)

        ' build the path like this Url.aspx?options
        requestPath = app.Context.Request.Path.Trim("/"c)

        'Remove App Part
        If requestPath.ToLower.StartsWith(appName.ToLower) Then
            ' Under app "/portal", the path "/portal/project/100" becomes "project/100". At the
            ' site root appName is "", the prefix test always passes, and Substring(0) keeps the
            ' path.
            requestPath = requestPath.Substring(appName.Length)
            requestPath = requestPath.Trim("/"c)
        End If
        'Remove Parameters
        txOptions = ""

        qsPos = requestPath.IndexOf("?")
        If qsPos > 0 Then
            txOptions = requestPath.Substring(qsPos, requestPath.Length - qsPos)
            requestPath = requestPath.Substring(0, qsPos)
        End If

        If appName.Length > 0 Then
            appName = "/" & appName
        End If
        ' "/portal/project/100" is redirected to "/portal/project/100/". Response.Redirect ends
        ' the request, so none of the rewrites below run for it.
        If Not app.Context.Request.Path.EndsWith("/") And Not IsFile(requestPath) Then
            app.Response.Redirect(appName & "/" & IIf(requestPath.Length > 0, requestPath & "/", ""))
        End If

        If requestPath.ToLower.Contains("app_themes/") Then
            ' A page at project/100/ requesting project/100/App_Themes/x.css is rewritten to
            ' /portal/App_Themes/x.css, keeping the original case of the theme path.
            app.Context.RewritePath(appName & "/" & requestPath.Substring(requestPath.ToLower.IndexOf("app_themes/")))
            Exit Sub
        End If


        If (requestPath.ToLower.Contains("project/")) Then
            ' Real page names under a project URL are sent back to the page at the application
            ' root, which drops the project segment.
            If requestPath.ToLower.Contains("project.aspx") Then
                app.Response.Redirect(appName & "/" & "Project.aspx")
                Exit Sub
            End If
            If requestPath.ToLower.Contains("myoverview.aspx") Then
                app.Response.Redirect(appName & "/" & "MyOverview.aspx")
                Exit Sub
            End If
            If requestPath.ToLower.Contains("default.aspx") Then
                app.Response.Redirect(appName & "/" & "Default.aspx")
                Exit Sub
            End If
            ' 8 is the length of "project/". "project/100/plan.pdf" gives project "100" and file
            ' "plan.pdf", which becomes Project.aspx?project=100&file=plan.pdf. Only the first
            ' segment after the number is used as the file.
            projectNumber = requestPath.Substring(requestPath.ToLower.IndexOf("project/") + 8)
            file = ""
            If projectNumber.Contains("/") Then
                Part = projectNumber.Split("/"c)
                projectNumber = Part(0)
                file = Part(1)
            End If
            app.Context.RewritePath(appName & "/" & "Project.aspx?project=" & projectNumber & IIf(file.Length > 0, "&file=" & file, ""))
        ElseIf (app.Context.Request.Path.EndsWith("/")) Then
            ' A folder URL such as "/portal/news/" is served by news/Default.aspx.
            app.Context.RewritePath(appName & "/" & requestPath & "/Default.aspx")
        Else
            app.Context.RewritePath(appName & "/" & requestPath)
        End If
    End Sub

    Public Shared Function IsFile(ByVal requestedpath As String) As Boolean
        Dim lastSegment As String = ""
        If requestedpath.Contains("/") Then
            lastSegment = requestedpath.Substring(requestedpath.LastIndexOf("/")) 'filename or path
        Else
            lastSegment = requestedpath
        End If
        Dim dotIndex As Integer = lastSegment.IndexOf(".")
        ' The length minus the index of the first dot counts the dot too, so extensions of up to
        ' four characters pass. "/plan.pdf" gives 9-5=4, a file. "a.backup" gives 8-1=7 and
        ' "x.tar.gz" gives 7, so neither is a file. A segment without a dot is never a file.
        If dotIndex > 0 And (lastSegment.Length - dotIndex) <= 5 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
End Namespace
