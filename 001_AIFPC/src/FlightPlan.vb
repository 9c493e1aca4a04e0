''' <summary>
''' A flight plan line as CompileFP reads it, kept for the sector passes.
''' </summary>
Public Class FlightPlan
    Public ACNum As String
    Public Reg As String
    Public Percent As String
    Public Repeat As String
    Public IFR As String
    Public Legs As List(Of FlightLeg)
End Class

''' <summary>
''' One leg of a flight plan line, with its times as written (or renumbered) in the text.
''' </summary>
Public Class FlightLeg
    Public DeptTime As String
    Public ArrTime As String
    Public FlightLevel As String
    Public UseFN As String
    Public FlightNumber As String
    Public EndICAO As String
End Class
