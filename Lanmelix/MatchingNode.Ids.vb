''' <summary>
''' The message ids the matching node writes to the log, the events its Actions section configures,
''' and the condition kinds of its database searches.
''' </summary>
Partial Public Class MatchingNode

    Public Enum MessageId
        NoConfigSection
        MatchByFields
        ObjectSkipped
        BadParent
        GUIDDuplicatedInDB
        DuplicatedKeysInDB
        WrongKey
        ObjectAlreadyMatched
        WrongCommit
        Debug
        ActionEnd
    End Enum

    ''' <summary>
    ''' The names are the Event/@Id values of the node's Actions section.
    ''' </summary>
    Public Enum EventId
        BadParent
        DuplicatedGuidInDB
        DuplicatedKeysInDB
        WrongKey
        ObjectAlreadyMatched
    End Enum

    ''' <summary>
    ''' EqualOp finds the objects whose field equals the value; SetOp, given an empty value, finds
    ''' every object whose field is set.
    ''' </summary>
    Public Enum ConditionType
        EqualOp = Hdoc.BopEQ
        SetOp = Hdoc.BopNotEQ
    End Enum

End Class
