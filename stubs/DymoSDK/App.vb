' Stand-in for the DYMO SDK and its printers: the SDK's setup call.
Public Class App
    ''' <summary>
    ''' The SDK sets itself up here, before any label or printer call. The stand-in has nothing to
    ''' set up.
    ''' </summary>
    Public Shared Sub Init()
    End Sub
End Class
