''' <summary>
''' Stand-in for the GsyDialogs library, which no package registry serves: only the members that
''' QuickExport calls, handing the work on to the Windows Forms folder browser.
''' </summary>
Public Class FolderDialog

	Public Property InitialFolder As String
	Public Property Description As String
	Public Property SelectedFolder As String

	''' <summary>
	''' Opens at InitialFolder; True, with SelectedFolder set, when the user picks a folder.
	''' </summary>
	Public Function ShowDialog() As Boolean
		Using dlg As New Windows.Forms.FolderBrowserDialog With {.Description = Description, .SelectedPath = InitialFolder}
			If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
				SelectedFolder = dlg.SelectedPath
				Return True
			End If
		End Using
		Return False
	End Function

End Class
