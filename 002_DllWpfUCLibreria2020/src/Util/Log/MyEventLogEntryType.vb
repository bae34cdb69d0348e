' Log severities, numbered like System.Diagnostics.EventLogEntryType's members.
Namespace Util.Log
Public Enum MyEventLogEntryType
    [Error] = 1
    FailureAudit = 16
    Information = 4
    SuccessAudit = 8
    Warning = 2
End Enum
End Namespace
