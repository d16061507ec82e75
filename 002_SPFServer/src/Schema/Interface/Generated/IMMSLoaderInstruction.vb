Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSLoaderInstruction
        Inherits IObject, IInstruction
        ''' <summary>
        ''' TransformRequired comes from IInstruction. Execute is declared again here, since the base
        ''' implements it for both IMMSLoaderInstruction and IInstruction.
        ''' </summary>
        Property RefClass() As String
        Property RefUID() As String
        Property RefName() As String
        Property ContainerName() As String
        Property RefDefUID() As String
        Property RefUID1() As String
        Property RefUID2() As String
        '\\Gets an object from relationship TransactionInstructions
        Function GetTransaction() As IObject
        '\\Gets an object from relationship TransactionInstructions
        Function GetTransaction(ByVal pblnCacheOnly As Boolean) As IObject
        '\\Gets an object from relationship InstructionsForTransform
        Function GetTransform() As ITransform
        '\\Gets an object from relationship InstructionsForTransform
        Function GetTransform(ByVal pblnCacheOnly As Boolean) As ITransform
        Function GetClassForReferenceObject() As IClassDef
        Function GetReferenceObject() As IObject
        Function GetReferenceRelationshipDefinition() As IRelDef
        Function GetReferenceEnd1Object() As IObject
        Function GetReferenceEnd2Object() As IObject
        Shadows Sub Execute()

    End Interface 'IMMSLoaderInstruction
End Namespace
