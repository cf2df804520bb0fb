''' <summary>
''' Preset Source values for creating or updating tickets
''' </summary>
Public Enum FresdeskTicketSource
    Email = 1
    Portal = 2
    Phone = 3
    Chat = 7
    Mobihelp = 8
    FeedbackWidget = 9
    OutboundEmail = 10
End Enum
''' <summary>
''' Preset Status values for creating or updating tickets
''' </summary>
Public Enum FresdeskTicketStatus
    Open = 2
    Pending = 3
    Resolved = 4
    Closed = 5
End Enum
''' <summary>
''' Preset Priority values for creating or updating tickets
''' </summary>
Public Enum FresdeskTicketPriority
    Low = 1
    Medium = 2
    High = 3
    Urgent = 4
End Enum
