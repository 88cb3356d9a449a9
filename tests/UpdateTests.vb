' clsSettings and the web proxy are shared by the whole process, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The update check, with Versions.txt served by a loopback listener that stands as the web proxy,
''' so clsUpdate's own URL stays as it is.
''' </summary>
Public Class UpdateTests
	Implements IDisposable

	Private ReadOnly m_Listener As New Net.HttpListener
	Private ReadOnly m_Proxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy

	Public Sub New()
		Dim port As Integer = FreePort()
		' Any host name: the proxied request still names updates.example.
		m_Listener.Prefixes.Add($"http://*:{port}/")
		m_Listener.Start()
		Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
		t.Start()
		Net.WebRequest.DefaultWebProxy = New Net.WebProxy($"http://127.0.0.1:{port}/")
	End Sub

	Private Sub Serve()
		Try
			While True
				Dim ctx As Net.HttpListenerContext = m_Listener.GetContext()
				Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(If(ctx.Request.Url.AbsolutePath = "/Versions.txt", "Other 2.0.0" & vbCrLf & "QuickExport 1.10.0" & vbCrLf, ""))
				ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
				ctx.Response.Close()
			End While
		Catch ex As Exception
			' The listener was stopped.
		End Try
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Net.WebRequest.DefaultWebProxy = m_Proxy
		m_Listener.Close()
	End Sub

	''' <summary>
	''' A port on loopback that nothing listens on.
	''' </summary>
	Public Shared Function FreePort() As Integer
		Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
		l.Start()
		FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
		l.Stop()
	End Function

	<Fact>
	Public Sub NewerListedVersionIsReturned()
		Assert.Equal("1.10.0", clsUpdate.CheckUpdate("QuickExport", "1.9.5"))
		' The program's own assembly is version 1.0.0.
		Assert.Equal("1.10.0", clsUpdate.CheckUpdate(GetType(clsUpdate).Assembly))
	End Sub

	<Fact>
	Public Sub EqualOlderOrUnlistedGiveEmpty()
		Assert.Equal("", clsUpdate.CheckUpdate("QuickExport", "1.10.0"))
		Assert.Equal("", clsUpdate.CheckUpdate("QuickExport", "2.0.0"))
		Assert.Equal("", clsUpdate.CheckUpdate("Unlisted", "1.0.0"))
	End Sub

End Class
