''' <summary>
''' Runs Module1.Main against the simulated driver and checks its console output. Before Main
''' starts, RunMain writes the samples to a temporary file and sets the environment variables the
''' stub reads. It also captures console output and gives console input one line break. With four
''' points and two queued errors, the output lists three values, both errors, then code 0. With two
''' points it reports an exception and no ErrorQuery, and both tests expect the driver closed.
''' </summary>
Public Class Module1Tests
    Private ReadOnly nl As String = Environment.NewLine

    Private Function RunMain(ByVal waveform As String(), ByVal errors As String) As String
        Dim waveformFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(waveformFile, waveform)
        Environment.SetEnvironmentVariable("INFINIIUM_SIM_WAVEFORM", waveformFile)
        Environment.SetEnvironmentVariable("INFINIIUM_SIM_ERRORS", errors)
        Dim output As New IO.StringWriter()
        Console.SetOut(output)
        Console.SetIn(New IO.StringReader(nl))
        VB_Example1.Module1.Main()
        IO.File.Delete(waveformFile)
        Return output.ToString()
    End Function

    <Fact>
    Sub PrintsWaveformAndErrorQueueThenCloses()
        Dim text As String = RunMain({"1.5", "-2", "3", "4"}, "-113,Undefined header;-222,Data out of range")
        Assert.Contains("Model:       54815A", text)
        Assert.Contains("Points: 4" & nl & "First 3 points:" & nl & "  1.5" & nl & "  -2" & nl & "  3" & nl, text)
        Assert.Contains("ErrorQuery: -113, Undefined header" & nl & "ErrorQuery: -222, Data out of range" & nl & "ErrorQuery: 0, No error" & nl, text)
        Assert.Contains("Driver Closed", text)
    End Sub

    <Fact>
    Sub ShortWaveformIsReportedAndDriverStillCloses()
        Dim text As String = RunMain({"1", "2"}, Nothing)
        Assert.Contains("Exception Error:", text)
        Assert.DoesNotContain("ErrorQuery", text)
        Assert.Contains("Driver Closed", text)
    End Sub
End Class
