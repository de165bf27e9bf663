Imports CalculationLib
Imports CalculationLib.MatrixAutoFill

' Does the host program's part: creates both plug-ins, prints the explanation tree, and fills one
' matrix cell from the readings given as arguments, each written mix:channel:value.
Module Program
    Sub Main(args As String())
        ' UTF-8 output lets the Cyrillic explanation texts print intact, and False keeps a
        ' byte-order mark out of the stream.
        Console.OutputEncoding = New System.Text.UTF8Encoding(False)
        Dim calculatorPlugin As ICalculator = New Calculator.Calculator()
        ' If the embedded CSV is missing, Load returns Nothing and reading GV_Nodes throws here.
        For Each gv In Calculator.ResultsTree.Load().GV_Nodes
            For Each av In gv.AV_Nodes
                For Each lb In av.Lactobacillus_Nodes
                    For Each bct In lb.Bacteria_Nodes
                        For Each kc1 In bct.KC1_Nodes
                            For Each kc2 In kc1.KC2_Nodes
                                ' Each leaf prints one line, so every distinct six-condition path
                                ' from the CSV appears once, in first-appearance order.
                                Console.WriteLine(String.Join(" / ", gv.Condition, av.Condition, lb.Condition, bct.Condition, kc1.Condition, kc2.Condition, kc2.Explanation1, kc2.Explanation2))
                            Next
                        Next
                    Next
                Next
            Next
        Next

        Dim autoFill As IMatrixAutoFill = New KPlusOne.KPlusOneAutoFill()
        Console.WriteLine("IsForEnumTest: " & autoFill.IsForEnumTest)
        Console.WriteLine("NeedValues: " & String.Join(", ", autoFill.NeedValues))
        Dim readings As New List(Of SourceValue)
        For Each arg In args
            ' For example, "Mix1:FAM:InThreshold" splits into three parts; fewer than three parts
            ' throws below, and parts after the third are ignored.
            Dim parts = arg.Split(":"c)
            Dim reading As New SourceValue With {.MixName = parts(0), .ChannelName = parts(1)}
            ' An empty value part, as in "Mix1:FAM:", leaves Value as Nothing; any other text must
            ' parse as an enum member name or number.
            If parts(2) <> "" Then reading.Value = [Enum].Parse(GetType(ThreasholdResultValue), parts(2))
            readings.Add(reading)
        Next
        Dim result = autoFill.MakeValue(readings)
        Console.WriteLine(String.Join(" / ", result.Value, result.Correctness, result.Text1, result.Text2))
    End Sub
End Module
