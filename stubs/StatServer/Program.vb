' Stand-in for the statistics web server that the form talks to. It serves the pages the form
' requests (see shared/server.md) with HttpListener, keeps what it is sent in memory while it
' runs, and computes every answer from that. Arguments: the address to listen at (default
' http://localhost:8080/) and the version that "version" answers (default this program's own).
Module Program

    Private Version As String
    ' Day totals by key and date; each holds down, up and hub.
    Private ReadOnly Days As New Dictionary(Of String, SortedDictionary(Of String, Long()))
    Private ReadOnly Limits As New Dictionary(Of String, String())
    Private ReadOnly Alerts As New Dictionary(Of String, Integer)
    Private ReadOnly Errors As New Dictionary(Of String, List(Of String))
    Private ReadOnly Online As New Dictionary(Of String, Boolean)
    Private ReadOnly LimitNames As String() = {"aisEnable", "aisDisable", "aisFrequency", "aisClock", "aslogEnable"}

    Sub Main(ByVal args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://localhost:8080/")
        Version = If(args.Length > 1, args(1), Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Statistics server at " & prefix)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim status As Integer = 200
            Dim body As String = Answer(context.Request.Url.AbsolutePath.Trim("/"c), context.Request.QueryString, status)
            Dim data As Byte() = Text.Encoding.UTF8.GetBytes(body)
            context.Response.StatusCode = status
            context.Response.ContentType = If(body.StartsWith("<"), "text/html", "text/plain")
            context.Response.OutputStream.Write(data, 0, data.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Answer(ByVal page As String, ByVal q As Specialized.NameValueCollection, ByRef status As Integer) As String
        Dim key As String = q("key")
        Select Case page
            Case "version"
                Return Version
            Case "download", "donate", "bug"
                Return "<html><body><h1>" & page & "</h1></body></html>"
            Case "online", "offline"
                Online(key) = (page = "online")
                Return ""
            Case "exists"
                Return If(DaysOf(key).ContainsKey(q("date")), "1", "")
            Case "save", "update"
                Dim totals(2) As Long
                Dim names As String() = {"down", "up", "hub"}
                For i As Integer = 0 To 2
                    If Not Long.TryParse(q(names(i)), totals(i)) Then Return "error: " & names(i) & " is not a number"
                Next
                DaysOf(key)(q("date")) = totals
                Return ""
            Case "load"
                Dim totals As Long() = Nothing
                If Not DaysOf(key).TryGetValue(q("date"), totals) Then Return ""
                Return "down=" & totals(0) & vbLf & "up=" & totals(1) & vbLf & "hub=" & totals(2)
            Case "limits"
                If Not Limits.ContainsKey(key) Then Return ""
                Dim lines As New List(Of String)
                For i As Integer = 0 To 4
                    lines.Add(LimitNames(i) & "=" & Limits(key)(i))
                Next
                Return String.Join(vbLf, lines)
            Case "newlimits", "setlimits"
                Dim values As String() = {"0", "0", "0", "0", "0"}
                For i As Integer = 0 To 4
                    If page = "setlimits" AndAlso q(LimitNames(i)) IsNot Nothing Then values(i) = q(LimitNames(i))
                Next
                Limits(key) = values
                Return ""
            Case "alert"
                Alerts(key) = If(Alerts.ContainsKey(key), Alerts(key), 0) + 1
                Return ""
            Case "error"
                If Not Errors.ContainsKey(key) Then Errors(key) = New List(Of String)
                Errors(key).Add(q("in"))
                Return ""
            Case "stats"
                Return Stats(key)
        End Select
        status = 404
        Return "not found"
    End Function

    Private Function DaysOf(ByVal key As String) As SortedDictionary(Of String, Long())
        If key Is Nothing Then key = ""
        If Not Days.ContainsKey(key) Then Days(key) = New SortedDictionary(Of String, Long())
        Return Days(key)
    End Function

    Private Function Stats(ByVal key As String) As String
        Dim html As New Text.StringBuilder("<html><body><h1>Statistics of " & WebUtility.HtmlEncode(key) & "</h1>")
        html.Append("<p>" & If(Online.ContainsKey(key) AndAlso Online(key), "online", "offline") & "</p><table>")
        html.Append("<tr><th>date</th><th>down</th><th>up</th><th>hub</th></tr>")
        For Each day As KeyValuePair(Of String, Long()) In DaysOf(key)
            html.Append("<tr><td>" & WebUtility.HtmlEncode(day.Key) & "</td><td>" & day.Value(0) & "</td><td>" & day.Value(1) & "</td><td>" & day.Value(2) & "</td></tr>")
        Next
        html.Append("</table><p>limits: ")
        If Limits.ContainsKey(key) Then
            For i As Integer = 0 To 4
                html.Append(LimitNames(i) & "=" & WebUtility.HtmlEncode(Limits(key)(i)) & " ")
            Next
        End If
        html.Append("</p><p>alerts: " & If(Alerts.ContainsKey(key), Alerts(key), 0) & "</p><p>errors: ")
        If Errors.ContainsKey(key) Then html.Append(WebUtility.HtmlEncode(String.Join(", ", Errors(key))))
        Return html.Append("</p></body></html>").ToString()
    End Function

End Module
