' Diagnostics of the current request: trace lines and the error e-mail.
Public Class Diagnostics
    ''' <summary>
    ''' Gets one line per AddTraceInfo call for the life of the request, and SendErrorEmail copies
    ''' the whole text into the mail body after the exception.
    ''' </summary>
    Private ReadOnly _trace As New StringBuilder

    Public Property PageName As String

    Public Shared ReadOnly Property CurrentContext As Diagnostics
        Get
            ' HttpContext.Items lasts for one request, so every caller in that request shares this
            ' one instance and the next request starts with an empty trace and no PageName.
            Dim items = HttpContext.Current.Items
            If items("Diagnostics") Is Nothing Then items("Diagnostics") = New Diagnostics
            Return items("Diagnostics")
        End Get
    End Property

    Public Sub AddTraceInfo(ByVal className As String, ByVal methodName As String, ByVal info As String)
        _trace.AppendLine(className & "." & methodName & " " & info)
    End Sub

    ' Mails the error to appSettings ErrorEmailTo through Web.config's mail settings.
    Public Sub SendErrorEmail(ByVal exception As Exception)
        Using message As New MailMessage(), client As New SmtpClient()
            message.To.Add(ConfigurationManager.AppSettings("ErrorEmailTo"))
            message.Subject = "Error on " & PageName
            message.Body = "Page: " & PageName & vbCrLf & exception.ToString() & vbCrLf & "Trace:" & vbCrLf & _trace.ToString()
            client.Send(message)
        End Using
    End Sub
End Class
