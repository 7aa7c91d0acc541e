Option Explicit On
Option Strict On

Namespace Log
''' <summary>
''' Values equal System.Diagnostics.EventLogEntryType (Error 1, Warning 2, Information 4,
''' SuccessAudit 8, FailureAudit 16), so CType between the two keeps the meaning. None = 0 and
''' Other have no counterpart there. The enum is not marked Flags.
''' </summary>
Public Enum MyEventLogEntryType
    None = 0

    ''' <summary>
    ''' An error event. This indicates a significant problem the user should know about; usually a loss of functionality or data.
    ''' </summary>
    [Error] = &H1

    ''' <summary>
    ''' A warning event. This indicates a problem that is not immediately significant, but that may signify conditions that could cause future problems.
    ''' </summary>
    Warning = &H2

    ''' <summary>
    ''' An information event. This indicates a significant, successful operation.
    ''' </summary>
    Information = &H4

    ''' <summary>
    ''' A security audit success event. For example, "Successful Login" could be an audit event about security. These events can be viewed in the event log.
    ''' </summary>
    SuccessAudit = &H8

    ''' <summary>
    ''' A security audit failure event. For example, a failed attempt to open a file would be a failure audit event about security.
    ''' </summary>
    FailureAudit = &H10

    ''' <summary>
    ''' An entry of another kind, for example the start and the exit of a program.
    ''' </summary>
    Other = &H20

End Enum
End Namespace
