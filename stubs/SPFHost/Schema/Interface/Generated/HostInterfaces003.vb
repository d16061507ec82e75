' Stand-in for the engineering-data server: the server's own schema interfaces as 003 types its code
' with them (document masters, revisions and versions, files, file compositions, class defs and
' configurations), with the members it calls. The rest of each interface is in HostInterfaces.vb.
Imports SPF.Server.Schema.Collections

Namespace SPF.Server.Schema.Interface.Generated

    ''' <summary>A document master: its revisions hang below it, each with its versions.</summary>
    Public Interface ISPFDocumentMaster
        Inherits IObject
        Property SPFTitle As String
        Function GetDocumentRevisions() As IObjectDictionary
        Function GetDocumentRevisions(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetLatestRevision() As IObjectDictionary
        Function GetLatestRevisions() As IObjectDictionary
    End Interface

    Partial Public Interface ISPFDocumentRevision
        ReadOnly Property SPFMajorRevision As String
        ReadOnly Property SPFRevState As String
        Function GetDocumentMaster() As ISPFDocumentMaster
        Function GetLatestVersion() As IObjectDictionary
    End Interface

    Partial Public Interface ISPFDocumentVersion
        Function GetMaster() As ISPFDocumentMaster
    End Interface

    Partial Public Interface ISPFFile
        Sub Download(ByVal pstrTargetFile As String, ByVal pblnKeepCompressed As Boolean)
    End Interface

    ''' <summary>An object that holds files (SPFFileComposition, the file at End1).</summary>
    Public Interface ISPFFileComposition
        Inherits IObject
        Function GetAllFiles() As IObjectDictionary
        Function GetVault() As ISPFVault
    End Interface

    Partial Public Interface IClassDef
        Function GetClassDomains() As IObjectDictionary
    End Interface

    Partial Public Interface ISPFConfigurationItem
        Function GetSchedulerString() As String
    End Interface

End Namespace
