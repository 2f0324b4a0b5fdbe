Imports System.Configuration
Imports System.IO
Imports System.Net.Configuration
Imports System.Net.Mail
Imports System.Text
Imports System.Web

Namespace MinoLix.Web

    ''' <summary>
    ''' Tracing and error mail for the current request.
    ''' </summary>
    Public Class Diagnostics

        Private _pageName As String

        Public Shared ReadOnly Property CurrentContext() As Diagnostics
            Get
                Dim items As IDictionary = HttpContext.Current.Items
                If items(GetType(Diagnostics)) Is Nothing Then
                    items(GetType(Diagnostics)) = New Diagnostics()
                End If

                Return CType(items(GetType(Diagnostics)), Diagnostics)
            End Get
        End Property

        ''' <summary>
        ''' The page that an error mail names: the request's path until a page sets it.
        ''' </summary>
        Public Property PageName() As String
            Get
                If String.IsNullOrEmpty(_pageName) Then
                    Return HttpContext.Current.Request.Path
                End If

                Return _pageName
            End Get
            Set(ByVal value As String)
                _pageName = value
            End Set
        End Property

        ''' <summary>
        ''' Writes a call to the ASP.NET trace, under the class name.
        ''' </summary>
        Public Sub AddTraceInfo(ByVal className As String, ByVal methodName As String, ByVal parameters As String)
            HttpContext.Current.Trace.Write(className, methodName & "(" & parameters & ")")
        End Sub

        ''' <summary>
        ''' Mails the page, URL, user and exception to the ErrorEmailTo address, as web.config's
        ''' mail settings deliver.
        ''' </summary>
        Public Sub SendErrorEmail(ByVal exception As Exception)
            Dim context As HttpContext = HttpContext.Current
            Dim body As New StringBuilder()
            body.AppendLine("Page: " & PageName)
            body.AppendLine("URL: " & context.Request.Url.ToString())
            body.AppendLine("User: " & context.User.Identity.Name)
            body.AppendLine()
            body.AppendLine(exception.ToString())

            Using message As New MailMessage(ConfigurationManager.AppSettings("ErrorEmailFrom"), ConfigurationManager.AppSettings("ErrorEmailTo"), "Error on " & PageName, body.ToString())
                Using client As New SmtpClient()
                    ' Mono's SmtpClient takes the host from web.config but not the delivery method,
                    ' so that and the pickup folder (relative to the site's folder) are set here.
                    Dim settings As SmtpSection = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
                    client.DeliveryMethod = settings.DeliveryMethod
                    If settings.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                        client.PickupDirectoryLocation = Path.GetFullPath(Path.Combine(HttpRuntime.AppDomainAppPath, settings.SpecifiedPickupDirectory.PickupDirectoryLocation))
                    End If
                    client.Send(message)
                End Using
            End Using
        End Sub

    End Class

End Namespace
