''' <summary>
''' Exports one list from HTTPJolie. Errors go up to the caller.
''' </summary>
Public Class clsExport

	''' <summary>
	''' Fetches the list Filter into a temp file, which is deleted when the program closes, and
	''' copies it to ExportPath\ExportFile, overwriting.
	''' </summary>
	Public Shared Sub RunExport(Filter As String, ExportFile As String, ExportPath As String)
		Dim strTempFile As String = IO.Path.GetTempFileName()
		g_TempList.Add(strTempFile)
		clsJolie.GetList(Filter, strTempFile)
		IO.File.Copy(strTempFile, IO.Path.Combine(ExportPath, ExportFile), True)
	End Sub

End Class
