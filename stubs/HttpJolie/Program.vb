''' <summary>
''' Stand-in for HTTPJolie, the collection program's HTTP server, which can't be had here. It
''' answers GET version and GET export?list=NAME from the collection in Collection.xml beside it.
''' Usage: HttpJolie.exe [address] [port], by default 127.0.0.1 41415.
''' </summary>
Public Module Program

	Public Const JolieVersion As String = "1.0"
	Private ReadOnly Flags As String() = {"Owned", "Flagged", "Filtered"}

	Sub Main(args As String())
		Dim address As String = If(args.Length > 0, args(0), "127.0.0.1")
		Dim port As String = If(args.Length > 1, args(1), "41415")
		Start(address, port)
		Console.WriteLine($"HttpJolie stand-in on http://{address}:{port}/ (Ctrl+C stops it)")
		Threading.Thread.Sleep(Threading.Timeout.Infinite)
	End Sub

	''' <summary>
	''' Starts listening and answers requests on a background thread until the listener is stopped.
	''' </summary>
	Public Function Start(Address As String, Port As String) As Net.HttpListener
		Dim listener As New Net.HttpListener
		listener.Prefixes.Add($"http://{Address}:{Port}/")
		listener.Start()
		Dim t As New Threading.Thread(Sub() Serve(listener)) With {.IsBackground = True}
		t.Start()
		Return listener
	End Function

	Private Sub Serve(listener As Net.HttpListener)
		While listener.IsListening
			Dim ctx As Net.HttpListenerContext
			Try
				ctx = listener.GetContext()
			Catch ex As Exception
				' The listener was stopped.
				Return
			End Try
			Dim strAnswer As String = Nothing
			Select Case ctx.Request.Url.AbsolutePath
				Case "/version"
					strAnswer = JolieVersion
				Case "/export"
					strAnswer = ExportList(ctx.Request.QueryString("list"))
			End Select
			If strAnswer Is Nothing Then
				ctx.Response.StatusCode = 404
			Else
				Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(strAnswer)
				ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
			End If
			ctx.Response.Close()
		End While
	End Sub

	''' <summary>
	''' All gives every item, a flag's name the items with that flag set, anything else Nothing.
	''' </summary>
	Private Function ExportList(List As String) As String
		If List <> "All" AndAlso Not Flags.Contains(List) Then
			Return Nothing
		End If
		Dim doc As XDocument = XDocument.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Collection.xml"))
		Dim items = doc.Root.Elements("Item").Where(Function(i) List = "All" OrElse CBool(i.Attribute(List).Value))
		Return New XDocument(New XElement("Collection", New XAttribute("List", List), items)).ToString()
	End Function

End Module
