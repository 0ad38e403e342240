Imports System.Net
Imports System.Threading

''' <summary>
''' getPop and the bottom bar (linkBar), with the site's page served by the test on 127.0.0.1.
''' </summary>
Public Class LinkTests
    Function freePort() As Integer
        ' Port 0 lets the system pick a free port; the listener is stopped at once so HttpListener
        ' can take the port, or so nothing answers on it when no page is served.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        freePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' Runs getPop with htmAddr at a page that this test serves once, or at a port where nothing
    ''' answers when page is Nothing.
    ''' </summary>
    Sub getPopFrom(ByVal page As String)
        Dim addr As String = "http://127.0.0.1:" & freePort() & "/"
        Dim listener As New HttpListener
        If page IsNot Nothing Then
            listener.Prefixes.Add(addr)
            listener.Start()
            ' The server thread answers just one request, sending page only for /pop.htm and an
            ' empty body for any other path; GetContext blocks until that request comes.
            Dim server As New Thread(Sub()
                                         Dim c As HttpListenerContext = listener.GetContext()
                                         Dim bytes() As Byte = Text.Encoding.Default.GetBytes(If(c.Request.Url.AbsolutePath = "/pop.htm", page, ""))
                                         c.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                         c.Response.Close()
                                     End Sub)
            server.Start()
        End If
        Dim site As String = htmAddr
        ' htmAddr is swapped only while getPop runs and is restored in Finally, so a failing
        ' getPop cannot leave later tests pointed at this server.
        htmAddr = addr
        Try
            getPop()
        Finally
            htmAddr = site
            If page IsNot Nothing Then listener.Close()
        End Try
    End Sub

    Function links() As List(Of LinkLabel)
        links = New List(Of LinkLabel)
        ' The bar's controls belong to the loop thread, so they are read there through run.
        run(Sub()
                For Each c As Control In BottomBar.Controls
                    If TypeOf c Is LinkLabel Then links.Add(c)
                Next
            End Sub)
    End Function

    <Fact>
    Sub linksOfThePageGoToTheBar()
        Dim before As List(Of LinkLabel) = links()
        getPopFrom("<html><body><p class=""n"">news</p><a href=""http://127.0.0.1/one.htm"">One</a> <a href='http://127.0.0.1/two.htm'>Two</a></body></html>")
        Assert.Equal({"http://127.0.0.1/one.htm", "http://127.0.0.1/two.htm"}, webAddrs)
        ' Links added by earlier calls stay on the bar, so only the new ones are compared; sorting
        ' by Left puts them in reading order, since setLinks places them from the right end
        ' backwards.
        Dim added As List(Of LinkLabel) = links().FindAll(Function(l) Not before.Contains(l))
        added.Sort(Function(a, b) a.Left - b.Left)
        Assert.Equal({"One", "Two"}, added.ConvertAll(Function(l) l.Text))
    End Sub

    <Fact>
    Sub pageWithoutLinksOrNoAnswerLeavesTheBar()
        Dim addrs() As String = webAddrs
        Dim before As List(Of LinkLabel) = links()
        getPopFrom("<html><body><p>no links here</p></body></html>")
        getPopFrom(Nothing)
        ' Assert.Same checks that webAddrs is still the same array object, so neither a page
        ' without links nor a missing answer assigned it.
        Assert.Same(addrs, webAddrs)
        Assert.Equal(before, links())
    End Sub
End Class
