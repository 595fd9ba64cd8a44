' Stand-in for the program's download site, downloads.example:
' - /dji/ is the update page: one link per installer named in ROOT/dji/versions.txt, which
'   check_update reads for a newer version than the running one ("Name(9.99).msi");
' - /update/NAME.zip is a geoid model: a zip of the grid files under ROOT/geoids/NAME/.
Module Downloads
    Sub Serve(ctx As HttpListenerContext)
        Dim p = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath)
        If p = "/dji" Then
            ctx.Response.Redirect("/dji/") : ctx.Response.Close()
        ElseIf p = "/dji/" Then
            Dim page As New StringBuilder("<html><head><title>Index of /dji/</title></head><body><h1>Index of /dji/</h1><pre>" & vbLf)
            For Each name In DataLines("dji", "versions.txt")
                page.Append("<a href=""" & name & """>" & name & "</a>" & vbLf)
            Next
            Reply(ctx, 200, page.Append("</pre></body></html>" & vbLf).ToString(), "text/html")
        ElseIf p.StartsWith("/update/") AndAlso p.EndsWith(".zip") Then
            Dim dir = Path.Combine(Root, "geoids", Path.GetFileNameWithoutExtension(p))
            If Not Directory.Exists(dir) OrElse Not Directory.EnumerateFiles(dir).Any() Then Reply(ctx, 404, "Not Found") : Return
            Dim files = Directory.GetFiles(dir, "*", SearchOption.AllDirectories).ToDictionary(Function(fl) fl.Substring(dir.Length + 1).Replace("\", "/"), Function(fl) CObj(File.ReadAllBytes(fl)))
            Reply(ctx, 200, Zip(files), "application/zip")
        Else
            Reply(ctx, 404, "Not Found")
        End If
    End Sub
End Module
