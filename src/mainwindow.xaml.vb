' Main window of an export tool: on load it fills the text boxes from clsSettings and shows
' whether HTTPJolie answers, and on close it saves settings and removes the files listed in
' g_TempList. Export is enabled only after both an export folder and one of the four radio buttons
' have been chosen, which CheckExportButton decides from two shared flags. Clicking Export maps
' the checked radio button to a filter name and its file name, stores that file name back into
' settings, and hands both with the folder to clsExport.RunExport. Exceptions in handlers are
' passed to clsError.ShowError.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports GsyDialogs

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Partial Public Class MainWindow


    ''' <summary>
    ''' Declared without a type, so it is Object and starts as Nothing, which the AndAlso test in
    ''' CheckExportButton treats as False; set True on the first radio button click and never reset.
    ''' </summary>
    Dim m_ButtonSelected
    ''' <summary>
    ''' Set True by a folder pick or on load when a saved export path is not blank.
    ''' </summary>
    Dim m_PathSelected

    Private Sub btnExport_Click(sender As Object, e As RoutedEventArgs) Handles btnExport.Click
        Try
            Dim strFilter As String = String.Empty
            Dim strExportFile As String = String.Empty

            ' The folder is checked again here because txtPath may hold a path restored from
            ' settings that no longer exists.
            If System.IO.Directory.Exists(txtPath.Text) Then
                ' All
                If rbAll.IsChecked Then
                    strFilter = "All"
                    strExportFile = txtAll.Text
                    clsSettings.All = strExportFile
                    'Owned
                ElseIf rbOwned.IsChecked Then
                    strFilter = "Owned"
                    strExportFile = txtOwned.Text
                    clsSettings.Owned = strExportFile
                    ' Flagged
                ElseIf rbFlagged.IsChecked Then
                    strFilter = "Flagged"
                    strExportFile = txtFlagged.Text
                    clsSettings.Flagged = strExportFile
                    ' Filtered
                ElseIf rbFiltered.IsChecked Then
                    strFilter = "Filtered"
                    strExportFile = txtFiltered.Text
                    clsSettings.Filtered = strExportFile
                End If

                ' Add filetype if it does not exist
                If strExportFile.Contains(".") = False Then
                    strExportFile &= ".xml"
                End If

                clsExport.RunExport(strFilter, strExportFile, txtPath.Text)
            Else
                MessageBox.Show($"Path {txtPath.Text} does not exist!", "QuickExport", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnPath_Click(sender As Object, e As RoutedEventArgs) Handles btnPath.Click
        Try

            Dim fld As New FolderDialog
            ' An empty or blank saved path leaves the dialog's own starting folder in place.
            If clsSettings.ExportPath.Trim() <> String.Empty Then
                fld.InitialFolder = clsSettings.ExportPath
            End If
            fld.Description = "Select export path"
            If fld.ShowDialog() Then
                txtPath.Text = fld.SelectedFolder
                clsSettings.ExportPath = fld.SelectedFolder
                m_PathSelected = True
                CheckExportButton()
            End If

            fld = Nothing


        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub CheckExportButton()
        Try

            ' Both flags are needed, so a path restored on load still leaves Export disabled until
            ' a radio button is clicked.
            If m_ButtonSelected AndAlso m_PathSelected Then
                btnExport.IsEnabled = True
            Else
                btnExport.IsEnabled = False
            End If

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        clsSettings.Save()
        ' Settings are saved before temp files are removed, so a failure while deleting cannot
        ' lose the settings.
        DeleteTempFiles()
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            clsSettings.Load()

            ' Check Httpjolie status
            checkJolie()

            txtAll.Text = clsSettings.All
            txtOwned.Text = clsSettings.Owned
            txtFlagged.Text = clsSettings.Flagged
            txtFiltered.Text = clsSettings.Filtered
            txtPath.Text = clsSettings.ExportPath

            If clsSettings.ExportPath.Trim <> String.Empty Then
                m_PathSelected = True
            End If

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Function checkJolie() As Boolean

        ' Check if it is still running
        If clsSettings.UseHttpJolie AndAlso clsJolie.Ping() = New Version(0, 0) Then
            clsSettings.UseHttpJolie = False
        End If

        If clsSettings.UseHttpJolie Then
            txtJolie.Text = "HTTPJolie available"
            txtJolie.Foreground = Brushes.Green
        Else
            txtJolie.Text = "HTTPJolie not available"
            txtJolie.Foreground = Brushes.Red
        End If

        Return clsSettings.UseHttpJolie

    End Function

    Private Sub mnuAbout_Click(sender As Object, e As RoutedEventArgs) Handles mnuAbout.Click
        Try

            Dim w As New winAbout()
            w.ShowDialog()

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As RoutedEventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuHelp_Click(sender As Object, e As RoutedEventArgs) Handles mnuHelp.Click
        Try

            ' The help file is looked for next to the program; if it is absent the click does
            ' nothing.
            Dim strHelpfile As String = My.Application.Info.DirectoryPath & "\QuickExport.chm"

            If System.IO.File.Exists(strHelpfile) Then
                System.Diagnostics.Process.Start(strHelpfile)
            End If

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub mnuSetting_Click(sender As Object, e As RoutedEventArgs) Handles mnuSetting.Click
        Try

            Dim w As New winJolieSettings()
            ' The status line is refreshed only when the settings dialog returns True.
            If w.ShowDialog() Then
                ' Check Httpjolie status
                checkJolie()
            End If

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub mnuTopmost_Click(sender As Object, e As RoutedEventArgs) Handles mnuTopmost.Click
        ' The window's always-on-top state follows the menu item's check mark.
        Me.Topmost = mnuTopmost.IsChecked
    End Sub


    Private Sub radioButton_Click(sender As Object, e As RoutedEventArgs) Handles rbAll.Click, rbFiltered.Click, rbFlagged.Click, rbOwned.Click
        Try

            m_ButtonSelected = True
            CheckExportButton()

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub DeleteTempFiles()
        Try

            ' The Try wraps the whole loop, so one failed delete ends it, leaving later files in
            ' place, and reports the error.
            For Each tempFile As String In g_TempList

                If System.IO.File.Exists(tempFile) Then
                    System.IO.File.Delete(tempFile)
                End If

            Next

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

End Class
