' Stand-in for the engineering-data server: what the commit of a transaction still writes. The server
' writes the objects created in a transaction when it commits, so a value set on a new object after
' its FinishCreate (without BeginUpdate) is kept: the loading of a machine login records the user
' login it belongs to that way (MMSUserLoginUID), and a later run reads it.
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Context

    Friend Module TransactionCreatedValues

        ''' <summary>Writes the values set since their create on the objects the request created (those still stored).</summary>
        Friend Sub WriteValuesSetAfterCreate()
            If Not SPFStore.IsOpen Then Return
            For Each lobjObject As IObject In SPFRequestContext.Instance.NewItemsToSerialize.Cast(Of IObject)().ToList()
                Dim lobjCore As IObjectDefault = IObjectDefault.CoreOf(lobjObject)
                If lobjCore Is Nothing OrElse lobjCore.IsDeletedObj() OrElse String.IsNullOrEmpty(lobjCore.TablePrefix) Then Continue For
                If lobjCore.Properties.Cast(Of IProperty)().Any(Function(p) p.CurrentValue IsNot Nothing AndAlso p.CurrentValue.UpdateState <> PropertyValueUpdateStates.Unchanged) Then
                    SPFStore.Current.Update(lobjCore)
                End If
            Next
        End Sub

    End Module

End Namespace
