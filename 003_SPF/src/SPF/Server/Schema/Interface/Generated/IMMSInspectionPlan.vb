' Describes an inspection plan object built on IObject, with ten read-write String properties for
' planner metadata and four related-object lookups that each return an IObjectDictionary. Every
' lookup has an overload that takes pblnCacheOnly, the same pattern the other generated interfaces
' use.
Option Explicit On
Option Strict On
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSInspectionPlan
		Inherits IObject

#Region "Property Accessors"
    Property MMSPlannerRevision() As String
    Property MMSPlannerUnits() As String
    Property MMSPlannerPlanCreator() As String
    ''' <summary>
    ''' Date-time values such as this one and MMSPlannerCreationDateTime are typed as String, so
    ''' implementers and callers have to agree on how they are parsed or formatted.
    ''' </summary>
    Property MMSPlannerPlanRevisedDateTime() As String
    Property MMSPlannerPlanDocNotes() As String
    Property MMSPlannerWorkinstructions() As String
    Property MMSPlannerReportNotes() As String
    Property MMSPlannerCreationDateTime() As String
    Property MMSPlannerDocumentationNotes() As String
    Property MMSPlannerComments() As String
#End Region

#Region "Method Accessors"
    Function GetFeature() As IObjectDictionary
    Function GetFeature(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
    Function GetDatums() As IObjectDictionary
    Function GetDatums(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
    Function GetDimensiontolerance() As IObjectDictionary
    Function GetDimensiontolerance(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
    Function GetProductrevision() As IObjectDictionary
    Function GetProductrevision(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
#End Region
		
End Interface
End Namespace
