Imports System.ServiceModel
Imports SPF.Server.Components.Core
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Interface
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Utilities
Imports SPF.Diagnostics

Namespace APIs

    Public Class MMSLockMMSUser

#Region "  Methods  "

        Inherits ServerAPI
        ''' <summary>
        ''' Login name of the user to lock, read from the request's UserName node.
        ''' </summary>
        Private mstrLoginUserName As String

        Protected Overrides Sub OnDeSerialize()

            Dim objXMLHelper As XMLRequestHelper = New XMLRequestHelper
            mstrLoginUserName = objXMLHelper.XMLSelectSingleNodeValue("UserName")

        End Sub

        Protected Overrides Sub OnHandlerBody()

            Try

                Dim userEUser As IObject = Nothing
                ' The query asks for IMMSUser objects whose ISPFLoginUser SPFLoginName property
                ' equals the requested name.
                SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSUser")
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("ISPFLoginUser", "SPFLoginName", mstrLoginUserName)
                Dim colObjects As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()

                If (colObjects.Count > 0) Then
                    Dim objEnumerator As IObjectEnumerator = colObjects.GetEnumerator()
                    While objEnumerator.MoveNext()
                        ' Each result's SPFLoginName display value is checked again for an exact
                        ' match, and the first one that matches is the user that gets locked.
                        If (objEnumerator.Value.Interfaces.Item("ISPFLoginUser").Properties.Item("SPFLoginName").ToDisplayValue() = mstrLoginUserName) Then
                            userEUser = objEnumerator.Value
                            Exit While
                        End If
                    End While
                    objEnumerator = Nothing
                End If

                ' When no exact match is found, nothing changes and no error is raised, so the
                ' request still completes normally.
                If userEUser IsNot Nothing Then
                    ' The property change is made between BeginUpdate and FinishUpdate inside a
                    ' transaction, so it is committed as one unit.
                    SPFRequestContext.Instance.Transaction.Begin()
                    userEUser.BeginUpdate()
                    userEUser.Interfaces.Item("IMMSUser").Properties.Item("MMSUserIsLocked").SetValue(True)
                    userEUser.FinishUpdate()
                    SPFRequestContext.Instance.Transaction.Commit()
                End If

            Catch objException As Exception
                ' Rollback runs only while a transaction is still open, because a failure during
                ' the query happens before Begin and leaves nothing to undo.
                If SPFRequestContext.Instance.Transaction.InTransaction Then
                    SPFRequestContext.Instance.Transaction.Rollback()
                End If
                Tracing.Error(TracingTypes.ServerAPI, objException)
                Throw objException
            End Try

        End Sub

        Protected Overrides Sub OnSerialize()

        End Sub

#End Region ' Methods

    End Class

End Namespace
