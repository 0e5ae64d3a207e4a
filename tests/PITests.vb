''' <summary>
''' Tests the weight plug-in with this class acting as its host. The Values dictionary answers
''' SettingsAction GET and SET requests, starting with "General" set to K_General. DisplayText
''' records the last customer-display line. Press schedules a click on the modal dialog, so
''' GetWeight can return without a user.
''' </summary>
Public Class PITests
    Implements IBSPI.iCustomerDisplay

    Private Const K_General As String = "<clsPluginSettings><SortOrder>3</SortOrder><Enabled>true</Enabled><DeviceName>Scale</DeviceName></clsPluginSettings>"
    Private ReadOnly Values As New Dictionary(Of String, String) From {{"General", K_General}}
    Private Displayed As String
    Private WithEvents oPI As New J2_GetWeight_OPOS_PI.PI

    Private Sub Host(sender As Object, e As PluginSettingsEventArgs) Handles oPI.SettingsAction
        If e.SettingAction = PluginSettingsEventArgs.enumSettingAction.GET Then
            ' When the key is missing, TryGetValue writes Nothing back into SettingValue.
            Values.TryGetValue(e.SettingName, e.SettingValue)
        Else
            Values(e.SettingName) = e.SettingValue
        End If
    End Sub

    Private Sub DisplayText(Line1 As String, Line2 As String) Implements IBSPI.iCustomerDisplay.DisplayText
        Displayed = Line1 & " " & Line2
    End Sub

    ''' <summary>
    ''' The handler removes itself before clicking, so it fires only on the first idle after the
    ''' modal dialog starts, and it assumes that dialog is the only open form.
    ''' </summary>
    Private Shared Sub Press(ok As Boolean)
        Dim handler As EventHandler = Nothing
        handler = Sub()
                      RemoveHandler Application.Idle, handler
                      Dim dialog As Form = Application.OpenForms(0)
                      If ok Then dialog.AcceptButton.PerformClick() Else dialog.CancelButton.PerformClick()
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    <Fact>
    Public Sub GetWeightReturnsTheScalesWeightOnOKAndNothingOnCancel()
        Environment.SetEnvironmentVariable("SCALE_WEIGHT", "1250")
        Press(True)
        ' The 1250 thousandths give 1.25, and 1.25 × 2 is displayed as "Apples 2.50".
        Assert.Equal(1.25D, oPI.GetWeight("Apples", 2D, New TELLERIO_DAL.Transaction2, Me))
        Assert.Equal("Apples 2.50", Displayed)
        Press(False)
        Assert.Null(oPI.GetWeight("Apples", 2D, New TELLERIO_DAL.Transaction2, Me))
    End Sub

    <Fact>
    Public Sub EditSettingsWritesBackOnlyWhenCancelIsCleared()
        Dim clear As Boolean
        AddHandler oPI.PropertyGridSettings, Sub(settings, e)
                                                 settings.SortOrder = 7
                                                 e.Cancel = Not clear
                                             End Sub
        oPI.EditSettings()
        ' With Cancel left set, the change to 7 is not kept, and SortOrder stays 3 from K_General.
        Assert.Equal(3, oPI.SortOrder)
        clear = True
        oPI.EditSettings()
        Assert.Equal(7, oPI.SortOrder)
        Values.Clear()
        oPI.EditSettings()
        ' Even with Cancel cleared, the test expects nothing written once Values is empty.
        Assert.Empty(Values)
    End Sub

    <Fact>
    Public Sub SaveSettingsWritesTheLoadedSettingsBack()
        oPI.SaveSettings()
        ' Assert.Same expects the exact string that was loaded to be written back, not a new
        ' serialization.
        Assert.Same(K_General, Values("General"))
        Assert.True(oPI.Enabled)
        Values("General") = Nothing
        oPI.SaveSettings()
        ' Even with the stored value set to Nothing, the written XML still has the SortOrder of 3
        ' loaded earlier.
        Assert.Equal(3, J2_GetWeight_OPOS_PI.clsPluginSettings.DeserializeFromXML(Values("General")).SortOrder)
    End Sub

    <Fact>
    Public Sub SettingsComeFromTheHostOnceOrThrow()
        ' A PI with no SettingsAction handler throws on its first settings read.
        Assert.Equal("Event 'SettingsAction' is not handled!", Assert.Throws(Of Exception)(Function() New J2_GetWeight_OPOS_PI.PI().SortOrder).Message)
        Values.Clear()
        ' The missing key returns Nothing, which makes the read throw this message.
        Assert.Equal("Could not get Settigns for this Plugin!", Assert.Throws(Of Exception)(Function() oPI.Enabled).Message)
        Values("General") = K_General
        Assert.Equal(3, oPI.SortOrder)
        Values("General") = ""
        ' The empty value stored after a successful load does not change what is read, so Enabled
        ' stays true from K_General.
        Assert.True(oPI.Enabled)
    End Sub

    <Fact>
    Public Sub IdentityValues()
        Assert.Equal("Get Weight OPOS", CType(oPI, IBSPI.IIBSPI).Name)
        Assert.NotNull(oPI.Logo)
        ' AboutVersion is expected to match the version of the PI assembly.
        Assert.Equal(GetType(J2_GetWeight_OPOS_PI.PI).Assembly.GetName().Version, oPI.AboutVersion)
    End Sub
End Class
