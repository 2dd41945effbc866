Imports System.Globalization
Imports System.IO
Imports SaveAsEDRDLL

''' <summary>
''' Copies sample inputs into a fresh folder, runs a converter on them the way the host does, and
''' reads back the saved case and the log.
''' </summary>
Public Class CaseFiles
    ''' <summary>
    ''' The GUID gives each instance its own folder under the temp path, so tests running in
    ''' parallel never share files; this class never deletes the folder.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "edrtest-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This holds GenerateEdrFile's return value: the tests expect 0 on success and -1 on failure.
    ''' </summary>
    Public Status As Integer
    Public ErrorMsg As String = ""
    Public Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Sources As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Log As String = ""

    ''' <summary>
    ''' With no samples, only the empty folder is created, and a test can write its own input into
    ''' it.
    ''' </summary>
    Public Sub New(ParamArray samples As String())
        Directory.CreateDirectory(Folder)
        Dim data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        For Each sample As String In samples
            For Each f As String In Directory.GetFiles(data, sample & ".*")
                File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
            Next
        Next
    End Sub

    Public Function Input(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    ''' <summary>Replaces line n (1-based) of a copied input.</summary>
    Public Sub SetLine(name As String, n As Integer, text As String)
        Dim lines As String() = File.ReadAllLines(Input(name))
        ' n is 1-based; an n past the end of the file throws instead of appending a line.
        lines(n - 1) = text
        File.WriteAllLines(Input(name), lines)
    End Sub

    Public Sub Run(input As String)
        Dim inputFile As String = Me.Input(input)
        ' The .edr and .log files share the input's base name, so acx_si.aci gives acx_si.edr and
        ' acx_si.log.
        Dim edr As String = Path.ChangeExtension(inputFile, "edr")
        ' Any extension other than .aci or .sti, such as .xml, goes to the HTRI converter.
        Select Case Path.GetExtension(input)
            Case ".aci" : Status = New CAcxFileConvertor().GenerateEdrFile(inputFile, edr, ErrorMsg)
            Case ".sti" : Status = New CStxFileConvertor().GenerateEdrFile(inputFile, edr, ErrorMsg)
            Case Else : Status = New CHtriFileConvertor().GenerateEdrFile(inputFile, edr, ErrorMsg)
        End Select
        ' A failed run may leave no .edr file; Values then keeps whatever an earlier run on this
        ' instance stored.
        If File.Exists(edr) Then
            ' Skip(1) drops the header line. A line such as "TubeType = 2 source 1" gives Values
            ' "2" and Sources "1", and LastIndexOf splits at the final " source ".
            For Each line As String In File.ReadAllLines(edr).Skip(1)
                Dim eq As Integer = line.IndexOf(" = ")
                Values(line.Substring(0, eq)) = line.Substring(eq + 3, line.LastIndexOf(" source ") - eq - 3)
                Sources(line.Substring(0, eq)) = line.Substring(line.LastIndexOf(" source ") + 8)
            Next
        End If
        ' The log is read on every run, so a run that leaves no log throws here.
        Log = File.ReadAllText(Path.ChangeExtension(inputFile, "log"))
    End Sub

    Public Function Number(id As String) As Double
        ' Invariant culture parses the '.' decimal point whatever the machine's locale; an id that
        ' is absent throws.
        Return Double.Parse(Values(id), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The number of the array's cells that hold a value.</summary>
    Public Function Count(array As String) As Integer
        ' The "(" in the prefix keeps a longer id that starts with the same letters from being
        ' counted.
        Return Values.Keys.Where(Function(k) k.StartsWith(array & "(", StringComparison.OrdinalIgnoreCase)).Count()
    End Function
End Class
