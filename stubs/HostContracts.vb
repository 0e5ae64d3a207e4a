' Stand-in for the host program's contract assemblies (J2BasePI, IBSPI, TELLERIO_DAL, NORVORA),
' which can't be had here: only the members that the plug-in uses.
Namespace Global.J2BasePI
    Public Interface iJ2BasePI
        ReadOnly Property SortOrder As Byte
        ReadOnly Property Enabled As Boolean
        ReadOnly Property AboutAuthor As String
        ReadOnly Property AboutCopyright As String
        ReadOnly Property AboutDescription As String
        ReadOnly Property AboutFullName As String
        ReadOnly Property AboutDate As Date
        ReadOnly Property AboutVersion As Version
        ReadOnly Property DLLFile As String
        ReadOnly Property ContextMenuStrip As Windows.Forms.ContextMenuStrip
        ReadOnly Property ToolTipText As String
        ReadOnly Property UID As Guid
        ReadOnly Property Logo As Drawing.Image
        Sub PluginInitialized()
    End Interface

    Public Interface iJ2BaseSettingsPI
        Event PropertyGridSettings As ComponentModel.CancelEventHandler
        Event SettingsAction As PluginSettingsEventHandler
        Property enuSettingsType As App_Library.enumPluginSettingsType
    End Interface

    Public Class App_Library
        Public Enum enumPluginSettingsType
            DeviceWindowsPrinters
        End Enum
    End Class

    Public Delegate Sub PluginSettingsEventHandler(sender As Object, e As PluginSettingsEventArgs)

    Public Class PluginSettingsEventArgs
        Inherits EventArgs

        Public Enum enumSettingAction
            [GET]
            [SET]
        End Enum

        Public Property SettingAction As enumSettingAction
        Public Property Plugin As Object
        Public Property SettingName As String
        Public Property SettingValue As String
    End Class
End Namespace

Namespace Global.IBSPI
    Public Interface IIBSPI
        ReadOnly Property Name As String
    End Interface

    Public Interface iGetWeight
        Function GetWeight(ItemDesc As String, UnitPrice As Decimal, oTransaction As TELLERIO_DAL.Transaction2, oCDPlugin As iCustomerDisplay) As Decimal?
    End Interface

    Public Interface iCustomerDisplay
        Sub DisplayText(Line1 As String, Line2 As String)
    End Interface
End Namespace

Namespace Global.TELLERIO_DAL
    Public Class Transaction2
    End Class
End Namespace

Namespace Global.NORVORA
    Public Module AssemblyExtensions
        <Runtime.CompilerServices.Extension>
        Public Function LastWriteTime(oAssembly As Reflection.Assembly) As Date
            Return IO.File.GetLastWriteTime(oAssembly.Location)
        End Function

        <Runtime.CompilerServices.Extension>
        Public Function AssemblyVersion(oAssembly As Reflection.Assembly) As Version
            Return oAssembly.GetName().Version
        End Function
    End Module
End Namespace
