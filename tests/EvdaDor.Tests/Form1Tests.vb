Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Runs the built program as its users do, each run in a fresh working folder, and reads the run's
''' log and the labels that the stand-in printer wrote. The tests stay in one class, so they run one
''' at a time: the PRINT button test changes this process's working folder and environment.
''' </summary>
Public Class Form1Tests
    Shared ReadOnly BinFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ' Each label type, the word of its error line, whether that error also logs "Error on line",
    ' and each object of its template with the index that fills it.
    Public Shared ReadOnly Property LabelTypes As IEnumerable(Of Object()) = {
        New Object() {"Accessory", "accessory", True, "ACCNOTEXT=3 BARCODE=3 CUSTNAMETEXT=4 DATERECTEXT=5 DESCTEXT=6 JOBNOTEXT=7 SERNOTEXT=8"},
        New Object() {"Address", "address", True, "ADD1_TEXT=3 ADD2_TEXT=4 ADD3_TEXT=5 ADD4_TEXT=6 ADD5_TEXT=7 COMPANY_TEXT=8 CONTACT_TEXT=9 TELTEXT=10"},
        New Object() {"Box", "box", True, "BOXIDBARCODE=3 BOXIDTEXT=3 NUMITEMSTEXT=4"},
        New Object() {"Cal", "cal", False, "ACCREDNOTEXT=3 BARCODE=4 BARCODE_SYS=10 CALDATETEXT=5 CALDUETEXT=6 CERTNOTEXT=7 CUSTREF=8 DATETEXT=9 IDTEXT=10 NAMETEXT=11 SERNOTEXT=12 TESTBYTEXT=13"},
        New Object() {"ElecSafety", "electest", False, "BARCODE=3 DATETEXT=4 SERIALTEXT=3 TESTBYTEXT=5"},
        New Object() {"ID", "ID", False, "BARCODE=3 IDTEXT=3 MODNOTEXT=4 SERNOTEXT=5"},
        New Object() {"Job", "job", False, "BARCODE=3 BARJOBNOTEXT=3 CERTTEXT=4 CUSTTEXT=5 DATERECTEXT=6 DESCTEXT=7 JOBNOTEXT=3 SERNOTEXT=8 SERVICETEXT=9 Text_1_1_1__1=8"},
        New Object() {"Lead", "lead", False, "BARCODE=3 LEADNOTEXT=3"},
        New Object() {"Serial", "serial", False, "BARCODE_1=3 BARMODNOTEXT=4 BARSERNOTEXT=3 MODNOTEXT=4 SERNOTEXT=3"}}

    <Fact>
    Public Sub StartWithoutCommandLineLogsStartAndEndOnly()
        Dim folder As String = Run("", "LabelWriter 450")
        Assert.Matches("^\S+ \S+ : App started\n\S+ \S+ : App ended\n$", Log(folder))
        Assert.Empty(Printed(folder))
    End Sub

    <Theory, MemberData(NameOf(LabelTypes))>
    Public Sub PrintsEachObjectFromItsIndex(type As String, errorName As String, logsLine As Boolean, objects As String)
        Dim folder As String = Run(CommandLine(type, LastIndex(objects)), "First:offline;LabelWriter 450;Last:offline")
        Assert.Contains(" : Label call: " + type + vbLf, Log(folder))
        Assert.Equal({"LabelWriter 450 1.label"}, Printed(folder))
        Dim label As Dictionary(Of String, String) = PrintedObjects(Path.Combine(folder, "printed", "LabelWriter 450 1.label"))
        Assert.Equal(objects.Split(" "c).ToDictionary(Function(pair) pair.Split("="c)(0), Function(pair) FieldValue(Val(pair.Split("="c)(1)))), label)
    End Sub

    <Theory, MemberData(NameOf(LabelTypes))>
    Public Sub TooFewFieldsLogsTheLabelsErrorAndPrintsNothing(type As String, errorName As String, logsLine As Boolean, objects As String)
        Dim folder As String = Run(CommandLine(type, LastIndex(objects) - 1), "LabelWriter 450")
        Dim text As String = Log(folder)
        Assert.Contains(" : =========== Error " + errorName + " label printing ============" + vbLf, text)
        Assert.Equal(logsLine, text.Contains(" : Error on line "))
        Assert.Contains(" : App ended", text)
        Assert.Empty(Printed(folder))
    End Sub

    <Fact>
    Public Sub PrinterChoice()
        ' Of several printers, the last connected one.
        Assert.Equal({"Second 1.label"}, Printed(Run(CommandLine("Lead", 3), "First;Second;Third:offline")))
        ' With none connected, the first listed.
        Assert.Equal({"First 1.label"}, Printed(Run(CommandLine("Lead", 3), "First:offline;Second:offline")))
        ' With no printer at all, nothing.
        Dim folder As String = Run(CommandLine("Lead", 3), "")
        Assert.Contains(" : =========== Error lead label printing ============", Log(folder))
        Assert.Empty(Printed(folder))
    End Sub

    <Fact>
    Public Sub UnmatchedTypeLogsOnlyTheCallLine()
        Dim folder As String = Run("Lead.label,Leads,,v3", "LabelWriter 450")
        Assert.Matches("^\S+ \S+ : App started\n\S+ \S+ : Label call: Leads\n\S+ \S+ : App ended\n$", Log(folder))
        Assert.Empty(Printed(folder))
    End Sub

    <Fact>
    Public Sub MissingTemplateLogsTheSelectCaseError()
        Dim folder As String = Run("Missing.label,Lead", "LabelWriter 450")
        Assert.Contains(" : =========== Error occurred during select case parameters ============", Log(folder))
        Assert.Empty(Printed(folder))
    End Sub

    <Fact>
    Public Sub PrintButtonPrintsTheSampleAddressLabel()
        Dim folder As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(folder, "c:", "procal", "labels"))
        File.Copy(Path.Combine(BinFolder, "labels", "Address.label"), Path.Combine(folder, "c:", "procal", "labels", "address label.label"))
        Dim workingFolder As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = folder
            Environment.SetEnvironmentVariable("DYMO_PRINTERS", "Desk Printer")
            Environment.SetEnvironmentVariable("DYMO_OUTPUT", Path.Combine(folder, "printed"))
            Using form As New Form1()
                Dim button As Button = form.Controls.OfType(Of Button)().Single()
                GetType(Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty})
            End Using
        Finally
            Environment.CurrentDirectory = workingFolder
            Environment.SetEnvironmentVariable("DYMO_PRINTERS", Nothing)
            Environment.SetEnvironmentVariable("DYMO_OUTPUT", Nothing)
        End Try
        Assert.Equal(New Dictionary(Of String, String) From {
            {"ADD1_TEXT", "Example Co Software Test"}, {"ADD2_TEXT", "1 Software Street"}, {"ADD3_TEXT", "Software Town"},
            {"ADD4_TEXT", "Software County"}, {"ADD5_TEXT", "Software PostCode"}, {"COMPANY_TEXT", "Example Co Software Test"},
            {"CONTACT_TEXT", "Sam Sample"}, {"TELTEXT", "01234567890"}}, PrintedObjects(Path.Combine(folder, "printed", "Desk Printer 1.label")))
    End Sub

    ' A distinct value for each index, every other one holding a space; index 0 means none.
    Private Shared Function FieldValue(index As Integer) As String
        If index = 0 Then Return ""
        Return If(index Mod 2 = 0, "v" & index, "value " & index)
    End Function

    Private Shared Function LastIndex(objects As String) As Integer
        Return objects.Split(" "c).Max(Function(pair) CInt(Val(pair.Split("="c)(1))))
    End Function

    ' The type's shipped template, the type, then a value for each index from 2 to lastIndex.
    Private Shared Function CommandLine(type As String, lastIndex As Integer) As String
        Return type + ".label," + type + "," + String.Join(",", Enumerable.Range(2, lastIndex - 1).Select(AddressOf FieldValue))
    End Function

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "EvdaDor.Tests", Guid.NewGuid().ToString())).FullName
    End Function

    ''' <summary>
    ''' Starts EvdaDor.exe under Mono with the command line passed unquoted, in a fresh working
    ''' folder that holds the shipped templates, and waits for it to end. Returns that folder.
    ''' </summary>
    Private Shared Function Run(commandLine As String, printers As String) As String
        Dim folder As String = NewFolder()
        For Each template As String In Directory.GetFiles(Path.Combine(BinFolder, "labels"))
            File.Copy(template, Path.Combine(folder, Path.GetFileName(template)))
        Next
        Dim start As New ProcessStartInfo("mono", """" + Path.Combine(BinFolder, "EvdaDor.exe") + """ " + commandLine) With {
            .UseShellExecute = False, .WorkingDirectory = folder}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("DYMO_PRINTERS") = printers
        start.EnvironmentVariables("DYMO_OUTPUT") = Path.Combine(folder, "printed")
        Using program As Process = Process.Start(start)
            Assert.True(program.WaitForExit(60000), "EvdaDor did not end by itself")
        End Using
        Return folder
    End Function

    Private Shared Function Log(folder As String) As String
        Return File.ReadAllText(Directory.GetFiles(Path.Combine(folder, "Dymo Log Files")).Single())
    End Function

    Private Shared Function Printed(folder As String) As String()
        If Not Directory.Exists(Path.Combine(folder, "printed")) Then Return {}
        Return Directory.GetFiles(Path.Combine(folder, "printed")).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name).ToArray()
    End Function

    ' The objects of a printed label file, by name.
    Private Shared Function PrintedObjects(file As String) As Dictionary(Of String, String)
        Return XDocument.Load(file).Descendants("Name").ToDictionary(Function(name) name.Value, Function(name) name.Parent.Element("Text").Value)
    End Function
End Class
