' Shows an exception together with program, version, time and OS details, and can hand these to
' the mail client as a mailto link. The constructor stores the exception, and the Loaded handler
' formats it later.
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls

Public Class winError

	Private m_Ex As Exception
	Sub New(ex As Exception)
		InitializeComponent()
		m_Ex = ex
	End Sub

	Private Sub btnOK_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnOK.Click
		Me.Close()
	End Sub

	Private Sub winError_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

		With My.Application.Info
			txtProgram.Text = .ProductName
			txtVersion.Text = $"{ .Version.Major}.{ .Version.Minor}.{ .Version.Build}"
		End With

		txtTime.Text = Now.ToShortDateString & " " & Now.ToLongTimeString
		txtOS.Text = My.Computer.Info.OSFullName
		txtError.Text = FilterErrorText(m_Ex.ToString)

	End Sub

	Private Function FilterErrorText(ErrorText As String) As String

		' Splitting on CR alone leaves each later line starting with its LF. Lines are appended
		' with no separator, so those LFs still keep them apart. Only the first line, which holds
		' the message, and frames with a .vb file location are kept.
		Dim lines As String() = ErrorText.Split(vbCr)
		Dim sb As New StringBuilder
		sb.Append(lines(0))

		For Each xline As String In lines
			If xline.Contains(".vb:") Then
				sb.Append(xline)
			End If
		Next
		Return sb.ToString

	End Function

	Private Sub btnEmail_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnEmail.Click

		Try

			Dim to_email As String = "developer@mail.example"
			Dim subject As String = Uri.EscapeDataString($"Error in {txtProgram.Text}")
			' Subject and body are URL-escaped, which writes the body's line breaks as %0D%0A. The
			' error text's lines are kept with LF alone, so each becomes CRLF first.
			Dim body As String = Uri.EscapeDataString($"{txtProgram.Text} ver. {txtVersion.Text}{vbCrLf}Time: {txtTime.Text}{vbCrLf}OS: {txtOS.Text}{vbCrLf}{vbCrLf}{txtError.Text.Replace(vbLf, vbCrLf)}")

			System.Diagnostics.Process.Start($"mailto:{to_email}?subject={subject}&body={body}")

		Catch ex As Exception
			MessageBox.Show("Unable to create email")
		Finally
			' Finally closes the window whether or not the mail link opened.
			Close()
		End Try

	End Sub
End Class
