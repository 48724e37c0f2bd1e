Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web

Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        ''' <summary>
        ''' With no signed-in user in the session, sends the browser to the sign-in page named by the
        ''' SignInUrl setting, which returns to this request's URL.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If CStr(context.Session("UserCode")) = "" Then
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Appends the message and the exception to today's file in the LogFolder setting.</summary>
        Public Sub AddToLogFile(ByVal Message As String, ByVal ex As Exception, ByVal FormName As String, ByVal UserCode As String)
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, ConfigurationManager.AppSettings("LogFolder"))
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "App_" & Date.Now.ToString("yyyyMMdd") & ".log"),
                Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & FormName & " " & UserCode & " " & Message & Environment.NewLine &
                If(ex Is Nothing, "", ex.ToString() & Environment.NewLine))
        End Sub

        ''' <summary>The date as text in the given format and the en-GB culture, or "" for none.</summary>
        Public Function GetDateString(ByVal Value As Object, ByVal Format As String) As String
            If IsDBNull(Value) OrElse CStr(Value) = "" Then Return ""
            Return CDate(Value).ToString(Format, CultureInfo.CreateSpecificCulture("en-GB"))
        End Function
    End Class
End Namespace
