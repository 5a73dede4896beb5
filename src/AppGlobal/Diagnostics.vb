Namespace AppGlobal

    ' Trace and error mail of the current request.
    Public Class Diagnostics

        ''' <summary>
        ''' Holds the trace lines of one instance; because CurrentContext keeps one instance for
        ''' each request, a trace covers only the current request.
        ''' </summary>
        Private ReadOnly _trace As New System.Text.StringBuilder

        Public Property PageName() As String

        ''' <summary>
        ''' Creates the instance lazily under the key "Diagnostics" in HttpContext.Items, so every
        ''' caller in one request gets the same object and the next request starts empty; needs a
        ''' current HttpContext.
        ''' </summary>
        Public Shared ReadOnly Property CurrentContext() As Diagnostics
            Get
                Dim items As IDictionary = HttpContext.Current.Items

                If items("Diagnostics") Is Nothing Then
                    items("Diagnostics") = New Diagnostics
                End If

                Return CType(items("Diagnostics"), Diagnostics)
            End Get
        End Property

        Public Sub AddTraceInfo(ByVal className As String, ByVal methodName As String, ByVal info As String)
            ' Each call adds one line: the local time in the sortable "s" format, then
            ' Class.Method, then the info text.
            _trace.AppendLine(DateTime.Now.ToString("s") & " " & className & "." & methodName & " " & info)
        End Sub

        Public Sub SendErrorEmail(ByVal ex As Exception)
            Dim mail As New MailMessage
            Dim client As New SmtpClient

            ' The recipient comes from the ErrorEmailTo app setting; host and sender are not set
            ' here, so SmtpClient takes them from its default configuration.
            mail.To.Add(ConfigurationManager.AppSettings("ErrorEmailTo"))
            mail.Subject = "Error on " & PageName
            mail.Body = ex.ToString() & vbCrLf & vbCrLf & "Trace:" & vbCrLf & _trace.ToString()
            client.Send(mail)
        End Sub

    End Class

End Namespace
