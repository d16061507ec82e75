' Groups shared enums and one interface: utilization and record kinds, expiration causes,
' notification and activity types, node output types and which query table to read.
Namespace Utilities

    Public Enum UtilizationType
        MachineOnly
        UserOnly
        MachineAndUser
    End Enum

    Public Enum NodeOutputTypes
        Normal
        InternalLoader
    End Enum

    ''' <summary>
    ''' None is declared last, so its implicit value is 10, and a default-initialized variable holds
    ''' LinkedInRecord (0), not None.
    ''' </summary>
    Public Enum UtilizationRecordType
        LinkedInRecord
        LoginRecord
        UserLoginRecord
        MachineLoginRecord
        ExecuteRecord
        GeneralException
        ExecuteException
        ServiceRecord
        ExecuteIdle
        UsingRecord
        None
    End Enum

    Public Enum ExpirationType
        ExpiredScheduler
        ExpiredCacheMachine
        ExpiredCacheUser
        ForcedLogout
        ExpiredForNewLogin
    End Enum

    ''' <summary>
    ''' Implementers fill themselves from a DataRow, expose their activity type, and report their
    ''' time as a string.
    ''' </summary>
    Public Interface IMMSActivityBase

        Sub ConvertFromDataRow(ByVal pobjDataRow As Data.DataRow)
        Property ActivityType As MMSActvityTypes
        Function GetDateTime() As String

    End Interface

    ''' <summary>
    ''' Values start at 1, so a zero-valued default variable matches no named member.
    ''' </summary>
    Public Enum MMSNotificationType
        MMSObjectCreation = 1
        MMSObjectUpdate = 2
        MMSObjectDeletion = 3
        MMSObjectTermination = 4
    End Enum

#Region "Activities"

    Public Enum MMSActvityTypes
        CreatedObject
        CreatedRelation
        TerminatedObject
        TerminatedRelation
        UpdatedValueTerminated
        UpdatedValueCreated
        UserLogin
        UserLogout
        MachineUserLogin
        MachineUserLogout
        MachineStartExecute
        MachineEndExecute
        MachineCreateReport
    End Enum

#End Region

    Public Enum QueryTable
        DATA
        SCHEMA
        BOTH
    End Enum

End Namespace
