' Stand-in for the OPOS scale control (OposScale_CCO), a device that can't be had here. It answers
' with OPOS result codes; the weight on the platter is the environment variable SCALE_WEIGHT, in
' thousandths (1250 is 1.250); unset, the scale stays empty.
Namespace Global.OposScale_CCO
    Public Class OPOSScale
        Private _Opened, _Claimed As Boolean

        Public Property DeviceEnabled As Boolean

        Public Function Open(DeviceName As String) As Integer
            _Opened = DeviceName <> ""
            Return If(_Opened, 0, 109) 'OPOS_E_NOEXIST
        End Function

        Public Function ClaimDevice(Timeout As Integer) As Integer
            _Claimed = _Opened
            Return If(_Claimed, 0, 101) 'OPOS_E_CLOSED
        End Function

        Public Function ReadWeight(ByRef WeightData As Integer, Timeout As Integer) As Integer
            If Not (_Claimed AndAlso DeviceEnabled) Then Return 105 'OPOS_E_DISABLED
            Dim weight As String = Environment.GetEnvironmentVariable("SCALE_WEIGHT")
            If weight Is Nothing Then Return 112 'OPOS_E_TIMEOUT
            WeightData = CInt(weight)
            Return 0
        End Function

        Public Function Close() As Integer
            _Opened = False
            _Claimed = False
            Return 0
        End Function
    End Class
End Namespace
