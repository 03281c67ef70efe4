''' <summary>
''' One orchestration of a server's catalogue; inputs and outputs hold JSON array text.
''' </summary>
Public Structure OrchestrationInfo
    Public name As String
    Public desc As String
    Public udoGroup As String
    Public category As String
    Public inputFormat As String
    Public inputs As String
    Public outputs As String
End Structure
