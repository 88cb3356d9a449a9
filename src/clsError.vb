''' <summary>
''' Opens the error window for a caught exception.
''' </summary>
Public Class clsError

	Public Shared Sub ShowError(ex As Exception)
		Dim w As New winError(ex)
		w.ShowDialog()
	End Sub

End Class
