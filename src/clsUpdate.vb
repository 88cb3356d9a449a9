' Asks a remote text file which version of each program is current and reports a newer one if
' there is one. Each CheckUpdate overload turns its input into a name and a Major.Minor.Build
' string and hands them to the first overload. That overload downloads the list into the shared
' dict through BuildDictionary, then NewExists compares the numbers part by part. An empty string
' means no update, and it is also the result of every failure.
Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Reflection

Public Class clsUpdate

	Private Const VersionFile As String = "http://updates.example/Versions.txt"
	''' <summary>
	''' Rebuilt on each check. It maps a program name to version text, with one entry for each
	''' two-field line.
	''' </summary>
	Private Shared dict As Dictionary(Of String, String)

	Public Shared Function CheckUpdate(ProgName As String, CurrentVersion As String) As String

		Try

			'Check for network connectivity. We don't want a delay during startup if network is not available.
			If Not NetworkInterface.GetIsNetworkAvailable Then
				Return String.Empty
			End If

			If Not BuildDictionary() Then
				Return String.Empty
			End If

			If Not dict.ContainsKey(ProgName) Then
				Return String.Empty
			End If

			' An exact text match ends early. Any other difference goes to the numeric compare,
			' since "1.10.0" against "1.9.0" cannot be settled as text.
			If dict(ProgName) = CurrentVersion Then
				Return String.Empty
			End If

			'Check if the version on network is newer than local.
			If Not NewExists(ProgName, CurrentVersion) Then
				Return String.Empty
			End If

			Return dict(ProgName)

		Catch ex As Exception
			clsError.ShowError(ex)
			Return String.Empty
		End Try

	End Function

	Public Shared Function CheckUpdate(assembly As Assembly) As String

		Dim splits As String() = assembly.FullName.Split(","c)
		Dim prog As String = splits(0)
		Dim verField As String() = splits(1).Split("="c)
		Dim verSplit As String() = verField(1).Split("."c)
		Dim ver As String = String.Join(".", verSplit(0), verSplit(1), verSplit(2))

		Return CheckUpdate(prog, ver)

	End Function

	Public Shared Function CheckUpdate() As String

		With My.Application.Info.Version
			Dim ver As String = $"{ .Major}.{ .Minor}.{ .Build}"
			Return CheckUpdate(My.Application.Info.ProductName, ver)
		End With

	End Function

	Private Shared Function BuildDictionary() As Boolean

		Dim ret As Boolean = False

		Try

			dict = New Dictionary(Of String, String)

			Dim wc As New WebClient()
			Dim stream As Stream

			Try
				wc.Headers.Add("User-Agent: Other")
				stream = wc.OpenRead(VersionFile)
			Catch ex As Exception
				' A download failure is silent: no error window, just no update.
				Return False
			End Try

			' Closing the reader frees the connection; an open one makes a later check wait.
			Using sr As New StreamReader(stream)

				While sr.Peek >= 0
					' Split() with no arguments splits on whitespace, so "Prog 1.2.3" gives two
					' fields and other lines are skipped. A repeated name makes Add throw. The
					' outer Catch then shows the error and returns the ret reached so far.
					Dim splitted As String() = sr.ReadLine.Split()
					If splitted.Count = 2 Then
						dict.Add(splitted(0), splitted(1))
						ret = True
					End If
				End While
			End Using

		Catch ex As Exception
			clsError.ShowError(ex)
		End Try

		Return ret

	End Function

	Private Shared Function NewExists(ProgName As String, CurrentVersion As String) As Boolean

		Try

			'See if version number on network is higher than local.
			Dim currVerSplit As String() = CurrentVersion.Split(".")
			Dim netVerSplit As String() = dict(ProgName).Split(".")

			'Major version check
			If CInt(currVerSplit(0)) > CInt(netVerSplit(0)) Then
				Return False
			ElseIf CInt(currVerSplit(0)) < CInt(netVerSplit(0)) Then
				Return True
			End If

			'Minor version check
			If CInt(currVerSplit(1)) > CInt(netVerSplit(1)) Then
				Return False
			ElseIf CInt(currVerSplit(1)) < CInt(netVerSplit(1)) Then
				Return True
			End If

			'Build version check
			If CInt(currVerSplit(2)) > CInt(netVerSplit(2)) Then
				Return False
			ElseIf CInt(currVerSplit(2)) < CInt(netVerSplit(2)) Then
				Return True
			End If

		Catch ex As Exception
			clsError.ShowError(ex)
		End Try

		Return False

	End Function

End Class
