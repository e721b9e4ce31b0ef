' Stand-in for the DYMO SDK and its printers: the environment variable DYMO_PRINTERS names the
' printers, separated by ";", and a name followed by ":offline" is listed but not connected.
' Each printed copy is written as a file "<printer name> <n>.label" into the folder that
' DYMO_OUTPUT names, by default "Dymo Printed Labels" under the working directory.
Imports System.IO
Imports DymoSDK.Interfaces

Namespace Implementations
    Public Class DymoPrinter
        Implements IDymoPrinter

        Public Shared ReadOnly Property Instance As IDymoPrinter = New DymoPrinter()

        ''' <summary>
        ''' Reads DYMO_PRINTERS at each call, as a real scan would. Unset or empty means no printers.
        ''' </summary>
        Public Function GetPrinters() As IEnumerable(Of IPrinter) Implements IDymoPrinter.GetPrinters
            Dim entries() As String = (Environment.GetEnvironmentVariable("DYMO_PRINTERS") & "").Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Return entries.Select(Function(entry) New Printer(entry)).ToList()
        End Function

        ''' <summary>
        ''' Writes the label as it stands, once a copy, each to the first file number not used yet.
        ''' Collation, mirroring, the roll, chain marks and barcode quality are the device's and
        ''' change nothing in the file. A printer name that is not listed throws.
        ''' </summary>
        Public Sub PrintLabel(label As IDymoLabel, printerName As String, copies As Integer, collate As Boolean, mirror As Boolean, rollSelected As Integer, chainMarks As Boolean, barcodeGraphsQuality As Boolean) Implements IDymoPrinter.PrintLabel
            If Not GetPrinters().Any(Function(printer) printer.Name = printerName) Then Throw New ArgumentException("No printer named " + printerName)
            Dim folder As String = Environment.GetEnvironmentVariable("DYMO_OUTPUT")
            If String.IsNullOrEmpty(folder) Then folder = "Dymo Printed Labels"
            Directory.CreateDirectory(folder)
            For copy As Integer = 1 To copies
                Dim number As Integer = 0
                Dim labelFile As String
                Do
                    number += 1
                    labelFile = Path.Combine(folder, printerName + " " + number.ToString() + ".label")
                Loop While File.Exists(labelFile)
                DirectCast(label, DymoLabel).Document.Save(labelFile)
            Next
        End Sub

        Private Class Printer
            Implements IPrinter

            Public ReadOnly Property Name As String Implements IPrinter.Name
            Public ReadOnly Property IsConnected As Boolean Implements IPrinter.IsConnected

            Public Sub New(entry As String)
                IsConnected = Not entry.EndsWith(":offline")
                Name = If(IsConnected, entry, entry.Substring(0, entry.Length - ":offline".Length))
            End Sub
        End Class
    End Class
End Namespace
