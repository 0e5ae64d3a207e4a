''' <summary>A console host for PI. Commands: weigh ITEM PRICE | settings | about</summary>
Module Program
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach both handlers, so this host answers the
    ''' plug-in's settings requests and its settings dialog.
    ''' </summary>
    Private WithEvents oPI As New J2_GetWeight_OPOS_PI.PI

    Sub Main(args As String())
        Try
            ' With no arguments args(0) throws, and the Catch prints the message; an unknown
            ' command matches no Case but still reaches SaveSettings.
            Select Case args(0)
                Case "weigh"
                    ' A price that CDec cannot convert throws before GetWeight runs; a result of
                    ' Nothing is shown as a cancelled weighing.
                    Dim weight = oPI.GetWeight(args(1), CDec(args(2)), New TELLERIO_DAL.Transaction2, New ConsoleDisplay)
                    Console.WriteLine(If(weight.HasValue, weight.ToString(), "Weighing cancelled"))
                Case "settings"
                    oPI.EditSettings()
                Case "about"
                    Console.WriteLine(CType(oPI, IBSPI.IIBSPI).Name)
                    For Each value In {oPI.AboutAuthor, oPI.AboutCopyright, oPI.AboutDescription, oPI.AboutFullName, oPI.AboutDate, oPI.AboutVersion, oPI.DLLFile, oPI.UID}
                        Console.WriteLine(value)
                    Next
                    Console.WriteLine("SortOrder " & oPI.SortOrder & ", Enabled " & oPI.Enabled)
            End Select
            ' This runs after every command that did not throw, so the settings go back to the
            ' host through a SET request.
            oPI.SaveSettings()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Private Sub oPI_SettingsAction(sender As Object, e As J2BasePI.PluginSettingsEventArgs) Handles oPI.SettingsAction
        ' Each setting is kept in its own file in the working directory, for example "General" in
        ' General.xml.
        Dim file As String = e.SettingName & ".xml"
        If e.SettingAction = J2BasePI.PluginSettingsEventArgs.enumSettingAction.GET Then
            ' A missing file leaves SettingValue untouched.
            If IO.File.Exists(file) Then e.SettingValue = IO.File.ReadAllText(file)
        Else
            IO.File.WriteAllText(file, e.SettingValue)
        End If
    End Sub

    ''' <summary>
    ''' Cancel is only ever cleared here, on OK, and never set, so closing the dialog any other way
    ''' keeps the value the plug-in raised.
    ''' </summary>
    Private Sub oPI_PropertyGridSettings(sender As Object, e As ComponentModel.CancelEventArgs) Handles oPI.PropertyGridSettings
        Dim dialog As New Form With {.Text = "Settings"}
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
        ' The grid edits sender directly, which the tests show to be the settings object.
        dialog.Controls.AddRange({New PropertyGrid With {.SelectedObject = sender, .Dock = DockStyle.Fill}, btnOK, btnCancel})
        dialog.AcceptButton = btnOK
        dialog.CancelButton = btnCancel
        If dialog.ShowDialog() = DialogResult.OK Then e.Cancel = False
    End Sub

    Private Class ConsoleDisplay
        Implements IBSPI.iCustomerDisplay

        Public Sub DisplayText(Line1 As String, Line2 As String) Implements IBSPI.iCustomerDisplay.DisplayText
            Console.WriteLine(Line1 & " " & Line2)
        End Sub
    End Class
End Module
