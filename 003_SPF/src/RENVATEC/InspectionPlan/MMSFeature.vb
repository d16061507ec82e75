' Plain data classes describe inspection-plan features and dimensions, mostly as string properties
' plus nested detail objects. MMSFeature and MMSDimension each carry an identifier, a type string
' and optional sub-objects for each shape or dimension kind. Only the scan classes hold logic:
' MMSFeatureSCAN joins its points' strings with semicolons, and each MMSFeatureScanPoint builds
' its own string from a point and a vector.
Imports RENVATEC.InspectionPlan
Imports SPFCommon.Common
Imports SPFCommon.Validations
Imports Common.DataAccessLayer
Imports MMS

Imports SPFServerModuleAppLayer

Namespace RENVATEC.InspectionPlan
Public Class MMSFeaturePOLYGON
    Public Property Diameter As String
    Public Property Sides As String
    Public Property IN_OUT As String
End Class
Public Class MMSFeatureSCAN
    Public Property Spacing As String

    Public Property ScanPoints As List(Of MMSFeatureScanPoint)


    ''' <summary>
    ''' Builds the scan's text by appending each point's string with a semicolon only once something
    ''' is already collected. For example, "1,2,3,0,0,1" and "4,5,6" give "1,2,3,0,0,1;4,5,6". A
    ''' Nothing or empty list gives an empty string, and a point whose string is empty adds nothing
    ''' while the result is still empty.
    ''' </summary>
    Public Function ScanPointsString() As String
        Dim pointsString As String = String.Empty


        If ScanPoints IsNot Nothing AndAlso ScanPoints.Count > 0 Then
            For Each scanpoint In ScanPoints
                If String.IsNullOrEmpty(pointsString) Then
                    pointsString = scanpoint.ScanPointString
                Else
                    pointsString += ";" + scanpoint.ScanPointString
                End If
            Next scanpoint

        End If
        Return pointsString
    End Function

End Class

Public Class MMSFeatureScanPoint


    Public Property Point As MMSFeaturePoint
    Public Property Vector As MMSFeatureVector

    ''' <summary>
    ''' Writes X,Y,Z and then I,J,K as one comma-separated string. If there is no point but there is
    ''' a vector, a leading ",,," keeps the vector in fields four to six, so a vector of 0,0,1 alone
    ''' gives ",,,0,0,1". With neither, the result is empty.
    ''' </summary>
    Public Function ScanPointString() As String
        Dim pointString As String = String.Empty

        If Me.Point IsNot Nothing Then
            pointString = Me.Point.X + "," + Me.Point.Y + "," + Me.Point.Z
        End If

        If Me.Vector IsNot Nothing Then
            If String.IsNullOrEmpty(pointString) Then
                pointString += ",,," + Me.Vector.I + "," + Me.Vector.J + "," + Me.Vector.K
            Else
                pointString += "," + Me.Vector.I + "," + Me.Vector.J + "," + Me.Vector.K
            End If
        End If

        Return pointString

    End Function

End Class
Public Class MMSFeatureGeneric

    Public Property FeatureType As String
    Public Property diameter As String
    Public Property length As String
    Public Property angle As String

End Class
Public Class MMSFeatureLine
    Public Property Length As String
End Class

Public Class MMSFeature
    Inherits MMSPlannerBase

    Public Property Type As String
    Public Property FeatureUID As String
    ''' <summary>
    ''' Point1 and Vector1 are created along with the feature, while the second and third points and
    ''' vectors start as Nothing until assigned.
    ''' </summary>
    Public Property Point1 As New MMSFeaturePoint
    Public Property Point2 As MMSFeaturePoint
    Public Property Point3 As MMSFeaturePoint

    Public Property Vector1 As New MMSFeatureVector
    Public Property Vector2 As MMSFeatureVector
    Public Property Vector3 As MMSFeatureVector

    ''' <summary>
    ''' Each shape-specific detail object starts as Nothing, and nothing in this class links them to
    ''' Type.
    ''' </summary>
    Public Property LINE As MMSFeatureLine
    Public Property CIRCLE As MMSFeatureCircle
    Public Property CYLINDER As MMSFeatureCylinder
    Public Property SPHERE As MMSFeatureSphere
    Public Property SLOT As MMSFeatureSLOT
    Public Property CONE As MMSFeatureCONE
    Public Property ELLIPSE As MMSFeatureELLIPSE
    Public Property POLYGON As MMSFeaturePOLYGON
    Public Property GAPWidth As String
    Public Property SCAN As MMSFeatureSCAN
    ''' <summary>
    ''' FEATURESET starts as Nothing and has to be assigned before items are added.
    ''' </summary>
    Public Property FEATURESET As List(Of String)
    Public Property Generic As MMSFeatureGeneric

End Class


Public Class MMSDimension
    Inherits MMSPlannerBase

    Public Property DimensionType As String
    Public Property DimensionUID As String

    Public Property plus_tol As String
    Public Property minus_tol As String
    ''' <summary>
    ''' Up to four features are referenced by their string ids, and unused slots stay Nothing.
    ''' </summary>
    Public Property FeatureId1 As String
    Public Property FeatureId2 As String
    Public Property FeatureId3 As String
    Public Property FeatureId4 As String

    Public Property DISTANCE As MMSDimension_DISTANCE
    Public Property ANGLE As MMSDimension_ANGLE
    Public Property LOCATION As MMSDimension_LOCATION
    ''' <summary>
    ''' The ARITY slot uses the MMSDimension_ALITY type, which carries diameter and material
    ''' modifiers and datum references.
    ''' </summary>
    Public Property ARITY As MMSDimension_ALITY


End Class

Public Class MMSDimension_DISTANCE


    Public Property RadiusType As String
    Public Property type As String
    Public Property Relationship As String
    Public Property Axis As String
    Public Property DiameterSymbol As String
    Public Property MaterialModifier As String
End Class
Public Class MMSDimension_ANGLE

    Public Property type As String
    Public Property Relationship As String
End Class
Public Class MMSDimension_LOCATION

    Public Property location_type As String
    Public Property AdditionalAxis As String

End Class
Public Class MMSDimension_ALITY
    Public Property DiameterSymbol As String
    Public Property MaterialModifier As String
    ''' <summary>
    ''' Up to three datum references are held, each starting as Nothing.
    ''' </summary>
    Public Property DatumReference1 As MMSDatumReference
    Public Property DatumReference2 As MMSDatumReference
    Public Property DatumReference3 As MMSDatumReference
End Class


''' <summary>
''' Holds a type, two tolerance slots, a size entry, free text and a list of feature labels that
''' starts as Nothing.
''' </summary>
Public Class MMSDimension_IP
    Inherits MMSPlannerBase

    Public Property type As String
    Public Property ToleranceType As MMSDimensionTOLERANCE
    Public Property ToleranceType2 As MMSDimensionTOLERANCE
    Public Property SIZE As MMSDimensionTOLERANCE_SIZE
    Public Property text As String
    Public Property FeatureLabels As List(Of String)


End Class

End Namespace
