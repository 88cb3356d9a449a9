''' <summary>
''' Edits the HTTPJolie settings. OK stores them in clsSettings; Cancel leaves them as they were.
''' </summary>
Public Class winJolieSettings

	Private Sub winJolieSettings_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
		Try
			chkUseJolie.IsChecked = clsSettings.UseHttpJolie
			chkLocalIP.IsChecked = clsSettings.UseLocalIP
			txtIpAddress.Text = clsSettings.IpAddress
			txtPort.Text = clsSettings.PortNum
			ShowIpAddress()
		Catch ex As Exception
			clsError.ShowError(ex)
		End Try
	End Sub

	Private Sub chkLocalIP_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles chkLocalIP.Click
		Try
			ShowIpAddress()
		Catch ex As Exception
			clsError.ShowError(ex)
		End Try
	End Sub

	''' <summary>
	''' While the local IP address is used, the box shows it and can't be edited.
	''' </summary>
	Private Sub ShowIpAddress()
		If chkLocalIP.IsChecked Then
			txtIpAddress.Text = clsSettings.GetIpAddress()
		End If
		txtIpAddress.IsReadOnly = chkLocalIP.IsChecked
	End Sub

	Private Sub btnOK_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnOK.Click
		Try
			clsSettings.UseHttpJolie = chkUseJolie.IsChecked
			clsSettings.UseLocalIP = chkLocalIP.IsChecked
			clsSettings.IpAddress = txtIpAddress.Text
			clsSettings.PortNum = txtPort.Text
			DialogResult = True
		Catch ex As Exception
			clsError.ShowError(ex)
		End Try
	End Sub

End Class
