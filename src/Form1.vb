' Prints one label per run from command-line data through the label SDK and records each step in a
' timestamped log file. The comma-separated command line is split into fields once, when the form
' is created. Field 0 is the label file path, field 1 picks the label type, and fields from index
' 3 onward fill that label's named objects. Form1_Load builds the log file name, dispatches
' through PrintLabel to one label method and then exits the application. Each label method loads
' the file, picks a printer, writes the fields into the label and prints one copy, logging any
' exception through AppendLogFile.
Imports System.IO
Imports DymoSDK
Imports DymoSDK.Interfaces
Imports DymoSDK.Implementations

Public Class Form1
    ''' <summary>
    ''' Runs when the form is constructed, before Form1_Load. Command() gives the command-line text
    ''' after the program name, split on every comma with no trimming or quoting. For
    ''' "box.label,Box,x,B123,5" this gives (0)="box.label", (1)="Box", (3)="B123", (4)="5"; index 2
    ''' is read by no method here. A comma inside a value shifts every later field by one. An empty
    ''' command line still gives one empty element, so Length is at least 1.
    ''' </summary>
    Dim parameters() As String = Command().Split(",")
    ''' <summary>
    ''' Captured once at construction and used only in the log file name, so one run writes to one
    ''' file. Each log line takes its own timestamp from Now when it is written.
    ''' </summary>
    Dim datenow As Date = Now
    ''' <summary>
    ''' Set at the start of Form1_Load; every AppendLogFile call here depends on it being set first.
    ''' </summary>
    Dim fname As String
    ''' <summary>
    ''' Runs the whole job in a fixed order: name the log, log the start and the label type, call
    ''' App.Init, print, log the end, exit.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' CurDir() is the process's working directory, not necessarily the executable's folder, so
        ' logs land wherever the caller starts the program. The time uses hyphens instead of
        ' colons, which Windows file names cannot contain. FFF drops trailing zeros from the
        ' milliseconds, so name lengths vary slightly.
        fname = CurDir() + "\Dymo Log Files\" + "DymoLog - " + datenow.ToString("yyyy-MM-dd HH-mm-ss.FFF") + ".txt"
        AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : App started", fname)

        ' Logs the requested label type only when a second field exists, the same test PrintLabel
        ' uses before dispatching.
        If parameters.Length > 1 Then
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : Label call: " + parameters(1), fname)
        End If
        ' Called before PrintLabel, so it finishes before any label file is loaded.
        App.Init()
        PrintLabel()
        AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : App ended", fname)
        ' Ends the program as soon as Load returns, so each launch handles at most one label
        ' request.
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Dispatches on field 1 to one label method.
    ''' </summary>
    Private Sub PrintLabel()
        ' With fewer than two fields nothing prints, and the log holds only the start and end
        ' lines.
        If parameters.Length > 1 Then
            ' Catches what escapes the label methods' own Try blocks. That includes GetFullPath on
            ' an empty field 0, which throws ArgumentException, plus failures loading the label or
            ' enumerating printers, which sit outside those blocks in most methods.
            Try
                ' A type that matches no Case does nothing and logs nothing beyond the start and
                ' end lines.
                Select Case parameters(1)
                    Case "Accessory"
                        AccLab()
                    Case "Address"
                        AddLab()
                    Case "Box"
                        BoxLab()
                    Case "Cal"
                        CalLab()
                    Case "ElecSafety"
                        ElecLab()
                    Case "ID"
                        IDLab()
                    Case "Job"
                        JobLab()
                    Case "Lead"
                        LeadLab()
                    Case "Serial"
                        SerLab()
                End Select
            Catch ex As Exception
                AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error occurred during select case parameters ============", fname)
                AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Needs at least 9 fields, because it reads up to index 8. Field 3 fills both the text and the
    ''' barcode, so they always match.
    ''' </summary>
    Private Sub AccLab()
        ' A relative path is resolved against the current working directory, like the log folder.
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        ' Falls back to the first printer listed. If the list is empty, this is Nothing, and
        ' reading .Name at the print call throws NullReferenceException, which the Catch below
        ' logs.
        dprinter2 = printers.FirstOrDefault()
        ' Each connected printer overwrites the choice, so the last connected one in list order
        ' wins. With none connected, the first listed printer is used anyway.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        ' A missing field throws IndexOutOfRangeException here. Printing is the last step, so any
        ' such error means no label is printed at all.
        Try
            Dim ACCNOTEXT As ILabelObject = dLabel.GetLabelObject("ACCNOTEXT")
            dLabel.UpdateLabelObject(ACCNOTEXT, parameters(3))
            Dim BARCODE As ILabelObject = dLabel.GetLabelObject("BARCODE")
            dLabel.UpdateLabelObject(BARCODE, parameters(3))
            Dim CUSTNAMETEXT As ILabelObject = dLabel.GetLabelObject("CUSTNAMETEXT")
            dLabel.UpdateLabelObject(CUSTNAMETEXT, parameters(4))
            Dim DATERECTEXT As ILabelObject = dLabel.GetLabelObject("DATERECTEXT")
            dLabel.UpdateLabelObject(DATERECTEXT, parameters(5))
            Dim DESCTEXT As ILabelObject = dLabel.GetLabelObject("DESCTEXT")
            dLabel.UpdateLabelObject(DESCTEXT, parameters(6))
            Dim JOBNOTEXT As ILabelObject = dLabel.GetLabelObject("JOBNOTEXT")
            dLabel.UpdateLabelObject(JOBNOTEXT, parameters(7))
            Dim SERNOTEXT As ILabelObject = dLabel.GetLabelObject("SERNOTEXT")
            dLabel.UpdateLabelObject(SERNOTEXT, parameters(8))

            ' The third argument, 1, is the copy count.
            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error accessory label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : Error on line " & Erl(), fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 11 fields (indexes 3 to 10), one per address, company, contact and phone
    ''' object.
    ''' </summary>
    Private Sub AddLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Here the printer loop is inside the Try, so an IsConnected failure is logged with this
        ' method's message instead of PrintLabel's.
        Try
            For Each printer As IPrinter In printers
                If printer.IsConnected() Then
                    dprinter2 = printer
                End If
            Next
            Dim ADD1_TEXT As ILabelObject = dLabel.GetLabelObject("ADD1_TEXT")
            dLabel.UpdateLabelObject(ADD1_TEXT, parameters(3))
            Dim ADD2_TEXT As ILabelObject = dLabel.GetLabelObject("ADD2_TEXT")
            dLabel.UpdateLabelObject(ADD2_TEXT, parameters(4))
            Dim ADD3_TEXT As ILabelObject = dLabel.GetLabelObject("ADD3_TEXT")
            dLabel.UpdateLabelObject(ADD3_TEXT, parameters(5))
            Dim ADD4_TEXT As ILabelObject = dLabel.GetLabelObject("ADD4_TEXT")
            dLabel.UpdateLabelObject(ADD4_TEXT, parameters(6))
            Dim ADD5_TEXT As ILabelObject = dLabel.GetLabelObject("ADD5_TEXT")
            dLabel.UpdateLabelObject(ADD5_TEXT, parameters(7))
            Dim COMPANY_TEXT As ILabelObject = dLabel.GetLabelObject("COMPANY_TEXT")
            dLabel.UpdateLabelObject(COMPANY_TEXT, parameters(8))
            Dim CONTACT_TEXT As ILabelObject = dLabel.GetLabelObject("CONTACT_TEXT")
            dLabel.UpdateLabelObject(CONTACT_TEXT, parameters(9))
            Dim TELTEXT As ILabelObject = dLabel.GetLabelObject("TELTEXT")
            dLabel.UpdateLabelObject(TELTEXT, parameters(10))

            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error address label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : Error on line " & Erl(), fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 5 fields. Field 3 feeds both the barcode and its text; field 4 is the item
    ''' count.
    ''' </summary>
    Private Sub BoxLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        ' Same rule as AccLab: any missing field stops the job before printing.
        Try
            Dim BOXIDBARCODE As ILabelObject = dLabel.GetLabelObject("BOXIDBARCODE")
            dLabel.UpdateLabelObject(BOXIDBARCODE, parameters(3))
            Dim BOXIDTEXT As ILabelObject = dLabel.GetLabelObject("BOXIDTEXT")
            dLabel.UpdateLabelObject(BOXIDTEXT, parameters(3))
            Dim NUMITEMSTEXT As ILabelObject = dLabel.GetLabelObject("NUMITEMSTEXT")
            dLabel.UpdateLabelObject(NUMITEMSTEXT, parameters(4))

            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error box label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : Error on line " & Erl(), fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 14 fields, because it reads up to index 13. It also logs the raw field 0
    ''' before resolving it, so a bad path shows in the log as given.
    ''' </summary>
    Private Sub CalLab()
        AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : Path Name: " + parameters(0), fname)
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        Try
            Dim ACCREDNOTEXT As ILabelObject = dLabel.GetLabelObject("ACCREDNOTEXT")
            dLabel.UpdateLabelObject(ACCREDNOTEXT, parameters(3))
            Dim BARCODE As ILabelObject = dLabel.GetLabelObject("BARCODE")
            dLabel.UpdateLabelObject(BARCODE, parameters(4))
            ' Uses field 10, the same value that fills IDTEXT below, so this barcode encodes the
            ' ID.
            Dim BARCODE_SYS As ILabelObject = dLabel.GetLabelObject("BARCODE_SYS")
            dLabel.UpdateLabelObject(BARCODE_SYS, parameters(10))
            Dim CALDATETEXT As ILabelObject = dLabel.GetLabelObject("CALDATETEXT")
            dLabel.UpdateLabelObject(CALDATETEXT, parameters(5))
            Dim CALDUETEXT As ILabelObject = dLabel.GetLabelObject("CALDUETEXT")
            dLabel.UpdateLabelObject(CALDUETEXT, parameters(6))
            Dim CERTNOTEXT As ILabelObject = dLabel.GetLabelObject("CERTNOTEXT")
            dLabel.UpdateLabelObject(CERTNOTEXT, parameters(7))
            Dim CUSTREF As ILabelObject = dLabel.GetLabelObject("CUSTREF")
            dLabel.UpdateLabelObject(CUSTREF, parameters(8))
            Dim DATETEXT As ILabelObject = dLabel.GetLabelObject("DATETEXT")
            dLabel.UpdateLabelObject(DATETEXT, parameters(9))
            Dim IDTEXT As ILabelObject = dLabel.GetLabelObject("IDTEXT")
            dLabel.UpdateLabelObject(IDTEXT, parameters(10))
            Dim NAMETEXT As ILabelObject = dLabel.GetLabelObject("NAMETEXT")
            dLabel.UpdateLabelObject(NAMETEXT, parameters(11))
            Dim SERNOTEXT As ILabelObject = dLabel.GetLabelObject("SERNOTEXT")
            dLabel.UpdateLabelObject(SERNOTEXT, parameters(12))
            Dim TESTBYTEXT As ILabelObject = dLabel.GetLabelObject("TESTBYTEXT")
            dLabel.UpdateLabelObject(TESTBYTEXT, parameters(13))

            ' Prints only after all eleven objects are set; a missing field means no print.
            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error cal label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 6 fields. Field 3 fills both the barcode and the serial text.
    ''' </summary>
    Private Sub ElecLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        Try
            Dim BARCODE As ILabelObject = dLabel.GetLabelObject("BARCODE")
            dLabel.UpdateLabelObject(BARCODE, parameters(3))
            Dim DATETEXT As ILabelObject = dLabel.GetLabelObject("DATETEXT")
            dLabel.UpdateLabelObject(DATETEXT, parameters(4))
            Dim SERIALTEXT As ILabelObject = dLabel.GetLabelObject("SERIALTEXT")
            dLabel.UpdateLabelObject(SERIALTEXT, parameters(3))
            Dim TESTBYTEXT As ILabelObject = dLabel.GetLabelObject("TESTBYTEXT")
            dLabel.UpdateLabelObject(TESTBYTEXT, parameters(5))

            ' Prints only after all four objects are set; a missing field means no print.
            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error electest label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 6 fields. Field 3 fills both the barcode and the ID text; fields 4 and 5 hold
    ''' the model and serial numbers.
    ''' </summary>
    Private Sub IDLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        Try
            Dim BARCODE As ILabelObject = dLabel.GetLabelObject("BARCODE")
            dLabel.UpdateLabelObject(BARCODE, parameters(3))
            Dim IDTEXT As ILabelObject = dLabel.GetLabelObject("IDTEXT")
            dLabel.UpdateLabelObject(IDTEXT, parameters(3))
            Dim MODNOTEXT As ILabelObject = dLabel.GetLabelObject("MODNOTEXT")
            dLabel.UpdateLabelObject(MODNOTEXT, parameters(4))
            Dim SERNOTEXT As ILabelObject = dLabel.GetLabelObject("SERNOTEXT")
            dLabel.UpdateLabelObject(SERNOTEXT, parameters(5))

            ' Prints only after all four objects are set; a missing field means no print.
            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error ID label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 10 fields, because it reads up to index 9. Field 3 fills three objects and
    ''' field 8 fills two, so those pairs always show the same value.
    ''' </summary>
    Private Sub JobLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        Try
            Dim BARCODE As ILabelObject = dLabel.GetLabelObject("BARCODE")
            dLabel.UpdateLabelObject(BARCODE, parameters(3))
            Dim BARJOBNOTEXT As ILabelObject = dLabel.GetLabelObject("BARJOBNOTEXT")
            dLabel.UpdateLabelObject(BARJOBNOTEXT, parameters(3))
            Dim CERTTEXT As ILabelObject = dLabel.GetLabelObject("CERTTEXT")
            dLabel.UpdateLabelObject(CERTTEXT, parameters(4))
            Dim CUSTTEXT As ILabelObject = dLabel.GetLabelObject("CUSTTEXT")
            dLabel.UpdateLabelObject(CUSTTEXT, parameters(5))
            Dim DATERECTEXT As ILabelObject = dLabel.GetLabelObject("DATERECTEXT")
            dLabel.UpdateLabelObject(DATERECTEXT, parameters(6))
            Dim DESCTEXT As ILabelObject = dLabel.GetLabelObject("DESCTEXT")
            dLabel.UpdateLabelObject(DESCTEXT, parameters(7))
            Dim JOBNOTEXT As ILabelObject = dLabel.GetLabelObject("JOBNOTEXT")
            dLabel.UpdateLabelObject(JOBNOTEXT, parameters(3))
            Dim SERNOTEXT As ILabelObject = dLabel.GetLabelObject("SERNOTEXT")
            dLabel.UpdateLabelObject(SERNOTEXT, parameters(8))
            Dim SERVICETEXT As ILabelObject = dLabel.GetLabelObject("SERVICETEXT")
            dLabel.UpdateLabelObject(SERVICETEXT, parameters(9))
            ' The object name must match the name inside the label file exactly, odd as it is; it
            ' gets the same field 8 as SERNOTEXT.
            Dim Text_1_1_1__1 As ILabelObject = dLabel.GetLabelObject("Text_1_1_1__1")
            dLabel.UpdateLabelObject(Text_1_1_1__1, parameters(8))

            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error job label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' The smallest label: it needs only 4 fields, and field 3 fills both the barcode and the lead
    ''' number text.
    ''' </summary>
    Private Sub LeadLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        Try
            Dim BARCODE As ILabelObject = dLabel.GetLabelObject("BARCODE")
            dLabel.UpdateLabelObject(BARCODE, parameters(3))
            Dim LEADNOTEXT As ILabelObject = dLabel.GetLabelObject("LEADNOTEXT")
            dLabel.UpdateLabelObject(LEADNOTEXT, parameters(3))

            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error lead label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least 5 fields. Field 3 feeds all three serial-number objects and field 4 both
    ''' model-number objects.
    ''' </summary>
    Private Sub SerLab()
        Dim lfile As String = System.IO.Path.GetFullPath(parameters(0))
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' Same printer choice as AccLab: the last connected printer, else the first listed.
        For Each printer As IPrinter In printers
            If printer.IsConnected() Then
                dprinter2 = printer
            End If
        Next
        Try
            Dim BARCODE_1 As ILabelObject = dLabel.GetLabelObject("BARCODE_1")
            dLabel.UpdateLabelObject(BARCODE_1, parameters(3))
            Dim BARMODNOTEXT As ILabelObject = dLabel.GetLabelObject("BARMODNOTEXT")
            dLabel.UpdateLabelObject(BARMODNOTEXT, parameters(4))
            Dim BARSERNOTEXT As ILabelObject = dLabel.GetLabelObject("BARSERNOTEXT")
            dLabel.UpdateLabelObject(BARSERNOTEXT, parameters(3))
            Dim MODNOTEXT As ILabelObject = dLabel.GetLabelObject("MODNOTEXT")
            dLabel.UpdateLabelObject(MODNOTEXT, parameters(4))
            Dim SERNOTEXT As ILabelObject = dLabel.GetLabelObject("SERNOTEXT")
            dLabel.UpdateLabelObject(SERNOTEXT, parameters(3))

            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error serial label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Prints the address label from a fixed file path and fixed sample values rather than
    ''' command-line fields, so it needs no arguments. It uses fname, which Form1_Load has already
    ''' set.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim lfile As String = System.IO.Path.GetFullPath("c:\procal\labels\address label.label")
        Dim dLabel As DymoSDK.Interfaces.IDymoLabel = DymoLabel.Instance
        dLabel.LoadLabelFromFilePath(lfile)


        Dim dPrinter As IDymoPrinter = DymoPrinter.Instance
        Dim printers As IEnumerable(Of IPrinter) = DymoPrinter.Instance.GetPrinters()
        Dim dprinter2 As IPrinter
        dprinter2 = printers.FirstOrDefault()
        ' As in AddLab, the printer loop sits inside the Try, so its errors are logged with this
        ' handler's message.
        Try
            For Each printer As IPrinter In printers
                If printer.IsConnected() Then
                    dprinter2 = printer
                End If
            Next
            Dim ADD1_TEXT As ILabelObject = dLabel.GetLabelObject("ADD1_TEXT")
            dLabel.UpdateLabelObject(ADD1_TEXT, "Example Co Software Test")
            Dim ADD2_TEXT As ILabelObject = dLabel.GetLabelObject("ADD2_TEXT")
            dLabel.UpdateLabelObject(ADD2_TEXT, "1 Software Street")
            Dim ADD3_TEXT As ILabelObject = dLabel.GetLabelObject("ADD3_TEXT")
            dLabel.UpdateLabelObject(ADD3_TEXT, "Software Town")
            Dim ADD4_TEXT As ILabelObject = dLabel.GetLabelObject("ADD4_TEXT")
            dLabel.UpdateLabelObject(ADD4_TEXT, "Software County")
            Dim ADD5_TEXT As ILabelObject = dLabel.GetLabelObject("ADD5_TEXT")
            dLabel.UpdateLabelObject(ADD5_TEXT, "Software PostCode")
            Dim COMPANY_TEXT As ILabelObject = dLabel.GetLabelObject("COMPANY_TEXT")
            dLabel.UpdateLabelObject(COMPANY_TEXT, "Example Co Software Test")
            Dim CONTACT_TEXT As ILabelObject = dLabel.GetLabelObject("CONTACT_TEXT")
            dLabel.UpdateLabelObject(CONTACT_TEXT, "Sam Sample")
            Dim TELTEXT As ILabelObject = dLabel.GetLabelObject("TELTEXT")
            dLabel.UpdateLabelObject(TELTEXT, "01234567890")

            ' Uses the same printer choice and single copy as the command-line address label.
            dPrinter.PrintLabel(dLabel, dprinter2.Name, 1, False, False, 0, False, False)
        Catch ex As Exception
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : =========== Error button click label printing ============", fname)
            AppendLogFile(Now.ToString("yyyy-MM-dd HH-mm-ss.FFF") + " : " + ex.ToString, fname)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one line per call and may be called before the log folder exists.
    ''' </summary>
    Public Sub AppendLogFile(text As String, fpath As String)
        If Not File.Exists(fpath) Then
            ' CreateDirectory also makes any missing parent folders, so the first call of a run
            ' can build the whole log path.
            If Not Directory.Exists(Path.GetDirectoryName(fpath)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(fpath))
            End If

            ' The empty Using block only creates a zero-length file and closes it straight away.
            Using sw As StreamWriter = File.CreateText(fpath)
            End Using
        End If

        ' This text is always added, making the file longer over time
        ' if it is not deleted.
        Using sw As StreamWriter = File.AppendText(fpath)
            ' The writer is opened and disposed on every call, so each line reaches the file
            ' before the next step runs. Lines written before a later crash are kept.
            sw.WriteLine(text)
        End Using
    End Sub
End Class
