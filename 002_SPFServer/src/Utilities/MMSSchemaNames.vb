Namespace Utilities

    ''' <summary>
    ''' Schema names (interface, property and relationship defs) that the schema classes spell
    ''' through MMSCommonUtilities and MMSCADUtilities.
    ''' </summary>
    Partial Public Class MMSCommonUtilities
        Public Const CIMMSFactory As String = "IMMSFactory"
        Public Const CIMMSMachine As String = "IMMSMachine"
        Public Const CIMMSLoaderInstruction As String = "IMMSLoaderInstruction"
        Public Const CMMSFactoryPictureFile As String = "MMSFactoryPictureFile"
        Public Const CMMSMachinePictureFile As String = "MMSMachinePictureFile"
        Public Const CMMSMachineNextCalibration As String = "MMSMachineNextCalibration"
        Public Const CMMSMachinePulseSensor As String = "MMSMachinePulseSensor"
        Public Const CMMSOrgID As String = "MMSOrgID"
        Public Const CMMSExceptionEndTime As String = "MMSExceptionEndTime"
        Public Const CMMSExecuteException As String = "MMSExecuteException"
        Public Const CMMSExecuteIdleEndTime As String = "MMSExecuteIdleEndTime"
        Public Const CMMSExecuteRecordEndTime As String = "MMSExecuteRecordEndTime"
        Public Const CMMSInServiceEndTime As String = "MMSInServiceEndTime"
        Public Const CMMSLoginKindRecordEndTime As String = "MMSLoginKindRecordEndTime"
        Public Const CMMSLoginKindRecordSource As String = "MMSLoginKindRecordSource"
        Public Const CMMSLinkedInSessionID As String = "MMSLinkedInSessionID"
        Public Const CMMSLinkedInUtcOffSet As String = "MMSLinkedInUtcOffSet"
        Public Const CMMSLoaderInstructionType As String = "MMSLoaderInstructionType"
    End Class

    ''' <summary>
    ''' The loader-instruction type of a CAD file insert.
    ''' </summary>
    Partial Public Class MMSCADUtilities
        Public Const CCADFileInsert As String = "CADFileInsert"
    End Class

    ''' <summary>
    ''' Schema names the schema classes spell unqualified (they import this namespace).
    ''' </summary>
    Public Module MMSSchemaNames
        Public Const CIMMSLinkedIn As String = "IMMSLinkedIn"
        Public Const CIMMSOrg As String = "IMMSOrg"
        Public Const CMMSFolderProdDocument As String = "MMSFolderProdDocument"
    End Module

End Namespace
