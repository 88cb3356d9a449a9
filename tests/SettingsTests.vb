''' <summary>
''' Checks that clsSettings.Save and then Load bring back the values set here, by saving known
''' values, blanking them in memory and loading them again.
''' </summary>
Public Class SettingsTests

	<Fact>
	Public Sub SavedValuesComeBackOnLoad()
		' Start from no stored values, so nothing from an earlier run can pass for a saved one.
		Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Example Developer\QuickExport", False)
		clsSettings.Load()
		clsSettings.All = "all-items"
		clsSettings.Owned = "owned-items"
		clsSettings.Flagged = "flagged-items"
		clsSettings.Filtered = "filtered-items"
		clsSettings.ExportPath = "/tmp/export"
		clsSettings.PortNum = "41500"
		clsSettings.UseLocalIP = False
		clsSettings.IpAddress = "127.0.0.9"
		clsSettings.Save()

		' Every blank differs from its saved value and UseLocalIP is flipped, so the asserts pass
		' only if Load reads the values back.
		clsSettings.All = ""
		clsSettings.Owned = ""
		clsSettings.Flagged = ""
		clsSettings.Filtered = ""
		clsSettings.ExportPath = ""
		clsSettings.PortNum = ""
		clsSettings.UseLocalIP = True
		clsSettings.IpAddress = ""
		clsSettings.Load()

		' The values are compared as one array, so a failure shows every field side by side.
		Assert.Equal({"all-items", "owned-items", "flagged-items", "filtered-items", "/tmp/export", "41500", "127.0.0.9"},
					 {clsSettings.All, clsSettings.Owned, clsSettings.Flagged, clsSettings.Filtered, clsSettings.ExportPath, clsSettings.PortNum, clsSettings.IpAddress})
		Assert.False(clsSettings.UseLocalIP)
	End Sub

End Class
