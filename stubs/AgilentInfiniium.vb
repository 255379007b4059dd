' Stand-in for the oscilloscope's driver in simulation mode, with only the members Module1 calls.
' No instrument is reached: INFINIIUM_SIM_WAVEFORM and INFINIIUM_SIM_ERRORS (see README) stand for it.
Namespace Agilent.AgilentInfiniium.Interop
    Public Interface IAgilentInfiniiumMeasurement
        Sub ReadWaveform(ByVal MaxTimeMilliseconds As Integer, ByRef WaveformArray As Double(), ByRef InitialX As Double, ByRef XIncrement As Double)
    End Interface

    Public Class AgilentInfiniium
        Implements IIviDriver, IIviDriverUtility

        Private errors As New Queue(Of String())
        Public ReadOnly Property Identity As New DriverIdentity
        Public ReadOnly Property Measurements As New MeasurementCollection
        Public ReadOnly Property Utility As IIviDriverUtility = Me Implements IIviDriver.Utility
        Public Property Initialized As Boolean

        Public Sub Initialize(ByVal ResourceName As String, ByVal IdQuery As Boolean, ByVal Reset As Boolean, ByVal OptionString As String)
            Dim simulate As Boolean = OptionString.Split(","c).Any(Function(pair) pair.Replace(" ", "").ToLower() = "simulate=true")
            ' The real driver connects to the instrument at ResourceName when simulation is off,
            ' but this stub throws instead.
            If Not simulate Then Throw New InvalidOperationException("The stand-in only simulates: set Simulate=true")

            Dim queued As String = Environment.GetEnvironmentVariable("INFINIIUM_SIM_ERRORS")
            errors = New Queue(Of String())(If(queued, "").Split(";"c, StringSplitOptions.RemoveEmptyEntries).Select(Function(e) e.Split(","c, 2)))
            Initialized = True
        End Sub

        Public Sub Close()
            Initialized = False
        End Sub

        Private Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String) Implements IIviDriverUtility.ErrorQuery
            Dim queuedError() As String = If(errors.Count > 0, errors.Dequeue(), {"0", "No error"})
            ErrorCode = CInt(queuedError(0))
            ErrorMessage = queuedError(1)
        End Sub
    End Class

    Public Class DriverIdentity
        Public ReadOnly Revision As String = "1.0 (stand-in)"
        Public ReadOnly Vendor As String = "Stand-in"
        Public ReadOnly Description As String = "Stand-in driver, simulation only"
        Public ReadOnly InstrumentModel As String = "54815A"
        Public ReadOnly InstrumentFirmwareRevision As String = "Simulated"
    End Class

    Public Class MeasurementCollection
        Public Function Item(ByVal Name As String) As IAgilentInfiniiumMeasurement
            If Name <> "Channel1" Then Throw New ArgumentException("No measurement named " & Name)
            Return New Channel1Measurement()
        End Function
    End Class

    Public Class Channel1Measurement
        Implements IAgilentInfiniiumMeasurement

        Public Sub ReadWaveform(ByVal MaxTimeMilliseconds As Integer, ByRef WaveformArray As Double(), ByRef InitialX As Double, ByRef XIncrement As Double) Implements IAgilentInfiniiumMeasurement.ReadWaveform
            ' Unlike the real driver, the samples come from the file named by
            ' INFINIIUM_SIM_WAVEFORM, MaxTimeMilliseconds is ignored, and InitialX and XIncrement
            ' are fixed values.
            Dim lines() As String = IO.File.ReadAllLines(Environment.GetEnvironmentVariable("INFINIIUM_SIM_WAVEFORM"))
            WaveformArray = Array.ConvertAll(lines, Function(line) Double.Parse(line, Globalization.CultureInfo.InvariantCulture))
            InitialX = 0
            XIncrement = 0.000000001
        End Sub
    End Class
End Namespace
