Imports System.IO
Imports System.Net
Imports Xunit

Namespace KeepAlive.Tests
' Runs against the site that start.sh serves.
Public Class DefaultPageTests

    ''' <summary>
    ''' Sends a GET to the local site with an optional raw Cookie header; a WebException that
    ''' carries a response, such as a 500, is returned like a normal response so tests can assert on
    ''' error status codes.
    ''' </summary>
    Private Shared Function Fetch(ByVal cookies As String) As HttpWebResponse
        Dim request As HttpWebRequest = CType(WebRequest.Create("http://127.0.0.1:8080/default.aspx"), HttpWebRequest)
        If cookies IsNot Nothing Then request.Headers.Add("Cookie", cookies)
        Try
            Return CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Return CType(ex.Response, HttpWebResponse)
        End Try
    End Function

    <Fact>
    Public Sub RoundTripRendersPageAndFailsWithoutTable()
        Using response As HttpWebResponse = Fetch(Nothing)
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            ' The rendered markup must include the server form with id form1.
            Assert.Contains("id=""form1""", New StreamReader(response.GetResponseStream()).ReadToEnd())
        End Using
        ' SQLite makes an empty database in place of a missing file, so the table is missing.
        Dim database As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/keepalive.db")
        ' Renaming the file leaves the next request with an empty database, so its query fails and
        ' the server answers 500.
        File.Move(database, database & ".saved")
        Try
            Using response As HttpWebResponse = Fetch(Nothing)
                Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
            End Using
            ' The failed round trip must still close its connection: no process keeps the file open.
            Dim info As New Diagnostics.ProcessStartInfo("find", "/proc -maxdepth 3 -lname *" & Path.GetFileName(database)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            ' Descriptor links in /proc/<pid>/fd sit three levels deep, so any open handle on the
            ' file shows up; empty output means none is left.
            Using find As Diagnostics.Process = Diagnostics.Process.Start(info)
                Assert.Equal("", find.StandardOutput.ReadToEnd())
            End Using
        Finally
            ' Removes the empty database the failed request created, then restores the saved one,
            ' even when an assertion above failed.
            File.Delete(database)
            File.Move(database & ".saved", database)
        End Try
    End Sub

    <Fact>
    Public Sub EndingSessionExpiresOnlySentCookies()
        Using response As HttpWebResponse = Fetch("ASP.NET_SessionId=abc; AuthToken=x")
            For Each name As String In {"ASP.NET_SessionId", "AuthToken"}
                ' Each sent cookie must come back emptied with an expires date, captured up to
                ' GMT.
                Dim match As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(response.Headers("Set-Cookie"), name & "=;[^,]*expires=\w+, ([^;]+GMT)")
                Assert.True(match.Success, name)
                ' An expiry in the past makes the client drop the cookie.
                Assert.True(DateTime.Parse(match.Groups(1).Value) < DateTime.Now, name)
            Next
        End Using
        Using response As HttpWebResponse = Fetch(Nothing)
            ' A request without AuthToken must not get it set or cleared.
            Assert.DoesNotContain("AuthToken", If(response.Headers("Set-Cookie"), ""))
        End Using
    End Sub

End Class
End Namespace
