' Stand-in for the sign-in service, which lies outside this project: signs users in and out and
' changes their passwords against the stand-in's own users file, stubs/Users.txt (one user a line:
' user name, password, real name, designation, separated by tabs).
Namespace Stubs

    Friend Module UsersFile
        Private ReadOnly FilePath As String = IO.Path.Combine(HttpRuntime.AppDomainAppPath, "..", "stubs", "Users.txt")

        ''' <summary>The user's fields, or Nothing when the name and password do not match a user.</summary>
        Function Find(userName As String, password As String) As String()
            Return IO.File.ReadAllLines(FilePath).Select(Function(line) line.Split(ControlChars.Tab)).
                FirstOrDefault(Function(user) user(0) = userName AndAlso user(1) = password)
        End Function

        Sub SetPassword(userName As String, password As String)
            Dim lines As String() = IO.File.ReadAllLines(FilePath)
            For i As Integer = 0 To lines.Length - 1
                Dim user As String() = lines(i).Split(ControlChars.Tab)
                If user(0) = userName Then user(1) = password : lines(i) = String.Join(ControlChars.Tab, user)
            Next
            IO.File.WriteAllLines(FilePath, lines)
        End Sub

        Sub WritePage(context As HttpContext, title As String, message As String, fields As String)
            context.Response.Write("<!DOCTYPE html><html><head><title>" & title & "</title></head><body><h1>" & title & "</h1>" &
                "<p id=""message"">" & HttpUtility.HtmlEncode(message) & "</p><form method=""post"">" & fields &
                "<input type=""submit"" value=""" & title & """ /></form></body></html>")
        End Sub
    End Module

    ''' <summary>What the stand-in's pages share: a reusable handler that reads and writes the session.</summary>
    Public MustInherit Class StandInPage
        Implements IHttpHandler, IRequiresSessionState

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public MustOverride Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
    End Class

    ''' <summary>Login.aspx: checks the user name and password, fills the session and goes to the App Selector.</summary>
    Public Class SignIn
        Inherits StandInPage

        Public Overrides Sub ProcessRequest(context As HttpContext)
            Dim message As String = ""
            If context.Request.HttpMethod = "POST" Then
                Dim user As String() = UsersFile.Find(context.Request.Form("UserName"), context.Request.Form("Password"))
                If user IsNot Nothing Then
                    context.Session("UserName") = user(0)
                    context.Session("UserRealName") = user(2)
                    context.Session("Designation") = user(3)
                    context.Session("IdleMinutes") = context.Session.Timeout
                    context.Response.Redirect("AppSelector.aspx", False)
                    Return
                End If
                message = "Wrong user name or password."
            End If
            WritePage(context, "Sign In", message, "User name <input name=""UserName"" /> Password <input type=""password"" name=""Password"" /> ")
        End Sub
    End Class

    ''' <summary>SignOut.aspx: abandons the session and goes back to the sign-in page.</summary>
    Public Class SignOut
        Inherits StandInPage

        Public Overrides Sub ProcessRequest(context As HttpContext)
            context.Session.Abandon()
            context.Response.Redirect("Login.aspx", False)
        End Sub
    End Class

    ''' <summary>Common/ChangePassword.aspx: changes the signed-in user's password in the users file.</summary>
    Public Class ChangePassword
        Inherits StandInPage

        Public Overrides Sub ProcessRequest(context As HttpContext)
            Dim message As String = ""
            Dim form As System.Collections.Specialized.NameValueCollection = context.Request.Form
            If context.Request.HttpMethod = "POST" Then
                If UsersFile.Find(CStr(context.Session("UserName")), form("Current")) Is Nothing Then
                    message = "The current password is wrong."
                ElseIf String.IsNullOrEmpty(form("New")) Then
                    message = "The new password is empty."
                ElseIf form("New") <> form("Confirm") Then
                    message = "The confirmed password differs from the new one."
                Else
                    UsersFile.SetPassword(CStr(context.Session("UserName")), form("New"))
                    message = "The password is changed."
                End If
            End If
            WritePage(context, "Change Password", message, "Current <input type=""password"" name=""Current"" /> " &
                "New <input type=""password"" name=""New"" /> Confirm <input type=""password"" name=""Confirm"" /> ")
        End Sub
    End Class

End Namespace
