' Keeps the program's settings in shared fields, read from and written back to one per-user
' registry key. Load must run before Save, because Load opens the key that Save writes through.
' String settings fall back to their own names when absent, and the address can be worked out from
' the network route instead of being stored.
Imports Microsoft.Win32

Public Class clsSettings

	Private Const cIpAddress As String = "IpAddress"
	Private Const cPortNum As String = "PortNum"
	Private Const cUseHttpJolie As String = "UseHttpJolie"
	Private Const cUseLocalIp As String = "UseLocalIP"
	Private Const cUseAll As String = "All"
	Private Const cOwned As String = "Owned"
	Private Const cFlagged As String = "Flagged"
	Private Const cFiltered As String = "Filtered"
	Private Const cExportPath As String = "ExportPath"
	''' <summary>
	''' Set only by Load. Save writes through it, so a Save with no earlier Load fails and the error
	''' is shown through clsError.
	''' </summary>
	Private Shared m_RegKey As RegistryKey
	Public Shared IpAddress As String
	Public Shared PortNum As String
	Public Shared UseHttpJolie As Boolean
	Public Shared UseLocalIP As Boolean
	Public Shared All As String
	Public Shared Owned As String
	Public Shared Flagged As String
	Public Shared Filtered As String
	Public Shared ExportPath As String
	Public Shared Sub Load()

		Try
			' CreateSubKey opens the key if it exists or creates it, and in both cases returns it
			' writable, which Save depends on.
			m_RegKey = Registry.CurrentUser.CreateSubKey("Software\Example Developer\QuickExport")

			With m_RegKey
				' Booleans are stored as the text from Boolean.ToString, so CBool reads "True" or
				' "False" back. A missing value defaults to True.
				UseHttpJolie = CBool(.GetValue(cUseHttpJolie, "True"))
				UseLocalIP = CBool(.GetValue(cUseLocalIp, "True"))
				All = CStr(.GetValue(cUseAll, cUseAll))
				Owned = CStr(.GetValue(cOwned, cOwned))
				Flagged = CStr(.GetValue(cFlagged, cFlagged))
				Filtered = CStr(.GetValue(cFiltered, cFiltered))
				ExportPath = CStr(.GetValue(cExportPath, String.Empty))
				' With UseLocalIP set, any stored address is ignored and the address is found
				' again on every load. Without it, the address is looked up only when none is stored.
				If UseLocalIP Then
					IpAddress = GetIpAddress()
				Else
					IpAddress = If(CStr(.GetValue(cIpAddress)), GetIpAddress())
				End If
				' Kept as a string. When the value is missing, the numeric default is converted,
				' giving "41415".
				PortNum = CStr(.GetValue(cPortNum, 41415))
			End With

		Catch ex As Exception
			clsError.ShowError(ex)
		End Try

	End Sub

	Public Shared Sub Save()

		Try
			With m_RegKey
				.SetValue(cIpAddress, IpAddress, RegistryValueKind.String)
				.SetValue(cPortNum, PortNum, RegistryValueKind.String)
				.SetValue(cUseHttpJolie, UseHttpJolie.ToString, RegistryValueKind.String)
				.SetValue(cUseLocalIp, UseLocalIP.ToString, RegistryValueKind.String)
				.SetValue(cUseAll, All)
				.SetValue(cOwned, Owned)
				.SetValue(cFlagged, Flagged)
				.SetValue(cFiltered, Filtered)
				.SetValue(cExportPath, ExportPath)
			End With

		Catch ex As Exception
			clsError.ShowError(ex)
		End Try

	End Sub

	Public Shared Function GetIpAddress() As String
		Using Socket = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Dgram, Net.Sockets.ProtocolType.IP)
			' Connecting a UDP socket sends nothing. It only makes the system choose the local
			' IPv4 address on the route to that host, which LocalEndPoint then reports. With no
			' route, Connect throws and Load's Catch shows the error.
			Socket.Connect("8.8.8.8", 65530)
			Return CType(Socket.LocalEndPoint, Net.IPEndPoint).Address.ToString
		End Using
	End Function

End Class
