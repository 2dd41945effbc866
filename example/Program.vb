' Does the host program's part: picks the converter by the input's pattern, converts the input
' into a case and reports the status and message.
Imports SaveAsEDRDLL

Module Program
    Function Main(args As String()) As Integer
        If args.Length <> 2 Then
            Console.WriteLine("usage: ConvertToEdr.exe <input .aci|.sti|.xml> <output .edr>")
            Return -1
        End If
        Dim inputFile As String = args(0)
        Dim edrFile As String = args(1)
        Dim errorMsg As String = ""
        Dim status As Integer
        Dim name As String = IO.Path.GetFileName(inputFile)

        If name Like GlobalEDR.g_FileExtension_ACX Then
            status = New CAcxFileConvertor().GenerateEdrFile(inputFile, edrFile, errorMsg)
        ElseIf name Like GlobalEDR.g_FileExtension_STX Then
            status = New CStxFileConvertor().GenerateEdrFile(inputFile, edrFile, errorMsg)
        ElseIf name Like GlobalEDR.g_FileExtension_Htri Then
            status = New CHtriFileConvertor().GenerateEdrFile(inputFile, edrFile, errorMsg)
        Else
            status = -1
            errorMsg = "no converter for " & name
        End If

        Console.WriteLine("status: " & status)
        Console.WriteLine("errorMsg: " & errorMsg)
        Return status
    End Function
End Module
