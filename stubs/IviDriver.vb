' Stand-in for the generic IVI driver interface, with only the members that Module1 calls.
Namespace Ivi.Driver.Interop
    Public Interface IIviDriver
        ReadOnly Property Utility As IIviDriverUtility
    End Interface

    Public Interface IIviDriverUtility
        Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String)
    End Interface
End Namespace
