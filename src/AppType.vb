''' <summary>The build's kind, held in DomainType; the domain types take 0 to 2.</summary>
Public Enum AppType
    [Private] = 3
    Personal = 4
End Enum
