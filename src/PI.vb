' Implements a plugin that asks the user for an item's weight in a modal form and returns it as a
' decimal, and that reads and writes its own settings through the host. All settings traffic goes
' out as SettingsAction events carrying a PluginSettingsEventArgs under the name "General", with
' the host filling or storing the XML value. Deserialized settings are cached in _oSettings and
' loaded lazily on first read of oSettings. EditSettings clears that cache after saving, so the
' next read fetches fresh values. The host must handle SettingsAction before SortOrder, Enabled or
' any settings access, or those calls throw.
Imports IBSPI
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports J2BasePI
Imports NORVORA

Public Class PI
    Implements J2BasePI.iJ2BasePI
    Implements IBSPI.IIBSPI
    Implements iJ2BaseSettingsPI
    Implements IBSPI.iGetWeight

    Public Const K_GetWeight_Tracer As String = "GetWeight"

    Public Event PropertyGridSettings As System.ComponentModel.CancelEventHandler Implements iJ2BaseSettingsPI.PropertyGridSettings
    Public Event SettingsAction As PluginSettingsEventHandler Implements iJ2BaseSettingsPI.SettingsAction

    Public Property enuSettingsType As J2BasePI.App_Library.enumPluginSettingsType = App_Library.enumPluginSettingsType.DeviceWindowsPrinters Implements J2BasePI.iJ2BaseSettingsPI.enuSettingsType

    Public Property GetSuffixName As String = ""
    Private _ContextMenuStrip As ContextMenuStrip = Nothing
    ''' <summary>
    ''' Cache of the deserialized settings; Nothing means not yet loaded or invalidated by
    ''' EditSettings, and GetSettings fills it again.
    ''' </summary>
    Private _oSettings As clsPluginSettings = Nothing

    ''' <summary>
    ''' Returns Nothing unless the dialog closes with OK. On OK the weight box text is converted
    ''' with CDec under the current culture, so "1.25" yields 1.25, while text that is not a number
    ''' raises an exception to the caller.
    ''' </summary>
    Public Function GetWeight(ItemDesc As String, UnitPrice As Decimal, oTransaction As TELLERIO_DAL.Transaction2, oCDPlugin As iCustomerDisplay) As Decimal? Implements iGetWeight.GetWeight
        GetWeight = Nothing

        ' The Using block disposes the form only after its text box has been read.
        Using frmGetWeight As New frmGetWeight
        ' The form gets this plugin instance, so it can reach the plugin's members such as its
        ' settings.
        frmGetWeight.oPI = Me
        frmGetWeight.ItemDesc = ItemDesc
        frmGetWeight.UnitPrice = UnitPrice
        frmGetWeight.oTransaction = oTransaction
        frmGetWeight.oCDPlugin = oCDPlugin

        If frmGetWeight.ShowDialog() = DialogResult.OK Then
            GetWeight = CDec(frmGetWeight.txtWeight.Text)
        End If
        End Using

    End Function

    ''' <summary>
    ''' Every settings GET and SET passes through here; with no subscriber it throws instead of
    ''' returning an empty result.
    ''' </summary>
    Friend Sub RaiseSettingAction(ByRef e As PluginSettingsEventArgs)
        ' SettingsActionEvent is the backing delegate field that Visual Basic generates for the
        ' SettingsAction event.
        If SettingsActionEvent IsNot Nothing Then
            RaiseEvent SettingsAction(Me, e)
        Else
            Throw New Exception("Event 'SettingsAction' is not handled!")
        End If
    End Sub

    'Menu functions
#Region "Menu Func"

    ''' <summary>
    ''' Fetches the stored settings, hands the object to the PropertyGridSettings handler as sender
    ''' for editing, and writes them back only if that handler sets Cancel to False.
    ''' </summary>
    Public Sub EditSettings()
        Dim oSettings As clsPluginSettings = Nothing

        Dim e As New PluginSettingsEventArgs
        e.SettingAction = PluginSettingsEventArgs.enumSettingAction.GET
        e.Plugin = Me
        e.SettingName = "General"
        RaiseSettingAction(e)
        ' If the host returns no value, nothing is shown or saved and no error is raised, unlike
        ' GetSettings.
        If Not e.SettingValue Is Nothing Then
            oSettings = clsPluginSettings.DeserializeFromXML(e.SettingValue)

            Dim cancelEventargs As New System.ComponentModel.CancelEventArgs
            ' Cancel starts as True, so when no handler is attached or a handler leaves it
            ' unchanged, nothing is saved.
            cancelEventargs.Cancel = True
            RaiseEvent PropertyGridSettings(oSettings, cancelEventargs)
            If cancelEventargs.Cancel = False Then
                'Save Settings
                e.SettingValue = oSettings.SerializeToXML()
                e.SettingAction = PluginSettingsEventArgs.enumSettingAction.SET
                RaiseSettingAction(e)
                _oSettings = Nothing 'Clear Cach - will cause reload 
            End If
        End If

    End Sub

#End Region

    'PI specific functions
#Region "PI Sepcific"
    ''' <summary>
    ''' Reading this may raise a GET through the host and can therefore throw.
    ''' </summary>
    Friend ReadOnly Property oSettings As clsPluginSettings
        Get
            If _oSettings Is Nothing Then
                GetSettings()
            End If
            Return _oSettings
        End Get
    End Property

    Private Sub GetSettings()
        If _oSettings Is Nothing Then
            Dim e As New PluginSettingsEventArgs
            e.SettingAction = PluginSettingsEventArgs.enumSettingAction.GET
            e.Plugin = Me
            e.SettingName = "General"
            RaiseSettingAction(e)
            ' A Nothing value from the host is treated as a failure rather than as a reason to
            ' fall back to defaults.
            If Not e.SettingValue Is Nothing Then
                _oSettings = clsPluginSettings.DeserializeFromXML(e.SettingValue)
            Else
                Throw New Exception("Could not get Settigns for this Plugin!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when settings were never loaded or the cache was just cleared.
    ''' </summary>
    Public Sub SaveSettings()
        If _oSettings IsNot Nothing Then
            Dim e As New PluginSettingsEventArgs
            e.SettingAction = PluginSettingsEventArgs.enumSettingAction.SET
            e.Plugin = Me
            e.SettingName = "General"
            e.SettingValue = _oSettings.SerializeToXML
            RaiseSettingAction(e)
            ' After the SET the host is expected to leave a value in SettingValue; Nothing there
            ' is treated as a failed save.
            If e.SettingValue Is Nothing Then
                Throw New Exception("Could not save Settigns for this Plugin!")
            End If
        End If
    End Sub
#End Region

#Region "IBSPI"
    ''' <summary>
    ''' Private, so the name is reachable only through the IIBSPI interface.
    ''' </summary>
    Private ReadOnly Property Name As String Implements IBSPI.IIBSPI.Name
        Get
            Return "Get Weight OPOS"
        End Get
    End Property


    Private Sub PluginInitialized() Implements iJ2BasePI.PluginInitialized

    End Sub
#End Region

#Region "iJ2BasePI"

    ''' <summary>
    ''' Both this and Enabled read through oSettings, so the host's first query of either one loads
    ''' the settings.
    ''' </summary>
    Public ReadOnly Property SortOrder As Byte Implements iJ2BasePI.SortOrder
        Get
            Return oSettings.SortOrder
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean Implements iJ2BasePI.Enabled
        Get
            Return oSettings.Enabled
        End Get
    End Property

    Public ReadOnly Property AboutAuthor As String Implements iJ2BasePI.AboutAuthor
        Get
            Return "NORVORA Limited Development Team"
        End Get
    End Property

    Public ReadOnly Property AboutCopyright As String Implements iJ2BasePI.AboutCopyright
        Get
            Return "© NORVORA Limited"
        End Get
    End Property

    Public ReadOnly Property AboutDescription As String Implements iJ2BasePI.AboutDescription
        Get
            Return "NORVORA Software Get Weight OPOS"
        End Get
    End Property

    Public ReadOnly Property AboutFullName As String Implements iJ2BasePI.AboutFullName
        Get
            Return "NORVORA Software Get Weight OPOS"
        End Get
    End Property

    Public ReadOnly Property AboutDate As Date Implements iJ2BasePI.AboutDate
        Get
            Return Reflection.Assembly.GetExecutingAssembly().LastWriteTime()
        End Get
    End Property


    Public ReadOnly Property AboutVersion As Version Implements iJ2BasePI.AboutVersion
        Get
            Return Reflection.Assembly.GetExecutingAssembly().AssemblyVersion()
        End Get
    End Property

    Public ReadOnly Property DLLFile As String Implements iJ2BasePI.DLLFile
        Get
            ' Wrapping the location in FileInfo returns its full path form.
            Return New IO.FileInfo(Reflection.Assembly.GetExecutingAssembly().Location).FullName
        End Get
    End Property

    Public ReadOnly Property ContextMenuStrip As System.Windows.Forms.ContextMenuStrip Implements iJ2BasePI.ContextMenuStrip
        Get
            Return _ContextMenuStrip
        End Get
    End Property

    Public ReadOnly Property ToolTipText As String Implements iJ2BasePI.ToolTipText
        Get
            ' The tooltip reuses the description text, so changing AboutDescription also changes
            ' the tooltip.
            Return AboutDescription
        End Get
    End Property

    Public ReadOnly Property UID As Guid Implements iJ2BasePI.UID
        Get
            ' A fixed literal, so every call returns the same identifier.
            Return New Guid("53a6bf0b-2c57-4f93-afe2-0bb7b6a10e90")
        End Get
    End Property

    Public ReadOnly Property Logo As Drawing.Image Implements iJ2BasePI.Logo
        Get
            Return My.Resources.Get_Weight_J2_OPOS
        End Get
    End Property

#End Region


End Class
