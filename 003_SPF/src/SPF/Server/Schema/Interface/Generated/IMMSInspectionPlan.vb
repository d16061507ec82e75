Option Explicit On
Option Strict On
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSInspectionPlan
		Inherits IObject

#Region "Property Accessors"
    Property RENVATECPlannerRevision() As String
    Property RENVATECPlannerUnits() As String
    Property RENVATECPlannerPlanCreator() As String
    ''' <summary>
    ''' Date and time values are typed as String, so this contract fixes no format; callers must
    ''' parse and compare them themselves.
    ''' </summary>
    Property RENVATECPlannerPlanRevisedDateTime() As String
    Property RENVATECPlannerPlanDocNotes() As String
    Property RENVATECPlannerWorkinstructions() As String
    Property RENVATECPlannerReportNotes() As String
    Property RENVATECPlannerCreationDateTime() As String
    Property RENVATECPlannerDocumentationNotes() As String
    Property RENVATECPlannerComments() As String
#End Region

#Region "Method Accessors"
    ''' <summary>
    ''' Each relation has two overloads; the one taking pblnCacheOnly passes that flag through, the
    ''' other leaves the choice to the implementation.
    ''' </summary>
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
