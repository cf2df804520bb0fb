' Budget12 mode choice in the GL namespace: income statement or balance sheet.
Namespace GL
Public Enum Budget12Mode
    IncomeStatement
    BalanceSheet
End Enum
End Namespace
