' Stand-in for the DYMO SDK and its printers: the interfaces, with only the members that
' Form1.vb calls.
Namespace Interfaces
    Public Interface ILabelObject
    End Interface

    Public Interface IDymoLabel
        Sub LoadLabelFromFilePath(path As String)
        Function GetLabelObject(name As String) As ILabelObject
        Sub UpdateLabelObject(labelObject As ILabelObject, value As String)
    End Interface

    Public Interface IPrinter
        ReadOnly Property Name As String
        ReadOnly Property IsConnected As Boolean
    End Interface

    Public Interface IDymoPrinter
        Function GetPrinters() As IEnumerable(Of IPrinter)
        Sub PrintLabel(label As IDymoLabel, printerName As String, copies As Integer, collate As Boolean, mirror As Boolean, rollSelected As Integer, chainMarks As Boolean, barcodeGraphsQuality As Boolean)
    End Interface
End Namespace
