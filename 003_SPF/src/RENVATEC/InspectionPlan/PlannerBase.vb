' Plain property holders describe inspection-plan tolerances, datums, datum references, overrides
' and workplanes, with every value kept as a String and no checking or conversion done here.
Imports System.Xml.Serialization


Namespace RENVATEC.InspectionPlan
    ''' <summary>
    ''' A tolerance pairs one TOL zone with up to three datum references, DAT then DAT2 then DAT3;
    ''' any reference never set stays Nothing.
    ''' </summary>
    Public Class MMSDimensionTOLERANCE
        ''' <summary>
        ''' Brackets let the VB keyword serve as a property name, as with DEFAULT below.
        ''' </summary>
        Property [type] As String
        Property TOL As MMSDimensionTOLERANCE_TOL
        Property DAT As MMSDatumReference
        Property DAT2 As MMSDatumReference
        Property DAT3 As MMSDatumReference

    End Class

    Public Class MMSDimensionTOLERANCE_TOL
        Property DiameterSymbol As String
        Property value As String
        Property NEGTOL As String
        Property EXTENDLENGTH As String
        Property MaterialModifier As String
        Property MaterialModifier2 As String
    End Class

    Public Class MMSDimensionTOLERANCE_SIZE
        Property DiameterSymbol As String
        Property nominal As String
        Property plus_tol As String
        Property minus_tol As String
    End Class

    ''' <summary>
    ''' Adds a name, feature label and UID to whatever it inherits.
    ''' </summary>
    Public Class MMSDatum
        Inherits MMSPlannerBase
        Property Name As String
        Property FeatureLabel As String
        Property DatumUID As String
    End Class

    Public Class MMSDatumReference
        Property DatumName As String
        Property MaterialModifier As String
        Property DOF As String
    End Class

    Public Class MMSPlanner_OVERRIDE
        Property [DEFAULT] As String
        Property dtype_number As String
        Property dtype_index As String
        Property value As String
    End Class

    Public Class MMSPlanner_WORKPLANE
        Property Axis As String
    End Class

End Namespace
