''' <summary>Reads the weight from the OPOS scale named in the settings; it can also be typed.</summary>
Public Class frmGetWeight
    Inherits Form

    ''' <summary>
    ''' The caller must set these before the form loads, because the Load handler reads them,
    ''' including oPI.oSettings.
    ''' </summary>
    Public oPI As PI
    Public ItemDesc As String
    Public UnitPrice As Decimal
    Public oTransaction As TELLERIO_DAL.Transaction2
    Public oCDPlugin As IBSPI.iCustomerDisplay

    Friend lblItemDesc As Label
    Friend lblUnitPrice As Label
    Friend txtWeight As TextBox
    Friend btnOK As Button
    Friend btnCancel As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblItemDesc = New Label
        Me.lblUnitPrice = New Label
        Me.txtWeight = New TextBox
        Me.btnOK = New Button
        Me.btnCancel = New Button
        Me.lblItemDesc.Location = New Point(12, 12)
        Me.lblItemDesc.AutoSize = True
        Me.lblUnitPrice.Location = New Point(12, 36)
        Me.txtWeight.Location = New Point(12, 62)
        Me.txtWeight.Size = New Size(236, 20)
        Me.btnOK.Location = New Point(92, 96)
        Me.btnOK.Text = "OK"
        Me.btnOK.DialogResult = DialogResult.OK
        Me.btnCancel.Location = New Point(173, 96)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(260, 132)
        Me.Controls.AddRange(New Control() {Me.lblItemDesc, Me.lblUnitPrice, Me.txtWeight, Me.btnOK, Me.btnCancel})
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Get Weight"
    End Sub

    Private Sub frmGetWeight_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblItemDesc.Text = ItemDesc
        lblUnitPrice.Text = UnitPrice.ToString("0.00")

        Dim weightData As Integer
        Dim oScale As New OposScale_CCO.OPOSScale
        ' The return codes of Open and ClaimDevice are ignored, and only ReadWeight's code
        ' decides; on any non-zero code the box stays empty for typing.
        oScale.Open(oPI.oSettings.DeviceName)
        oScale.ClaimDevice(1000)
        oScale.DeviceEnabled = True
        If oScale.ReadWeight(weightData, 1000) = 0 Then 'OPOS_SUCCESS, in thousandths
            ' A reading of 1250 thousandths becomes 1.250, and with a unit price of 2 the display
            ' shows 2.50.
            Dim weight As Decimal = weightData / 1000D
            txtWeight.Text = weight.ToString()
            If oCDPlugin IsNot Nothing Then
                oCDPlugin.DisplayText(ItemDesc, (weight * UnitPrice).ToString("0.00"))
            End If
        End If
        ' Close is reached only if nothing above throws.
        oScale.Close()
    End Sub
End Class
