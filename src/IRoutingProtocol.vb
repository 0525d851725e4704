''' <summary>
''' Named routing protocol contract: emits command lines, clones itself, summarizes for GRE.
''' </summary>
Public Interface IRoutingProtocol
    Property ProtocolName As String
    Function GetCommands(ByVal thisItem As Object) As ArrayList
    Function Clone() As IRoutingProtocol
    Function GetSummaryForGRE() As List(Of String)

End Interface
