''' <summary>
''' Module holding one shared list of strings, empty at start.
''' </summary>
Friend Module modCommon

	Public g_TempList As New List(Of String)

End Module
