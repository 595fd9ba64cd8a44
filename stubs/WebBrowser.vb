' Stand-in for the WebBrowser control's page engine, which Mono lacks (its WebBrowser never loads a
' page: ReadyState stays Uninitialized). Navigate fetches the page over HTTP(S) in the background,
' following redirects; ReadyState is Loading until the page, or the error page of a failed fetch, is
' in, then Complete. Document.Links holds the page's <a href> elements, and GetAttribute("href")
' gives the absolute address, resolved against the page's final address as the control does.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace WebEngine
    Public Class WebBrowser
        Inherits Control

        Public Property Url As Uri
        Public Property ReadyState As WebBrowserReadyState = WebBrowserReadyState.Uninitialized
        Public Property Document As HtmlDocument

        Public Sub Navigate(address As String)
            ReadyState = WebBrowserReadyState.Loading
            Threading.Tasks.Task.Run(Sub() Load(address))
        End Sub

        Private Sub Load(address As String)
            Dim page As New HtmlDocument
            Try
                Dim request = CType(WebRequest.Create(address), HttpWebRequest)
                request.Timeout = 30000
                Using response = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
                    Url = response.ResponseUri
                    For Each m As Match In Regex.Matches(reader.ReadToEnd(), "<a\s[^>]*href\s*=\s*[""']?([^""' >]+)", RegexOptions.IgnoreCase)
                        page.Links.Add(New HtmlElement(New Uri(Url, WebUtility.HtmlDecode(m.Groups(1).Value)).AbsoluteUri))
                    Next
                End Using
            Catch ex As Exception
                ' The error page holds no links.
            End Try
            Document = page
            ReadyState = WebBrowserReadyState.Complete
        End Sub
    End Class

    Public Class HtmlDocument
        Public ReadOnly Property Links As New List(Of HtmlElement)
    End Class

    Public Class HtmlElement
        Private ReadOnly href As String

        Public Sub New(href As String)
            Me.href = href
        End Sub

        Public Function GetAttribute(name As String) As String
            Return If(name.ToLowerInvariant() = "href", href, "")
        End Function
    End Class
End Namespace
