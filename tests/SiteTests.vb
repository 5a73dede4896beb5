' Starts the site with the start command and drives it over HTTP.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Four folders above the test binaries is taken as the root holding the start script, the data
    ''' and the .run folder.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Public Shared ReadOnly Url As String = "http://127.0.0.1:8280"
    ''' <summary>
    ''' Sent mail is expected to land in this file; tests read it to see which error mails the site
    ''' wrote.
    ''' </summary>
    Public Shared ReadOnly MailLog As String = Path.Combine(Root, ".run/mail.log")
    Private ReadOnly _host As Process

    Public Sub New()
        ' Runs the start script in the root with PORT 8280, the port Url points at.
        Dim start As New ProcessStartInfo("bash", "start") With {.WorkingDirectory = Root}
        start.Environment("PORT") = "8280"
        _host = Process.Start(start)

        ' Waits until nginx listens and hands requests on to the mono server.
        Dim deadline As DateTime = DateTime.Now.AddMinutes(3)
        ' Polls every half second for up to three minutes; a 502 or a failed connection means the
        ' site is not ready yet. At the deadline the loop ends without failing, so a slow start
        ' shows up as failing tests.
        Do
            Try
                If Client(False).GetAsync("/TermsPrint.aspx").Result.StatusCode <> HttpStatusCode.BadGateway Then Exit Do
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(500)
        Loop While DateTime.Now < deadline
    End Sub

    ''' <summary>
    ''' Each client gets its own cookie container, so a sign-in never carries over to another
    ''' client; passing False lets a test see a redirect itself.
    ''' </summary>
    Public Shared Function Client(ByVal followRedirects As Boolean) As HttpClient
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = followRedirects, .CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(Url)}
    End Function

    ' Signs in through the stand-in sign-in page and follows its redirect back to TermsPrint.aspx.
    Public Shared Function OpenTermsAs(ByVal userName As String) As HttpResponseMessage
        ' The sign-in page sets the auth cookie and redirects to the ReturnUrl; the same client
        ' follows that redirect with its cookies and opens TermsPrint.aspx as this user.
        Dim form As New FormUrlEncodedContent({New KeyValuePair(Of String, String)("UserName", userName)})
        Return Client(True).PostAsync("/Obsalia/Login.aspx?ReturnUrl=%2fTermsPrint.aspx", form).Result
    End Function

    Public Shared Function MailLogText() As String
        ' A missing log reads as empty, so a test can take its before-state even before any mail
        ' has been written.
        Return If(File.Exists(MailLog), File.ReadAllText(MailLog), "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) stops the whole process tree, including the servers the script started.
        _host.Kill(True)
        _host.WaitForExit()
    End Sub

End Class

''' <summary>
''' IClassFixture gives every test in this class one shared Site, so the site starts once.
''' </summary>
Public Class SiteTests
    Implements IClassFixture(Of Site)

    <Fact>
    Public Sub AnonymousVisitorIsSentToSignIn()
        Dim response As HttpResponseMessage = Site.Client(False).GetAsync("/TermsPrint.aspx").Result

        ' Forms authentication answers with a 302 to the sign-in page, carrying the requested path
        ' URL-encoded in ReturnUrl.
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/Obsalia/Login.aspx?ReturnUrl=%2fTermsPrint.aspx", response.Headers.Location.OriginalString)
    End Sub

    ' anna has a saved cart, ben has none.
    <Theory>
    <InlineData("anna", "Spring rebate: one claim per household, postmarked by 30 April.")>
    <InlineData("ben", "Summer coupon: valid on purchases made between 1 June and 31 August.")>
    Public Sub SignedInUserGetsTermsOfTheirPromotion(ByVal userName As String, ByVal terms As String)
        Dim mailsBefore As String = Site.MailLogText()
        Dim response As HttpResponseMessage = Site.OpenTermsAs(userName)
        Dim html As String = response.Content.ReadAsStringAsync().Result

        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Assert.Equal("/TermsPrint.aspx", response.RequestMessage.RequestUri.AbsolutePath)
        Assert.Matches("<title>\s*Rewards Centre - Terms and Conditions\s*</title>", html)
        Assert.Contains("<span id=""lblInternetText"">" & terms & "</span>", html)
        ' An unchanged mail log shows that the page raised no error mail.
        Assert.Equal(mailsBefore, Site.MailLogText())
    End Sub

    ' carl's promotion has no terms in the data file.
    <Fact>
    Public Sub PageErrorIsMailed()
        ' The length before the request lets Substring keep only the mail written during this
        ' test.
        Dim mailsBefore As Integer = Site.MailLogText().Length
        Dim response As HttpResponseMessage = Site.OpenTermsAs("carl")

        Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
        Dim mail As String = Site.MailLogText().Substring(mailsBefore)
        ' The subject shows that the page set PageName before the error was mailed.
        Assert.Contains("Subject: Error on TermsPrint.aspx", mail)
        Assert.Contains("System.NullReferenceException", mail)
        Assert.Matches("Trace:'\s+b'\S+ \w+\.LoadPageData", mail)
    End Sub

End Class
