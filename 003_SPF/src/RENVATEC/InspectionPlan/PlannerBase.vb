Imports System.Xml.Serialization


Namespace RENVATEC.InspectionPlan
    Public Class RENVATECDimensionTOLERANCE
        ''' <summary>
        ''' Brackets let the reserved word Type serve as the property name.
        ''' </summary>
        Property [type] As String
        Property TOL As RENVATECDimensionTOLERANCE_TOL
        ''' <summary>
        ''' Up to three datum references; any not set stays Nothing.
        ''' </summary>
        Property DAT As RENVATECDatumReference
        Property DAT2 As RENVATECDatumReference
        Property DAT3 As RENVATECDatumReference

    End Class

    Public Class RENVATECDimensionTOLERANCE_TOL
        Property DiameterSymbol As String
        ''' <summary>
        ''' Values are held as text, so any parsing falls to the code that reads them.
        ''' </summary>
        Property value As String
        Property NEGTOL As String
        Property EXTENDLENGTH As String
        Property MaterialModifier As String
        Property MaterialModifier2 As String
    End Class

    Public Class RENVATECDimensionTOLERANCE_SIZE
        Property DiameterSymbol As String
        Property nominal As String
        Property plus_tol As String
        Property minus_tol As String
    End Class

    Public Class RENVATECDatum
        Inherits RENVATECPlannerBase
        Property Name As String
        Property FeatureLabel As String
        Property DatumUID As String
    End Class

    Public Class RENVATECDatumReference
        Property DatumName As String
        Property MaterialModifier As String
        Property DOF As String
    End Class

    Public Class RENVATECPlanner_OVERRIDE
        ''' <summary>
        ''' Brackets let the keyword Default serve as the property name.
        ''' </summary>
        Property [DEFAULT] As String
        Property dtype_number As String
        Property dtype_index As String
        Property value As String
    End Class

    Public Class RENVATECPlanner_WORKPLANE
        Property Axis As String
    End Class

End Namespace
