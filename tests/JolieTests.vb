''' <summary>
''' clsJolie and clsExport against the HttpJolie stand-in, run in-process on a loopback port.
''' </summary>
Public Class JolieTests
	Implements IDisposable

	Private ReadOnly m_Listener As Net.HttpListener
	Private ReadOnly m_Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

	Public Sub New()
		clsSettings.IpAddress = "127.0.0.1"
		clsSettings.PortNum = UpdateTests.FreePort().ToString()
		m_Listener = HttpJolie.Program.Start(clsSettings.IpAddress, clsSettings.PortNum)
		IO.Directory.CreateDirectory(m_Folder)
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		m_Listener.Close()
		IO.Directory.Delete(m_Folder, True)
	End Sub

	Private Function Titles(FileName As String) As String()
		Return XDocument.Load(IO.Path.Combine(m_Folder, FileName)).Root.Elements("Item").Select(Function(i) i.Attribute("Title").Value).ToArray()
	End Function

	<Fact>
	Public Sub PingGivesServerVersionOrZero()
		Assert.Equal(New Version(1, 0), clsJolie.Ping())
		m_Listener.Close()
		Assert.Equal(New Version(0, 0), clsJolie.Ping())
	End Sub

	<Fact>
	Public Sub ExportWritesTheChosenList()
		Dim n As Integer = g_TempList.Count
		clsExport.RunExport("Owned", "list.xml", m_Folder)
		Assert.Equal({"Dune", "Emma", "Walden"}, Titles("list.xml"))
		' The temp file is listed, so closing the window deletes it.
		Assert.Equal(n + 1, g_TempList.Count)
		Assert.Equal(IO.File.ReadAllText(g_TempList.Last()), IO.File.ReadAllText(IO.Path.Combine(m_Folder, "list.xml")))

		' A second export to the same name overwrites the file.
		clsExport.RunExport("Flagged", "list.xml", m_Folder)
		Assert.Equal({"Emma", "Ivanhoe"}, Titles("list.xml"))
	End Sub

	<Fact>
	Public Sub UnknownListThrowsAndWritesNothing()
		Assert.ThrowsAny(Of Net.WebException)(Sub() clsExport.RunExport("Wishlist", "list.xml", m_Folder))
		Assert.False(IO.File.Exists(IO.Path.Combine(m_Folder, "list.xml")))
	End Sub

End Class
