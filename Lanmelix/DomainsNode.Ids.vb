''' <summary>
''' The message ids the domains node writes to the log.
''' </summary>
Partial Public Class DomainsNode

    Public Enum MessageId
        SchemaError
        KeyEmpty
        KeyDuplicated
        WrongGuid
        GuidDuplicated
        WrongIdBlock
        TobisFixed
        GuidFixed
        GuidCleared
        IdBlockCanNotBeFixed
        IdBlockFixed
        SubmitToAlterTobis
        ObjectSkipped
    End Enum

End Class
