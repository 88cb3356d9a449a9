Imports System.IO
Imports System.Windows
Imports System.Windows.Navigation

Public Class winAbout

	Private Sub btnOK_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnOK.Click
		Me.Close()
	End Sub

	Private Sub hlink_RequestNavigate(sender As Object, e As System.Windows.Navigation.RequestNavigateEventArgs) Handles hlink.RequestNavigate
		Try
			Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
			e.Handled = True
		Catch ex As Exception
			clsError.ShowError(ex)
		End Try
	End Sub

	Private Sub winAbout_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

		Try

			' The date shown is the executable file's last write time on disk.
			Dim ExeDate As Date = New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LastWriteTime
			txtProgram.Text = My.Application.Info.ProductName

			With My.Application.Info.Version
				txtVersion.Text = $"Version { .Major}.{ .Minor}.{ .Build} {ExeDate.ToShortDateString}"
			End With

			txtCopyright.Text = My.Application.Info.Copyright

			' This makes a network request while the window loads. An empty result also stands for
			' any failure, so the current-version panel appears in that case too.
			Dim newVersion As String = clsUpdate.CheckUpdate

			If newVersion = String.Empty Then
				brdCurrent.Visibility = Visibility.Visible
			Else
				brdNewVersion.Visibility = Visibility.Visible
				txtNewVer.Text = $"Version {newVersion} is available."
			End If

		Catch ex As Exception
			clsError.ShowError(ex)
		End Try

	End Sub
End Class
