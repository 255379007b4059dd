Imports System

Module Module1
    Sub Main()
        Dim agInfiniium As New Agilent.AgilentInfiniium.Interop.AgilentInfiniium()
        Dim agInfiniiumMeas As Agilent.AgilentInfiniium.Interop.IAgilentInfiniiumMeasurement

        ' Initialize the driver -- QueryInstrStatus must be True, check the help file for the full description
        '    The initial options string may be left blank, the default is Simulate=True, DriverSetup=Model=54815A
        '
        ' Initialize (ResourceName, IdQuery, Reset, OptionsString)

        Try
            agInfiniium.Initialize("", True, True, "QueryInstrStatus=true, Simulate=true")
            Console.WriteLine("  Driver Initialized")
            Console.WriteLine("Revision:    " & agInfiniium.Identity.Revision)
            Console.WriteLine("Vendor:      " & agInfiniium.Identity.Vendor)
            Console.WriteLine("Description: " & agInfiniium.Identity.Description)
            Console.WriteLine("Model:       " & agInfiniium.Identity.InstrumentModel)
            Console.WriteLine("FirmwareRev: " & agInfiniium.Identity.InstrumentFirmwareRevision)
            Console.WriteLine()

            agInfiniiumMeas = agInfiniium.Measurements.Item("Channel1")

            ' An example showing the a waveform that is setup as an extended type - variant or waveform type
            Dim theWaveformArray() As Double
            Dim theXorigin As Double
            Dim theXIncrement As Double

            Console.WriteLine("Reading waveform...")
            agInfiniiumMeas.ReadWaveform(-1, theWaveformArray, theXorigin, theXIncrement)
            Console.WriteLine("Points: {0}", theWaveformArray.Length)
            Console.WriteLine("First 3 points:")
            ' Indexes 0 to 2 without checking the length, so a waveform with fewer than three
            ' points raises an exception that the Catch reports.
            For x As Integer = 0 To 2
                Console.WriteLine("  {0}", theWaveformArray(x))
            Next

            ReadInstruemtError(agInfiniium)

        Catch ex As Exception
            Console.WriteLine()
            Console.WriteLine("Exception Error:")
            Console.WriteLine("  " + ex.Message)
        End Try

        ' Close the Driver
        If agInfiniium.Initialized Then
            ' Reached whether or not the Try raised an exception. The Initialized check skips
            ' Close when Initialize itself failed.
            agInfiniium.Close()
            Console.WriteLine("  Driver Closed")
        End If

        Console.WriteLine()
        Console.Write("Done - Press Enter to Exit ")
        Console.ReadLine()
    End Sub

    ''' <summary>
    ''' Uses only the Utility members of the generic IVI driver interface.
    ''' </summary>
    Sub ReadInstruemtError(ByVal agDrvr As Ivi.Driver.Interop.IIviDriver)
        ' Seeded with a nonzero value so the loop body runs at least once. ErrorQuery overwrites
        ' it on each pass, and a returned code of 0 ends the loop.
        Dim errCode As Object = 999
        Dim errMessage As Object = Nothing

        Console.WriteLine()

        While (errCode <> 0)
            agDrvr.Utility.ErrorQuery(errCode, errMessage)
            Console.WriteLine("ErrorQuery: {0}, {1}", errCode, errMessage)
        End While
    End Sub
End Module
