Imports Torvirio.Lanmelix

''' <summary>
''' Copies of examples/ for the tests that run the pipeline behind its licence check (Main.Run),
''' the run, and the values of its result.
''' </summary>
Friend Module Examples

    ' examples/, beside bin/.
    Friend ReadOnly Folder As String = Path.Combine(Path.GetDirectoryName(GetType(Examples).Assembly.Location), "..", "examples")

    ' A fresh folder holding the given parts of examples/ with their subfolders, changed by the
    ' edits (file under the folder, text, its replacement, ...).
    Friend Function CopyExamples(ByVal parts() As String, ByVal ParamArray edits() As String) As String
        Dim dir As String = StatGenTests.NewDir()
        For Each part As String In parts
            Dim source As String = Path.Combine(Folder, part)
            For Each file As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
                Dim copy As String = Path.Combine(dir, part, file.Substring(source.Length + 1))
                Directory.CreateDirectory(Path.GetDirectoryName(copy))
                IO.File.Copy(file, copy)
            Next
        Next
        For i As Integer = 0 To edits.Length - 1 Step 3
            Dim text As String = File.ReadAllText(Path.Combine(dir, edits(i)))
            Assert.Contains(edits(i + 1), text)
            File.WriteAllText(Path.Combine(dir, edits(i)), text.Replace(edits(i + 1), edits(i + 2)))
        Next
        Return dir
    End Function

    ' Runs the configuration over the input in batch, or interactively, with the console captured
    ' into output.
    Friend Function RunPipeline(ByVal config As String, ByVal input As String, ByRef output As String, _
                                Optional ByVal isBatch As Boolean = True) As Integer
        Dim writer As New StringWriter()
        Dim previous As TextWriter = Console.Out
        Console.SetOut(writer)
        Try
            Return Main.Run(New StartingArguments(config, input, Nothing, Nothing, isBatch))
        Finally
            Console.SetOut(previous)
            output = writer.ToString()
        End Try
    End Function

    ' The values of the nodes the XPath selects, joined by spaces.
    Friend Function Joined(ByVal doc As XmlNode, ByVal xpath As String) As String
        Dim values As New List(Of String)
        For Each node As XmlNode In doc.SelectNodes(xpath)
            values.Add(node.Value)
        Next
        Return String.Join(" ", values)
    End Function

End Module
