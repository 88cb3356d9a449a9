''' <summary>
''' Talks to HTTPJolie at the address and port in clsSettings.
''' </summary>
Public Class clsJolie

	Private Shared Function BaseUrl() As String
		Return $"http://{clsSettings.IpAddress}:{clsSettings.PortNum}/"
	End Function

	''' <summary>
	''' HTTPJolie's version, or 0.0 when it can't be reached or answers something else. Shows no
	''' error window: an absent server is the ordinary case.
	''' </summary>
	Public Shared Function Ping() As Version
		Try
			Using wc As New Net.WebClient()
				Return New Version(wc.DownloadString(BaseUrl() & "version").Trim())
			End Using
		Catch ex As Exception
			Return New Version(0, 0)
		End Try
	End Function

	''' <summary>
	''' Fetches the list ListName as XML into FileName.
	''' </summary>
	Public Shared Sub GetList(ListName As String, FileName As String)
		Using wc As New Net.WebClient()
			wc.DownloadFile(BaseUrl() & "export?list=" & Uri.EscapeDataString(ListName), FileName)
		End Using
	End Sub

End Class
