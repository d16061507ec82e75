' Stand-in for the engineering-data server: the layers of document masters, revisions and versions
' (a master's revisions are the End 2s of its SPFDocumentRevisions relationships, a revision's versions
' those of its SPFRevisionVersions ones), with the members the project calls. A revision's state
' (SPFRevState) is e1WORKING, e1CURRENT or e1SUPERSEDED: the latest revisions of a master are those not
' superseded; the latest revision and the latest version are the ones created last among them. A
' master deleted or terminated takes its revisions with it, and a revision its versions. A product
' revision (IMMSExternalProductRevision) joining its master after another gets the change's impacted
' items: the previous revision with what the schema's graph DGD_MMSChangeManagementImpactGraph reaches
' from it, handed to its HandleProductChanges when they are any.
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFDocumentMaster layer of a document master.</summary>
    Public Class ISPFDocumentMasterDefault
        Inherits InterfaceBase
        Implements ISPFDocumentMaster

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFDocumentMaster", pblnInstantiateRequiredItems)
        End Sub

        Public Property SPFTitle As String Implements ISPFDocumentMaster.SPFTitle
            Get
                Return GetText("SPFTitle")
            End Get
            Set(value As String)
                Properties.Item("SPFTitle").Value = value
            End Set
        End Property

        ''' <summary>Every revision of the master.</summary>
        Public Function GetDocumentRevisions() As IObjectDictionary Implements ISPFDocumentMaster.GetDocumentRevisions
            Return GetEnd1Relationships().GetRels("SPFDocumentRevisions").GetEnd2s()
        End Function

        ''' <summary>Every revision of the master (the store and the cache are one here).</summary>
        Public Function GetDocumentRevisions(ByVal pblnCacheOnly As Boolean) As IObjectDictionary Implements ISPFDocumentMaster.GetDocumentRevisions
            Return GetDocumentRevisions()
        End Function

        ''' <summary>The revisions not superseded.</summary>
        Public Function GetLatestRevisions() As IObjectDictionary Implements ISPFDocumentMaster.GetLatestRevisions
            Dim lcolLatest As New ObjectDictionary()
            For Each lobjRevision As IObject In GetDocumentRevisions()
                If Not String.Equals(lobjRevision.Properties.Item("SPFRevState", False)?.Value?.ToString(), "e1SUPERSEDED", StringComparison.OrdinalIgnoreCase) Then lcolLatest.Add(lobjRevision)
            Next
            Return lcolLatest
        End Function

        ''' <summary>The latest revision created last (none when every revision is superseded).</summary>
        Public Function GetLatestRevision() As IObjectDictionary Implements ISPFDocumentMaster.GetLatestRevision
            Return LastCreated(GetLatestRevisions())
        End Function

        ''' <summary>The revisions go first.</summary>
        Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
            For Each lobjRevision As IObject In GetDocumentRevisions()
                lobjRevision.Delete()
            Next
            MyBase.OnDelete(e)
        End Sub

        Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
            For Each lobjRevision As IObject In GetDocumentRevisions()
                lobjRevision.Terminate()
            Next
            MyBase.OnTerminate(e)
        End Sub

        ''' <summary>The object of the collection created last, alone in a collection.</summary>
        Friend Shared Function LastCreated(ByVal pcolObjects As IObjectDictionary) As IObjectDictionary
            Dim lobjLast As IObject = Nothing
            For Each lobjObject As IObject In pcolObjects
                If lobjLast Is Nothing OrElse String.CompareOrdinal(lobjObject.CreationDate.ToString(), lobjLast.CreationDate.ToString()) >= 0 Then lobjLast = lobjObject
            Next
            Dim lcolLast As New ObjectDictionary()
            If lobjLast IsNot Nothing Then lcolLast.Add(lobjLast)
            Return lcolLast
        End Function
    End Class

    ''' <summary>The ISPFDocumentRevision layer of a document revision.</summary>
    Public Class ISPFDocumentRevisionDefault
        Inherits InterfaceBase
        Implements ISPFDocumentRevision

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFDocumentRevision", pblnInstantiateRequiredItems)
        End Sub

        Public ReadOnly Property SPFMajorRevision As String Implements ISPFDocumentRevision.SPFMajorRevision
            Get
                Return GetText("SPFMajorRevision")
            End Get
        End Property

        Public ReadOnly Property SPFRevState As String Implements ISPFDocumentRevision.SPFRevState
            Get
                Return GetText("SPFRevState")
            End Get
        End Property

        ''' <summary>The master of the revision (Nothing when it has none).</summary>
        Public Function GetDocumentMaster() As ISPFDocumentMaster Implements ISPFDocumentRevision.GetDocumentMaster
            For Each lobjMaster As IObject In GetEnd2Relationships().GetRels("SPFDocumentRevisions").GetEnd1s()
                Return TryCast(lobjMaster.ToInterface("ISPFDocumentMaster"), ISPFDocumentMaster)
            Next
            Return Nothing
        End Function

        Public Function GetDocumentVersions() As IObjectDictionary Implements ISPFDocumentRevision.GetDocumentVersions
            Return GetEnd1Relationships().GetRels("SPFRevisionVersions").GetEnd2s()
        End Function

        ''' <summary>The versions go first.</summary>
        Public Overrides Sub OnDelete(ByVal e As SuppressibleEventArgs)
            For Each lobjVersion As IObject In GetDocumentVersions()
                lobjVersion.Delete()
            Next
            MyBase.OnDelete(e)
        End Sub

        Public Overrides Sub OnTerminate(ByVal e As SuppressibleEventArgs)
            For Each lobjVersion As IObject In GetDocumentVersions()
                lobjVersion.Terminate()
            Next
            MyBase.OnTerminate(e)
        End Sub

        ''' <summary>A product revision joining its master: the change's impacted items go to its product layer.</summary>
        Public Overrides Sub OnRelationshipAdded(ByVal e As RelEventArgs)
            MyBase.OnRelationshipAdded(e)
            If e.Rel.DefUID <> "SPFDocumentRevisions" OrElse e.Rel.UID2 <> UID Then Return
            Dim lobjProduct As IInterface = Interfaces.Item("IMMSExternalProductRevision", False)
            If lobjProduct Is Nothing Then Return
            Dim lobjPrevious As ISPFDocumentRevision = SPF.Server.Utilities.DocMgmtUtilities.GetPreviousRevisionInConfig(Me, False)
            If lobjPrevious Is Nothing Then Return
            Dim lcolStart As New StructuredObjectCollection()
            lcolStart.Add(lobjPrevious)
            SPFRequestContext.Instance.QueryRequest.AddObjectsToExpand(lcolStart)
            Dim lcolImpact As StructuredObjectCollection = SPFRequestContext.Instance.QueryRequest.RunByExpandGraphDefNew("DGD_MMSChangeManagementImpactGraph", False)
            If lcolImpact.Count = 0 OrElse lcolImpact(0).Children.Count = 0 Then Return
            lobjProduct.GetType().GetMethod("HandleProductChanges").Invoke(lobjProduct, New Object() {lcolImpact(0)})
        End Sub

        ''' <summary>The version of the revision created last.</summary>
        Public Function GetLatestVersion() As IObjectDictionary Implements ISPFDocumentRevision.GetLatestVersion
            Return ISPFDocumentMasterDefault.LastCreated(GetDocumentVersions())
        End Function
    End Class

    ''' <summary>The ISPFDocumentVersion layer of a document version; a version holds files, as the project casts it.</summary>
    Public Class ISPFDocumentVersionDefault
        Inherits InterfaceBase
        Implements ISPFDocumentVersion, ISPFFileComposition

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFDocumentVersion", pblnInstantiateRequiredItems)
        End Sub

        ''' <summary>The revision of the version (Nothing when it has none).</summary>
        Public Function GetDocumentRevision() As ISPFDocumentRevision Implements ISPFDocumentVersion.GetDocumentRevision
            For Each lobjRevision As IObject In GetEnd2Relationships().GetRels("SPFRevisionVersions").GetEnd1s()
                Return TryCast(lobjRevision.ToInterface("ISPFDocumentRevision"), ISPFDocumentRevision)
            Next
            Return Nothing
        End Function

        Public Function GetMaster() As ISPFDocumentMaster Implements ISPFDocumentVersion.GetMaster
            Dim lobjRevision As ISPFDocumentRevision = GetDocumentRevision()
            Return If(lobjRevision Is Nothing, Nothing, lobjRevision.GetDocumentMaster())
        End Function

        ''' <summary>The files of the version (SPFFileComposition, the file at End 1).</summary>
        Public Function GetAllFiles() As IObjectDictionary Implements ISPFDocumentVersion.GetAllFiles, ISPFFileComposition.GetAllFiles
            Return GetEnd2Relationships().GetRels("SPFFileComposition").GetEnd1s()
        End Function

        ''' <summary>The vault of the version's first file.</summary>
        Public Function GetVault() As ISPFVault Implements ISPFFileComposition.GetVault
            Return ISPFFileCompositionDefault.VaultOfFirstFile(GetAllFiles())
        End Function
    End Class

End Namespace
