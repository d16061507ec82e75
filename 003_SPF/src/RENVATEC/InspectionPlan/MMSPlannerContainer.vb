' Plain data holders for an inspection plan. MMSPlannerContainer groups a header, comment lines
' and lists of dimensions, datums, features, overrides and work planes. The other classes hold
' header fields and feature geometry. Every value is stored as a string, so no parsing or numeric
' checks happen here.
Namespace RENVATEC.InspectionPlan
Public Class MMSPlannerContainer
    Private mstrFileName As String
    Public PlannerHeader As MMSPlannerPlanHeader
    ''' <summary>
    ''' The list fields are never initialized in this class; they stay Nothing until a caller
    ''' assigns them, so calling Add first would fail.
    ''' </summary>
    Public PlannerComments As List(Of String)
    Public Dimensions As List(Of MMSDimension)
    Public Dimensions_IP As List(Of MMSDimension_IP)
    Public Datums As List(Of MMSDatum)
    Public Features As List(Of MMSFeature)
    Public OVERRIDEList As List(Of MMSPlanner_OVERRIDE)
    Public WORKPLANEList As List(Of MMSPlanner_WORKPLANE)
    Public Property UID As String

    ''' <summary>
    ''' Only the file name is stored; the header, lists and UID are left unset.
    ''' </summary>
    Public Sub New(ByVal pstrFileName As String)
        mstrFileName = pstrFileName
    End Sub
End Class

''' <summary>
''' Flattens the plan header into one string property per field. The prefixes (InspectionPlanInfo,
''' CadInfo, PlanInfo) group fields by their source section, and the date-time fields remain
''' unparsed text.
''' </summary>
Public Class MMSPlannerPlanHeader
    Public Property InspectionPlanInfo_name As String
    Public Property InspectionPlanInfo_revision As String
    Public Property InspectionPlanInfo_units As String
    Public Property CadInfo_id As String
    Public Property CadInfo_name As String
    Public Property CadInfo_revision As String
    Public Property PlanInfo_vendor As String
    Public Property PlanInfo_application As String
    Public Property PlanInfo_version As String
    Public Property PlanCreator As String
    Public Property PlanCreationDateTime As String
    Public Property PlanRevisedDateTime As String
    Public Property PlanPartName As String
    Public Property PlanRevision As String
    Public Property PlanPlanName As String
    Public Property PlanDocumentationNotes As String
    Public Property WorkInstructions As String
    Public Property ReportNotes As String

End Class

''' <summary>
''' Holds the label, UID and CAD pointer as a common shape for plan items.
''' </summary>
Public Class MMSPlannerBase
    Public Property Label As String
    Public Property UID As String
    Public Property CADPointer As String

End Class

''' <summary>
''' Coordinates are kept as text exactly as given, so any numeric conversion is left to the caller.
''' </summary>
Public Class MMSFeaturePoint
    Public Property X As String
    Public Property Y As String
    Public Property Z As String
End Class

''' <summary>
''' I, J and K are the vector components; type is a free-form string with no allowed values enforced
''' here.
''' </summary>
Public Class MMSFeatureVector
    Public Property type As String
    Public Property I As String
    Public Property J As String
    Public Property K As String
End Class

Public Class MMSFeatureCircle
    ''' <summary>
    ''' IN_OUT is a plain string, and no set of allowed values is enforced.
    ''' </summary>
    Public Property IN_OUT As String
    Public Property Diameter As String
End Class
Public Class MMSFeatureCylinder
    Public Property Diameter As String
    Public Property IN_OUT As String
    Public Property Length As String
    Public Property AngleStart As String
    Public Property AngleEnd As String
End Class
Public Class MMSFeatureSphere
    Public Property IN_OUT As String
    Public Property Diameter As String
    Public Property AngleStart As String
    Public Property AngleEnd As String
End Class
Public Class MMSFeatureSLOT
    Public Property IN_OUT As String
    Public Property Width As String
    Public Property Length As String
End Class
''' <summary>
''' The cone uses MINOR_DIAM, MAJOR_DIAM and LENGTH in upper case, unlike the mixed-case names on
''' the other feature classes.
''' </summary>
Public Class MMSFeatureCONE

    Public Property MINOR_DIAM As String
    Public Property MAJOR_DIAM As String
    Public Property LENGTH As String
    Public Property IN_OUT As String
    Public Property Angle As String
    Public Property AngleStart As String
    Public Property AngleEnd As String

End Class
Public Class MMSFeatureELLIPSE
    Public Property Diameter1 As String
    Public Property Diameter2 As String
    Public Property IN_OUT As String

End Class
End Namespace
