Imports System.Collections.Generic
Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail
Imports System.Web

Namespace MinoLix.Web

    ''' <summary>The current request's diagnostics: its trace lines, and the error email that carries them.</summary>
    Public Class Diagnostics
        Private ReadOnly _traceLines As New List(Of String)

        Public Shared ReadOnly Property CurrentContext As Diagnostics
            Get
                Dim items = HttpContext.Current.Items
                If items(GetType(Diagnostics)) Is Nothing Then items(GetType(Diagnostics)) = New Diagnostics
                Return CType(items(GetType(Diagnostics)), Diagnostics)
            End Get
        End Property

        Public Sub AddTraceInfo(className As String, methodName As String, parameters As String)
            Dim line = String.Format("{0}.{1}({2})", className, methodName, parameters)
            HttpContext.Current.Trace.Write("MinoLix", line)
            _traceLines.Add(line)
        End Sub

        ''' <summary>
        ''' Mails the exception and this request's trace lines to the ErrorEmailTo setting. The mail
        ''' settings are read here, since Mono's SmtpClient takes only the network ones itself.
        ''' </summary>
        Public Sub SendErrorEmail(exception As Exception)
            Dim settings = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
            Using client As New SmtpClient(),
                  message As New MailMessage(settings.From, ConfigurationManager.AppSettings("ErrorEmailTo"))
                message.Subject = "Error on " & HttpContext.Current.Request.Url.ToString()
                message.Body = exception.ToString() & vbCrLf & vbCrLf & "Trace:" & vbCrLf & String.Join(vbCrLf, _traceLines)
                client.DeliveryMethod = settings.DeliveryMethod
                If settings.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                    client.PickupDirectoryLocation = settings.SpecifiedPickupDirectory.PickupDirectoryLocation
                    IO.Directory.CreateDirectory(client.PickupDirectoryLocation)
                End If
                client.Send(message)
            End Using
        End Sub

    End Class

End Namespace
