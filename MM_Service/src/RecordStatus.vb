''' <summary>
''' Results the data helpers return; TRANSACTION_FAILED is their value on failure.
''' </summary>
Public Enum RecordStatus
    TRANSACTION_FAILED = -1
End Enum
