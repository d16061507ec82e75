' Finds and restores the terminated file links of an MMS routine composition.
' GetTerminatedFileComposition gets the UIDs of terminated files through MMSDBQueryUtilities and
' loads those objects through the request context. It can narrow them with an advanced query on
' name and creation date, then sorts them by creation date. RestoreTerminatedFileRel creates one
' new SPFFileComposition link per chosen file under the composition's configuration and deletes
' the old terminated links. Both paths switch the shared SPFRequestContext to ignore effectivity
' while they query, then set the caller's value back.
Imports System.Collections.Generic
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities


Namespace Utilities

    Public Class MMSProgramFilesUtilities

        Public Sub New()

        End Sub


        ''' <summary>
        ''' Fills the two ByRef outputs only when the composition is not Nothing; otherwise both
        ''' keep the caller's values. pobjRelatedFiles gets the end-1 objects of the
        ''' SPFFileComposition relationships on the composition's end-2 side, and
        ''' pobjTerminatedFiles gets the terminated set.
        ''' </summary>
        Public Sub GetTerminatedFileComposition(ByVal pobjCompositionObject As IObject, ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pstrFileName As String, ByRef pobjRelatedFiles As IObjectDictionary, ByRef pobjTerminatedFiles As IObjectDictionary)

            Dim lobjFileCompositionRels As IRelDictionary = Nothing

            If Not pobjCompositionObject Is Nothing Then

                pobjRelatedFiles = pobjCompositionObject.GetEnd2Relationships().GetRels("SPFFileComposition", False).GetEnd1s()
                pobjTerminatedFiles = GetTerminatedRoutineFiles(pobjCompositionObject.UID)
                ' The filter runs when any of start date, end date or file name is given; when all
                ' three are empty, the unfiltered terminated set is kept. For example, only the
                ' file name "rep*" keeps the terminated files whose local name matches.
                If Not (String.IsNullOrEmpty(pstrStartDate) AndAlso String.IsNullOrEmpty(pstrEndDate) AndAlso String.IsNullOrEmpty(pstrFileName)) Then
                    ' The filtered query finds the routine's files of any effectivity, the current
                    ' ones too. The terminated files it also found are kept.
                    Dim lobjFilteredFiles As IObjectDictionary = GetTerminatedRoutineFiles(pobjCompositionObject, pstrStartDate, pstrEndDate, pstrFileName)
                    Dim lobjMatchingFiles As IObjectDictionary = New ObjectDictionary()
                    ' The intersection is taken by membership in the filtered result, and the
                    ' terminated set keeps its own order until the sort below.
                    For Each lobjFile As IObject In pobjTerminatedFiles
                        If lobjFilteredFiles.Contains(lobjFile) Then lobjMatchingFiles.Add(lobjFile)
                    Next
                    pobjTerminatedFiles = lobjMatchingFiles
                End If

                If (pobjTerminatedFiles IsNot Nothing) AndAlso (pobjTerminatedFiles.Count > 0) Then
                    ' Sorts on the IObject CreationDate property with MMSSortOrder.Descending; an
                    ' empty set is not sorted.
                    Dim lobjClassComparer As New MMSClassComparer("IObject", "CreationDate", MMSSortOrder.Descending)
                    pobjTerminatedFiles.Sort(lobjClassComparer)
                End If

            End If

        End Sub


        ''' <summary>
        ''' Creates links only when the composition is given and the UID list is non-empty; the
        ''' IgnoreEffectivity value read first is written back at the end on every normal exit.
        ''' </summary>
        Public Sub RestoreTerminatedFileRel(ByVal pobjFileComposition As IObject, ByVal pcolFilesUIDs As List(Of String))
            Dim lblnIgnoreEffectivity As Boolean

            lblnIgnoreEffectivity = SPFRequestContext.Instance.IgnoreEffectivity

            If pobjFileComposition IsNot Nothing AndAlso
                pcolFilesUIDs IsNot Nothing AndAlso pcolFilesUIDs.Count > 0 Then

                Dim lobjFiles As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(pcolFilesUIDs), "MMSCore")

                If lobjFiles.Count > 0 Then

                    'Need to set effective date for relationship object by pobjFileComposition effectivity
                    Dim lobjSPFConfigItem As ISPFConfigurationItem = pobjFileComposition.GetConfig()
                    Dim lobjSPFConfig As SPFConfiguration = ContainerDictionary.CreateConfiguration(lobjSPFConfigItem, SPFConfiguration.SPFConfigurationType.Create)
                    SPFRequestContext.Instance.SetCreateConfiguration(lobjSPFConfig)

                    ' Turned on, as in the private query, so that effectivity does not limit the
                    ' relationships read below; the caller's value is restored at the end.
                    SPFRequestContext.Instance.IgnoreEffectivity = True

                    Dim lobjFileCompositionRels As IRelDictionary = lobjFiles.GetEnd1Relationships().GetRels("SPFFileComposition", False)

                    Dim lcolRestoredUIDs As New List(Of String)
                    Dim lobjEnumerator As IObjectEnumerator = CType(lobjFileCompositionRels, IObjectDictionary).GetEnumerator()
                    While lobjEnumerator.MoveNext()
                        Dim lobjRelDictionaryEntry As IObject = lobjEnumerator.Value

                        ' A termination date equal to SPFDate.TerminationDateServerString marks a
                        ' live link, and that link is left alone. Every other link to
                        ' pobjFileComposition is treated as terminated.
                        If lobjRelDictionaryEntry.TerminationDate.ToString() <> SPFDate.TerminationDateServerString AndAlso CType(lobjRelDictionaryEntry, IRel).UID2 = pobjFileComposition.UID Then
                            Dim lobjRel As IRel = CType(lobjRelDictionaryEntry, IRel)
                            Dim lobjFile As IObject = lobjRel.GetEnd1()
                            ' lcolRestoredUIDs stops a file with several terminated links from
                            ' getting more than one new link. With two such links for file F, the
                            ' first creates a link and is then deleted, and the second is only
                            ' deleted.
                            If pcolFilesUIDs.Contains(lobjRel.UID1) AndAlso Not lcolRestoredUIDs.Contains(lobjRel.UID1) Then
                                Dim lobjCreatedRel As IObject = GeneralUtilities.InstantiateRelation("SPFFileComposition", lobjFile, pobjFileComposition, False)
                                lobjCreatedRel.GetClassDefinition().FinishCreate(lobjCreatedRel)
                                lcolRestoredUIDs.Add(lobjRel.UID1)
                            End If

                            ' The link is deleted whether or not its file was in the list. One
                            ' restore therefore removes all terminated links of the fetched files
                            ' to this composition.
                            lobjRelDictionaryEntry.Delete()

                        End If
                    End While
                    lobjEnumerator = Nothing

                End If

            End If

            SPFRequestContext.Instance.IgnoreEffectivity = lblnIgnoreEffectivity

        End Sub


        ''' <summary>
        ''' Builds an advanced query on the shared QueryRequest: MMSFile objects linked to the
        ''' routine through SPFFileComposition in either direction, optionally narrowed by local
        ''' file name and creation date. The query runs with effectivity ignored, and the caller's
        ''' setting is restored afterwards.
        ''' </summary>
        Private Function GetTerminatedRoutineFiles(ByVal pobjRoutine As IObject, ByVal pstrStartDate As String, ByVal pstrEndDate As String, ByVal pstrFileName As String) As IObjectDictionary

            Dim lblnIgnoreEffectivity As Boolean
            lblnIgnoreEffectivity = SPFRequestContext.Instance.IgnoreEffectivity

            SPFRequestContext.Instance.IgnoreEffectivity = True

            SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "ObjDefUID", "MMSFile")

            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("SPFFileComposition", ExpandRelationDirection.Both, "IObject~UID~=~" + pobjRoutine.UID)

            If Not String.IsNullOrEmpty(pstrFileName) Then
                ' A * wildcard is turned into the SQL-style %, so "rep*.txt" is sent as
                ' "rep%.txt"; a name without * is sent unchanged.
                If pstrFileName.Contains("*") Then
                    Dim lstrSQLFileName As String = pstrFileName.Replace("*", "%")
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFFile", "SPFLocalFileName", lstrSQLFileName)
                Else
                    SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFFile", "SPFLocalFileName", pstrFileName)
                End If
            End If

            ' Both dates give "BETWEEN(start AND end)", a start alone gives ">=start" and an end
            ' alone gives "<=end"; with neither, no date condition is added.
            If (Not String.IsNullOrEmpty(pstrStartDate) AndAlso Not String.IsNullOrEmpty(pstrEndDate)) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "BETWEEN(" + pstrStartDate & " AND " & pstrEndDate + ")")
            ElseIf (Not String.IsNullOrEmpty(pstrStartDate)) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", ">=" + pstrStartDate)
            ElseIf (Not String.IsNullOrEmpty(pstrEndDate)) Then
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "CreationDate", "<=" + pstrEndDate)
            End If

            Dim lobjRelatedFiles As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

            SPFRequestContext.Instance.IgnoreEffectivity = lblnIgnoreEffectivity

            Return lobjRelatedFiles

        End Function

        ''' <summary>
        ''' Gets the routine's terminated file UIDs from MMSDBQueryUtilities and loads those objects
        ''' by UID with "MMSCore"; a Nothing or empty UID list yields a new empty dictionary rather
        ''' than Nothing.
        ''' </summary>
        Private Function GetTerminatedRoutineFiles(ByVal pstrRoutineUID As String) As IObjectDictionary

            Dim lobjRelatedFiles As IObjectDictionary = New ObjectDictionary()

            Dim lobjSQLAdapter As MMSDBQueryUtilities = New MMSDBQueryUtilities()
            Dim lstrRelatedFiles As List(Of String) = lobjSQLAdapter.GetTerminatedRoutineFiles(pstrRoutineUID)

            If lstrRelatedFiles IsNot Nothing AndAlso lstrRelatedFiles.Count > 0 Then
                lobjRelatedFiles = SPFRequestContext.Instance.QueryRequest.RunByUIDCollection(ArrayList.Adapter(lstrRelatedFiles), "MMSCore")
            End If

            Return lobjRelatedFiles

        End Function

    End Class

End Namespace
