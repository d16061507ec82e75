' Before a file composition update is applied, marks it SPFDoNotRevault in two cases. The first is
' when it carries IMMSInspectionPlan, IMMSProgram or IMMSProdDocument. The second is when its
' ISPFDocumentVersion revision carries IMMSExternalProductRevision. The base update then runs with
' that flag set.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model


Namespace Schema.Interface.Default
    Public Class ISPFFileCompositionDefault1
        Inherits ISPFFileCompositionDefault


#Region "ISPFFileComposition"

#Region "Constructors"
        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New(pblnInstantiateRequiredItems)
        End Sub
#End Region

#Region "Overrides"

        Public Overrides Sub OnUpdate(ByVal e As UpdateEventArgs)
            Dim blnDoNotRevault As Boolean = False

            'set SPFDoNotRevault flag if file is linked to prod document
            If (Me.Interfaces.Contains("IMMSInspectionPlan") OrElse Me.Interfaces.Contains("IMMSProgram")) OrElse Me.Interfaces.Contains("IMMSProdDocument") Then
                blnDoNotRevault = True
            ElseIf Me.Interfaces.Contains("ISPFDesignDocVersion") AndAlso Me.Interfaces.Contains("ISPFDocumentVersion") Then
                Dim objDesignDocVersion As ISPFDocumentVersion = CType(Interfaces("ISPFDocumentVersion"), ISPFDocumentVersion)
                ' A version without a revision leaves the flag as it was.
                Dim objDocumentRevision As ISPFDocumentRevision = objDesignDocVersion.GetDocumentRevision()
                If objDocumentRevision IsNot Nothing AndAlso objDocumentRevision.Interfaces.Contains("IMMSExternalProductRevision") Then
                    blnDoNotRevault = True
                End If
            End If

            ' The flag is only ever switched on here; an update that matches neither case leaves
            ' any value already set unchanged.
            If blnDoNotRevault Then
                MyBase.SPFDoNotRevault = True
            End If

            MyBase.OnUpdate(e)
        End Sub

#End Region

#End Region
    End Class
End Namespace
