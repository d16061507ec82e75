Imports SPF.Common.DataAccessLayer.DataRetrieval
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.DataAccess
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Utilities
Imports SPF.Diagnostics
Imports SPF.Server
Imports System.Xml

Namespace SPF.Server.APIs

    ''' <summary>
    ''' Server API that reads product filter criteria from the request XML, builds one SQL statement
    ''' for live top-line assembly masters, loads the matching objects and writes them to the
    ''' response. OnDeSerialize fills the member fields. OnHandlerBody runs QueryFilteredProducts
    ''' and stores the result in BaseDictionary. OnSerialize reads BaseDictionary. The SQL builder
    ''' reads the fields set during deserialization, so those fields must be populated before the
    ''' handler body runs. The inflate and insert helpers further down build Part/Revision/Product
    ''' XML trees from relationship queries and work on caller-supplied lists and nodes.
    ''' </summary>
    Public Class MMSGetProductsFiltered
        Inherits SPF.Server.Components.Core.APIs.ServerAPI

#Region "Constants and Variables"

        'Input Nodes Defined in Wire Format
        Private Const mstrINPUTNODEPRODUCTID = "ProductID"
        ''' <summary>
        ''' Element names read from the request root. PlantUID, ParticipantUID and CreatedByUser may
        ''' repeat; the others are read as single values.
        ''' </summary>
        Private Const mstrINPUTNODEPRODUCTNAME = "ProductName"
        Private Const mstrINPUTNODECREATEDFROMDATE = "CreatedFromDate"
        Private Const mstrINPUTNODEMMSDATASCOPETYPE = "MMSDataScopeType"
        Private Const mstrINPUTNODEMMSDATAACCESSTYPE = "MMSDataAccessType"
        Private Const mstrINPUTNODEPLANTUID = "PlantUID"
        Private Const mstrINPUTNODECREATEDBYUSER = "CreatedByUser"
        Private Const mstrINPUTNODEPARTICIPANTUID = "ParticipantUID"
        Private Const mstrINPUTNODESERIALIAZEAS = "SerializeAs"
        ''' <summary>
        ''' SerializeAs is upper-cased before this comparison, so "iobject" or "IObject" also
        ''' selects full object serialization.
        ''' </summary>
        Private Const mstrSERIALIZEASIOBJECT = "IOBJECT"

        ''' <summary>
        ''' Name filter. A value containing "*" or "%" is matched with LIKE, otherwise with
        ''' equality, both case-insensitive.
        ''' </summary>
        Private mstrProductName As String = ""
        Private mstrProductID As String = ""
        Private mbIsTopLine As Boolean = True
        ''' <summary>
        ''' Compared as a string against o.CREATIONDATE in the WHERE clause, so its format has to
        ''' order the same way as the stored creation dates.
        ''' </summary>
        Private mstrCreatedFromDate As String
        ''' <summary>
        ''' Scope mode string. Only "OnlyPublicScope", "OnlyPrivateScope" and
        ''' "BothPublicPrivateScope" add a join. Any other value leaves the scope unfiltered.
        ''' </summary>
        Private mstrMMSDataScopeType As String = String.Empty
        ''' <summary>
        ''' Stays Nothing when the request has no PlantUID elements. GetAccessibleScopeList then
        ''' falls back to the login user's accessible factories.
        ''' </summary>
        Private mcolPlantUIDs As List(Of String) = Nothing
        ''' <summary>
        ''' Quoted, parenthesised plant UID list such as ('P1','P2'). It is filled only when the
        ''' scope mode is not OnlyPublicScope, and it is spliced into the private scope subqueries.
        ''' </summary>
        Private mstrScopeList As String = String.Empty
        ''' <summary>
        ''' The same plant UIDs without quotes, e.g. (P1,P2). GetAccessibleScopeList builds it as a
        ''' side effect, and GetUerList uses it in its IN comparison.
        ''' </summary>
        Private mstrScopeListNoQuote As String = String.Empty
        ''' <summary>
        ''' Access mode string, handled like the scope mode. "OnlyPublicAccess", "OnlyPrivateAccess"
        ''' and "BothPublicPrivateAccess" add a join; any other value adds none.
        ''' </summary>
        Private mstrMMSDataAccessType As String = String.Empty
        Private mbUserHasScopeRestriction As Boolean = False
        ''' <summary>
        ''' Role threshold used by GetUerList, which keeps users whose role compares greater than
        ''' this. GetUserInformation overwrites it with the login user's role when that property
        ''' exists.
        ''' </summary>
        Private mstrUserRole As String = "0"
        Private mstrSerializeAs As String = String.Empty
        ''' <summary>
        ''' Quoted participant UID list. It stays empty for OnlyPublicAccess, and that mode's SQL
        ''' never references it.
        ''' </summary>
        Private mstrParticipantList As String = String.Empty
        ''' <summary>
        ''' Nothing unless the request carries ParticipantUID elements. In that case
        ''' GetParticipantList uses these UIDs instead of the requested roles.
        ''' </summary>
        Private mcolParticipantUIDs As List(Of String) = Nothing
        Private mstrCreatedByUsers As String = String.Empty
        ''' <summary>
        ''' Nothing unless the request carries CreatedByUser elements. GetCreatedByUsers turns it
        ''' into an IN list for o.CREATIONUSER.
        ''' </summary>
        Private mcolCreatedByUsers As List(Of String) = Nothing

#End Region

#Region "Properties"

        ''' <summary>
        ''' Exposes the raw SerializeAs request value. OnSerialize compares it case-insensitively
        ''' with IOBJECT.
        ''' </summary>
        Protected Property SerializeAs As String
            Get
                Return mstrSerializeAs
            End Get
            Set(value As String)
                mstrSerializeAs = value
            End Set
        End Property

#End Region

#Region "Functions"

        ''' <summary>
        ''' Reads every filter from the request into fields. Missing scope and access types default
        ''' to their "both public and private" values. An IsNullOrEmpty test is used, so both a null
        ''' and an empty return trigger the default.
        ''' </summary>
        Protected Overrides Sub OnDeSerialize()
            Dim xmlRequest As New XMLRequestHelper
            Dim strResult As String = String.Empty

            mstrProductName = xmlRequest.XMLSelectSingleNodeValue(mstrINPUTNODEPRODUCTNAME)
            mstrProductID = xmlRequest.XMLSelectSingleNodeValue(mstrINPUTNODEPRODUCTID)
            mstrCreatedFromDate = xmlRequest.XMLSelectSingleNodeValue(mstrINPUTNODECREATEDFROMDATE)
            mstrMMSDataScopeType = xmlRequest.XMLSelectSingleNodeValue(mstrINPUTNODEMMSDATASCOPETYPE)
            If String.IsNullOrEmpty(mstrMMSDataScopeType) Then
                mstrMMSDataScopeType = "BothPublicPrivateScope"
            End If
            ' The list is created only when at least one matching node exists. A Nothing list
            ' therefore means "not supplied", while an empty list cannot occur. The node selection
            ' runs twice: once for the count and once for the loop.
            If xmlRequest.XMLSelectNodes("/" & mstrINPUTNODEPLANTUID).Count > 0 Then
                mcolPlantUIDs = New List(Of String)
                For Each nodPlantUID As XmlNode In xmlRequest.XMLSelectNodes("/" & mstrINPUTNODEPLANTUID)
                    mcolPlantUIDs.Add(nodPlantUID.InnerText)
                Next
            End If

            mstrMMSDataAccessType = xmlRequest.XMLSelectSingleNodeValue(mstrINPUTNODEMMSDATAACCESSTYPE)
            If String.IsNullOrEmpty(mstrMMSDataAccessType) Then
                mstrMMSDataAccessType = "BothPublicPrivateAccess"
            End If

            ' Same pattern as the plant list. Each node's InnerText is taken as one participant
            ' UID.
            If xmlRequest.XMLSelectNodes("/" & mstrINPUTNODEPARTICIPANTUID).Count > 0 Then
                mcolParticipantUIDs = New List(Of String)
                For Each nodParticipantUID As XmlNode In xmlRequest.XMLSelectNodes("/" & mstrINPUTNODEPARTICIPANTUID)
                    mcolParticipantUIDs.Add(nodParticipantUID.InnerText)
                Next
            End If

            ' Same pattern again. These texts are later compared against o.CREATIONUSER.
            If xmlRequest.XMLSelectNodes("/" & mstrINPUTNODECREATEDBYUSER).Count > 0 Then
                mcolCreatedByUsers = New List(Of String)
                For Each nodCreatedByUser As XmlNode In xmlRequest.XMLSelectNodes("/" & mstrINPUTNODECREATEDBYUSER)
                    mcolCreatedByUsers.Add(nodCreatedByUser.InnerText)
                Next
            End If

            mstrSerializeAs = xmlRequest.XMLSelectSingleNodeValue(mstrINPUTNODESERIALIAZEAS)
        End Sub

        ''' <summary>
        ''' The dictionary stored here is the only input OnSerialize uses. An empty
        ''' ObjectDictionary, rather than Nothing, comes back when nothing matches.
        ''' </summary>
        Protected Overrides Sub OnHandlerBody()
            Me.BaseDictionary = QueryFilteredProducts()
        End Sub

        ''' <summary>
        ''' Writes one Reply element in one of three shapes. IOBJECT gives fully serialized objects
        ''' with a child flag. Any other SerializeAs value gives a flat Products list with ID, Name
        ''' and Revision. An empty or missing result gives a Reply holding only an empty Container
        ''' element.
        ''' </summary>
        Protected Overrides Sub OnSerialize()
            Dim nodProductStructure As XmlNode

            If Me.BaseDictionary IsNot Nothing AndAlso Me.BaseDictionary.Count > 0 Then
                If mstrSerializeAs.ToUpper = mstrSERIALIZEASIOBJECT Then
                    Dim colProducts As IObjectDictionary = Me.BaseDictionary
                    ' Takes the MMSAssemblyAssemblyChild relationships in which the returned
                    ' products are end 1. Each such relationship proves that its end-1 object has
                    ' at least one child assembly.
                    Dim colChildRels As IRelDictionary = colProducts.GetEnd1Relationships().GetRels("MMSAssemblyAssemblyChild")
                    Dim itmEnumerator As IObjectEnumerator = CType(colChildRels, IObjectDictionary).GetEnumerator()
                    While itmEnumerator.MoveNext()
                        Dim relAssemblyAssembly = CType(itmEnumerator.Value.Interfaces("IRel"), IRel)
                        Dim objTopAssembly As IObject = relAssemblyAssembly.GetEnd1()
                        ' When the object lacks the interface, the indexer is called with a second
                        ' argument of True before the flag is added. Otherwise the flag is added
                        ' only if it is absent. A parent appearing in several child relationships
                        ' therefore ends up with a single DynProductHasChild entry.
                        If Not objTopAssembly.Interfaces.Contains("IMMSAssembly") Then
                            objTopAssembly.Interfaces("IMMSAssembly", True).DynamicProperties.Add("DynProductHasChild", "True")
                        Else
                            Dim dpTopAssembly As DynamicProperty = objTopAssembly.Interfaces("IMMSAssembly").DynamicProperties.Item("DynProductHasChild")
                            If dpTopAssembly Is Nothing Then
                                objTopAssembly.Interfaces("IMMSAssembly").DynamicProperties.Add("DynProductHasChild", "True")
                            End If
                        End If
                    End While

                    ' The flags must be set before this point because the serializer reads the
                    ' objects as they now stand. ImportNode with deep=True copies the serializer's
                    ' XML into the response document, since nodes cannot be appended across
                    ' XmlDocuments.
                    nodProductStructure = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                    'Serialize the object
                    nodProductStructure.AppendChild(SPFRequestContext.Instance.Response.ImportNode(
                    SPFRequestContext.Instance.Serializer.Serialize(Me.BaseDictionary,
                    New EFXmlSerializationWriter()), True))
                Else
                    Dim nodReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                    Dim nodProducts As XmlNode = nodReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Products"))

                    Dim itmEnumerator As IObjectEnumerator = Me.BaseDictionary.GetEnumerator()
                    While itmEnumerator.MoveNext()
                        Dim objFilteredProduct As IObject = itmEnumerator.Value
                        ' Only SPFDesignDocMaster objects produce Product elements. Any other
                        ' class in the dictionary is skipped silently.
                        If objFilteredProduct.ClassDefinitionUID = "SPFDesignDocMaster" Then
                            Dim docMaster As ISPFDocumentMaster = objFilteredProduct.Interfaces("ISPFDocumentMaster")
                            Dim objlatestPub As IObject = Nothing
                            ' After sorting on ProductRevisionRevision, the loop simply overwrites
                            ' objlatestPub on every step, leaving the last element in sort order.
                            ' For example, revisions A, B and C sorted as A, B, C yield C.
                            Dim colLatestRevisions As IObjectDictionary = docMaster.GetLatestRevisions
                            colLatestRevisions.Sort("IMMSExternalProductRevision", "ProductRevisionRevision")
                            Dim itmLastPubRevEnumerator As IObjectEnumerator = colLatestRevisions.GetEnumerator()
                            While itmLastPubRevEnumerator.MoveNext()
                                objlatestPub = itmLastPubRevEnumerator.Value()
                            End While

                            ' A master with no latest revision produces no Product element at all,
                            ' so the Products list can be shorter than the dictionary.
                            If objlatestPub IsNot Nothing Then
                                Dim nodProduct As XmlNode = SPFRequestContext.Instance.Response.CreateElement("Product")
                                Dim attProductID As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("ID")
                                ' ID and Revision come from the chosen revision's
                                ' IMMSExternalProductRevision properties, while Name comes from
                                ' the master object itself.
                                attProductID.InnerText = objlatestPub.Interfaces("IMMSExternalProductRevision").Properties.Item("ProductID").ToDisplayValue()
                                nodProduct.Attributes.SetNamedItem(attProductID)

                                Dim attProductName As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Name")
                                attProductName.InnerText = objFilteredProduct.Name
                                nodProduct.Attributes.SetNamedItem(attProductName)

                                Dim attRevision As XmlAttribute = SPFRequestContext.Instance.Response.CreateAttribute("Revision")
                                attRevision.InnerText = objlatestPub.Interfaces("IMMSExternalProductRevision").Properties.Item("ProductRevisionRevision").ToDisplayValue()
                                nodProduct.Attributes.SetNamedItem(attRevision)

                                nodProducts.AppendChild(nodProduct)
                            End If
                        End If
                    End While
                End If

            Else
                ' An empty result uses an element named Container, not Products. Clients have to
                ' handle both names.
                Dim nodReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
                Dim nodProducts As XmlNode = nodReply.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Container"))
            End If
        End Sub

        ''' <summary>
        ''' Doubles single quotes so that a value can sit inside a SQL string literal. For example,
        ''' A'B becomes A''B. Nothing is returned unchanged.
        ''' </summary>
        Private Shared Function EscapeSQLValue(ByVal pstrValue As String) As String
            If pstrValue Is Nothing Then
                Return pstrValue
            End If
            Return pstrValue.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Returns a quoted list such as ('P1','P2') and, as a side effect, sets
        ''' mstrScopeListNoQuote to (P1,P2). Request plant UIDs take priority. Only when none were
        ''' given does it enumerate the login user's accessible factories.
        ''' </summary>
        Private Function GetAccessibleScopeList() As String
            Dim strScopeList As String = String.Empty

            If mcolPlantUIDs IsNot Nothing AndAlso mcolPlantUIDs.Count > 0 Then
                For Each strPlantUID As String In mcolPlantUIDs
                    If String.IsNullOrEmpty(strScopeList) Then
                        strScopeList = "'" & EscapeSQLValue(strPlantUID) & "'"
                        mstrScopeListNoQuote = strPlantUID
                    Else
                        strScopeList &= ",'" & EscapeSQLValue(strPlantUID) & "'"
                        mstrScopeListNoQuote &= "," & strPlantUID
                    End If
                Next
            End If

            ' Fallback path, reached when the request supplied no plant or only empty ones. These
            ' UIDs come from the factory objects and are quoted without passing through
            ' EscapeSQLValue.
            If String.IsNullOrEmpty(strScopeList) Then
                Dim colPlant As IObjectDictionary = MMSCommonUtilities.GetAccessibleFactoriesForLoginUser
                Dim itmPlantEnumerator As IObjectEnumerator = colPlant.GetEnumerator()
                While itmPlantEnumerator.MoveNext()
                    Dim strPlantUID As String = itmPlantEnumerator.Value.UID
                    If String.IsNullOrEmpty(strScopeList) Then
                        strScopeList = "'" & strPlantUID & "'"
                        mstrScopeListNoQuote = strPlantUID
                    Else
                        strScopeList &= ",'" & strPlantUID & "'"
                        mstrScopeListNoQuote &= "," & strPlantUID
                    End If
                End While
            End If
            ' With no plants at all the list becomes ('') so that the IN clause stays
            ' syntactically valid. mstrScopeListNoQuote is then just "()".
            If String.IsNullOrEmpty(strScopeList) Then
                strScopeList = "''"
            End If
            mstrScopeListNoQuote = "(" & mstrScopeListNoQuote & ")"
            Return "(" & strScopeList & ")"
        End Function

        ''' <summary>
        ''' Finds users whose role is above mstrUserRole and who are linked through MMSUserFactory
        ''' to a plant in mstrScopeListNoQuote. GetAccessibleScopeList must already have run, and
        ''' GetUserInformation should have run for the role to be meaningful. The login user is
        ''' always added, so the result is never "()". Example: users U1 and U2 give ('U1','U2').
        ''' </summary>
        Private Function GetUerList() As String
            Dim strUserList As String = String.Empty
            SPFRequestContext.Instance.QueryRequest.AddQueryInterface("IMMSUser")
            SPFRequestContext.Instance.QueryRequest.AddQueryPropertyComparisons("IMMSUser", "MMSUserRole",
                                                                                "> " & mstrUserRole)
            SPFRequestContext.Instance.QueryRequest.AddQueryPropComparisons("MMSUserFactory", ExpandRelationDirection.Side1, "IObject~UID~IN~" & mstrScopeListNoQuote)

            Dim colUsers As IObjectDictionary = SPFRequestContext.Instance.QueryRequest.RunByAdvancedQuery()
            ' The login user is added even if the role or factory filter excluded it, so the list
            ' always contains the caller.
            If colUsers.Contains(SPFRequestContext.Instance.LoginUser) = False Then
                colUsers.Add(SPFRequestContext.Instance.LoginUser)
            End If

            Dim enumUsers As IObjectEnumerator = colUsers.GetEnumerator()
            While enumUsers.MoveNext
                Dim itmUser As IObject = enumUsers.Value()
                If String.IsNullOrEmpty(strUserList) Then
                    strUserList = "'" & itmUser.UID & "'"
                Else
                    strUserList &= ",'" & itmUser.UID & "'"
                End If
            End While

            Return "(" & strUserList & ")"
        End Function

        ''' <summary>
        ''' Builds ('a','b') from the CreatedByUser values, escaping each one. It returns an empty
        ''' string when no values were supplied, and the caller skips the clause in that case.
        ''' </summary>
        Private Function GetCreatedByUsers() As String
            Dim strUserList As String = String.Empty
            If mcolCreatedByUsers IsNot Nothing AndAlso mcolCreatedByUsers.Count > 0 Then
                For Each strUser As String In mcolCreatedByUsers
                    If String.IsNullOrEmpty(strUserList) Then
                        strUserList = "'" & EscapeSQLValue(strUser) & "'"
                    Else
                        strUserList &= ",'" & EscapeSQLValue(strUser) & "'"
                    End If
                Next
                strUserList = "(" & strUserList & ")"
            End If
            Return strUserList
        End Function

        ''' <summary>
        ''' Copies two properties of the login user into fields, and only when the IMMSUser
        ''' interface is present. Boolean.TryParse sets mbUserHasScopeRestriction to False when the
        ''' text is not a Boolean. mstrUserRole keeps "0" when its property is missing.
        ''' </summary>
        Private Sub GetUserInformation()
            Dim objLoginUser As ISPFLoginUser

            objLoginUser = SPFRequestContext.Instance.LoginUser
            If objLoginUser.Interfaces.Contains("IMMSUser") Then
                If objLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction") IsNot Nothing Then
                    Boolean.TryParse(objLoginUser.Interfaces("IMMSUser").Properties("MMSUserFactoryRestriction").
                                     ToDisplayValue, mbUserHasScopeRestriction)
                End If

                If objLoginUser.Interfaces("IMMSUser").Properties("MMSUserRole") IsNot Nothing Then
                    mstrUserRole = objLoginUser.Interfaces("IMMSUser").Properties("MMSUserRole").ToDisplayValue
                End If
            End If
        End Sub

        ''' <summary>
        ''' Always starts with the login user's UID and then appends either the request's
        ''' ParticipantUID values or the UIDs of the context's requested roles. For example, login
        ''' U0 with participants X and Y gives ('U0','X','Y'). The list is therefore never empty.
        ''' </summary>
        Private Function GetParticipantList() As String
            Dim colParticipants As IObjectDictionary
            Dim strParticipantList As String = "'" & SPFRequestContext.Instance.LoginUser.UID & "'"

            If mcolParticipantUIDs IsNot Nothing AndAlso mcolParticipantUIDs.Count > 0 Then
                For Each strUser As String In mcolParticipantUIDs
                    strParticipantList &= ",'" & EscapeSQLValue(strUser) & "'"
                Next
            Else
                colParticipants = SPFRequestContext.Instance.RequestedRoles
                Dim itmEnum As IObjectEnumerator = colParticipants.GetEnumerator()
                While itmEnum.MoveNext
                    Dim objUser As IObject = itmEnum.Value
                    strParticipantList &= ",'" & objUser.UID & "'"
                End While
            End If
            strParticipantList = "(" & strParticipantList & ")"
            Return strParticipantList
        End Function

        ''' <summary>
        ''' Builds a single SELECT DISTINCT of object UIDs in fixed order. First comes the top-line
        ''' assembly join, then the optional product ID join, the scope join and the access join.
        ''' The WHERE clause follows, and it always ends with the class and live-row conditions.
        ''' Each join narrows the set, because all of them are INNER JOINs on o.OBID or on o.OBJUID
        ''' plus domain.
        ''' </summary>
        Protected Function GetFilteredProductSQL() As SPFSQL
            Dim blnAppendAND As Boolean

            ' The participant list is built before the access Select Case because its private
            ' branches splice it into the SQL text. It is skipped only for OnlyPublicAccess, whose
            ' branch does not use it.
            If mstrMMSDataAccessType <> "OnlyPublicAccess" Then
                mstrParticipantList = GetParticipantList()
            End If

            ' Relationship definitions that tie an access-controlled object to a participant. The
            ' private access branches use both owner and participant links.
            Dim strRelList As String = "('MMSAccessControlOwner','MMSAccessControlParticipant')"
            Dim sqlCommand As New SPFSQL

            ' DISTINCT is needed because the UNION ALL branches and multiple matching relationship
            ' rows can yield the same object more than once. QueryFilteredProducts would fail on a
            ' duplicate key without it.
            sqlCommand.AppendLine("SELECT DISTINCT o.OBJUID FROM DATAOBJ o")
            sqlCommand.AppendLine(" INNER JOIN")
            sqlCommand.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i")
            sqlCommand.AppendLine("    INNER JOIN")
            sqlCommand.AppendLine("    (")
            ' Restricts the result to objects with an IMMSAssembly interface whose
            ' MMSAssemblyIsTopLine property is TRUE in any letter case. Every subquery compares
            ' TERMINATIONDATE with the same far-future value to keep only live rows.
            sqlCommand.AppendLine("    SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSAssemblyIsTopLine' AND UPPER(STRVALUE)  = 'TRUE' AND TERMINATIONDATE  = '9999/12/31-23:59:59:999'")
            sqlCommand.AppendLine("    ) pi10 ON i.OBID = pi10.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSAssembly' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
            sqlCommand.AppendLine("  ) i1 ON o.OBID = i1.OBJOBID")

            ' Product ID filter. The value is upper-cased to match UPPER(STRVALUE), and a "*"
            ' switches to LIKE with "*" mapped to "%". For example, ab* becomes LIKE 'AB%'. An ID
            ' that already contains "%" also uses LIKE.
            If Not String.IsNullOrEmpty(mstrProductID) Then
                Dim strOperation As String = "="
                Dim strValue As String = EscapeSQLValue(mstrProductID.ToUpper())
                If mstrProductID.Contains("*") OrElse mstrProductID.Contains("%") Then
                    strOperation = "LIKE"
                    strValue = strValue.Replace("*", "%")
                End If
                sqlCommand.AppendLine(" INNER JOIN")
                sqlCommand.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i")
                sqlCommand.AppendLine("          INNER JOIN")
                sqlCommand.AppendLine("            (")
                sqlCommand.AppendLine("            SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSProductProductID' AND UPPER(STRVALUE) " & strOperation & " '" & strValue & "' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                sqlCommand.AppendLine("            ) pi20 ON i.OBID = pi20.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSExternalProduct' AND i.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                sqlCommand.AppendLine(" ) i2 ON o.OBID = i2.OBJOBID ")
            End If

            ' The plant list is needed only when private-scope objects can be returned. It must be
            ' built before the Select Case below, which splices it into the SQL.
            If mstrMMSDataScopeType <> "OnlyPublicScope" Then
                mstrScopeList = GetAccessibleScopeList()
            End If

            ' Scope filter on the IMMSAccessControl MMSScopeRestricted flag. Public-only keeps
            ' unrestricted objects. Private-only keeps restricted objects whose
            ' MMSAccessControlScope relationship points to one of the listed plants. Both keeps
            ' the union of those two sets.
            Select Case mstrMMSDataScopeType
                Case "OnlyPublicScope"
                    sqlCommand.AppendLine(" INNER JOIN")
                    sqlCommand.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i")
                    sqlCommand.AppendLine("          INNER JOIN")
                    sqlCommand.AppendLine("            (")
                    sqlCommand.AppendLine("            SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSScopeRestricted' AND UPPER(STRVALUE) = 'FALSE' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("            ) pi40 ON i.OBID = pi40.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine(" ) i4 ON o.OBID = i4.OBJOBID ")
                Case "OnlyPrivateScope"
                    sqlCommand.AppendLine(" INNER JOIN ")
                    sqlCommand.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i ")
                    ' In this branch the property rows are matched to the interface by object
                    ' (OBJOBID). The other branches match them by interface OBID.
                    sqlCommand.AppendLine("	INNER JOIN (SELECT OBJOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSScopeRestricted' AND UPPER(STRVALUE) = 'TRUE'")
                    sqlCommand.AppendLine("	AND TERMINATIONDATE = '9999/12/31-23:59:59:999') pi40 ON i.OBJOBID = pi40.OBJOBID")
                    sqlCommand.AppendLine("	WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("	) i4 ON o.OBID = i4.OBJOBID ")
                    sqlCommand.AppendLine(" INNER JOIN ")
                    ' R01 yields the end-1 UID and domain of MMSAccessControlScope relationships
                    ' whose end 2 is a live SPFPlant in mstrScopeList. The outer join matches both
                    ' UID and domain of the object.
                    sqlCommand.AppendLine(" (SELECT r.UID1 as OBJUID, r.DOMAINUID1 as OBJDOMAIN FROM DATAREL r, ")
                    sqlCommand.AppendLine("	(SELECT o.OBJUID as OBJUID , o.DOMAINUID as OBJDOMAIN FROM DATAOBJ o WHERE o.OBJUID IN " & mstrScopeList)
                    sqlCommand.AppendLine("	 AND o.OBJDEFUID = 'SPFPlant' AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999') o ")
                    sqlCommand.AppendLine("	 where r.UID2 = o.OBJUID and r.DEFUID = 'MMSAccessControlScope' AND r.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine(" )R01 ON R01.OBJUID = o.OBJUID AND R01.OBJDOMAIN = o.DOMAINUID ")
                Case "BothPublicPrivateScope"
                    ' First half of the union: restricted objects whose access-control scope
                    ' relationship reaches one of the listed plants.
                    sqlCommand.AppendLine(" INNER JOIN")
                    sqlCommand.AppendLine("  (SELECT i.OBJOBID FROM DATAOBJIF i")
                    sqlCommand.AppendLine("  INNER JOIN")
                    sqlCommand.AppendLine("    (")
                    sqlCommand.AppendLine("    SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSScopeRestricted' AND UPPER(STRVALUE) = 'TRUE' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("    ) pi30 ON i.OBID = pi30.INTERFACEOBID")
                    sqlCommand.AppendLine("		INNER JOIN")
                    sqlCommand.AppendLine("		(SELECT O1.OBID FROM DATAOBJ O1")
                    sqlCommand.AppendLine("			INNER JOIN")
                    sqlCommand.AppendLine("				(SELECT r.UID1 AS OBJUID, r.DOMAINUID1 AS OBJDOMAIN FROM DATAREL r,")
                    sqlCommand.AppendLine("					(SELECT o.OBJUID AS OBJUID, o.DOMAINUID AS OBJDOMAIN FROM DATAOBJ o ")
                    sqlCommand.AppendLine("						WHERE o.OBJUID IN " & mstrScopeList)
                    sqlCommand.AppendLine("                            AND o.OBJDEFUID = 'SPFPlant' AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("					) o")
                    sqlCommand.AppendLine("					WHERE r.UID2 = o.OBJUID AND r.DEFUID = 'MMSAccessControlScope' AND r.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("			) R01 ON R01.OBJUID = o1.OBJUID AND R01.OBJDOMAIN = o1.DOMAINUID")
                    sqlCommand.AppendLine("		) o ON i.OBJOBID = o.obid")
                    sqlCommand.AppendLine("	WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
                    ' Second half of the union: every unrestricted object, whatever its plant.
                    ' UNION ALL may repeat an OBJOBID, and the outer DISTINCT removes those
                    ' repeats.
                    sqlCommand.AppendLine("  UNION ALL")
                    sqlCommand.AppendLine("	SELECT i.OBJOBID FROM DATAOBJIF i")
                    sqlCommand.AppendLine("	INNER JOIN")
                    sqlCommand.AppendLine("		(")
                    sqlCommand.AppendLine("		SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSScopeRestricted' AND UPPER(STRVALUE)  = 'FALSE' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("		) pi40 ON i.OBID = pi40.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("	) i4 ON o.OBID = i4.OBJOBID ")
                Case Else
                    ' No need to apply the scope restriction
            End Select

            ' Access filter on MMSPublicAccessRestricted, built the same way as the scope filter.
            ' The private side requires an owner or participant relationship whose end 2 is in
            ' mstrParticipantList.
            Select Case mstrMMSDataAccessType
                Case "OnlyPublicAccess"
                    sqlCommand.AppendLine(" INNER JOIN")
                    sqlCommand.AppendLine("(SELECT i.OBJOBID FROM DATAOBJIF i")
                    sqlCommand.AppendLine("          INNER JOIN")
                    sqlCommand.AppendLine("  (")
                    sqlCommand.AppendLine("  SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSPublicAccessRestricted' AND UPPER(STRVALUE)  = 'FALSE' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("  ) pi60 ON i.OBID = pi60.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine(") i6 ON o.OBID = i6.OBJOBID ")
                Case "OnlyPrivateAccess"
                    sqlCommand.AppendLine(" INNER JOIN ")
                    sqlCommand.AppendLine(" (SELECT i.OBJOBID FROM DATAOBJIF i ")
                    sqlCommand.AppendLine("	INNER JOIN (SELECT OBJOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSPublicAccessRestricted' AND UPPER(STRVALUE) = 'TRUE'")
                    sqlCommand.AppendLine("	AND TERMINATIONDATE = '9999/12/31-23:59:59:999') pi60 ON i.OBJOBID = pi60.OBJOBID")
                    sqlCommand.AppendLine("	WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("	) i6 ON o.OBID = i6.OBJOBID ")
                    sqlCommand.AppendLine(" INNER JOIN ")
                    ' R02 yields the objects (UID1 and domain) that have an owner or participant
                    ' relationship to the login user or to one of the listed participants.
                    sqlCommand.AppendLine(" (SELECT r.UID1 as OBJUID, r.DOMAINUID1 as OBJDOMAIN FROM DATAREL r")
                    sqlCommand.AppendLine(" where r.UID2 IN " & mstrParticipantList & " and r.DEFUID IN " & strRelList & " AND r.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine(" )R02 ON R02.OBJUID = o.OBJUID AND R02.OBJDOMAIN = o.DOMAINUID ")
                Case "BothPublicPrivateAccess"
                    ' First half of the union: access-restricted objects reachable through an
                    ' owner or participant relationship.
                    sqlCommand.AppendLine(" INNER JOIN")
                    sqlCommand.AppendLine("  (SELECT i.OBJOBID FROM DATAOBJIF i")
                    sqlCommand.AppendLine("  INNER JOIN")
                    sqlCommand.AppendLine("    (")
                    sqlCommand.AppendLine("    SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSPublicAccessRestricted' AND UPPER(STRVALUE) = 'TRUE' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("    ) pi60 ON i.OBID = pi60.INTERFACEOBID ")
                    sqlCommand.AppendLine("		INNER JOIN")
                    sqlCommand.AppendLine("		(SELECT O2.OBID FROM DATAOBJ O2")
                    sqlCommand.AppendLine("			INNER JOIN")
                    sqlCommand.AppendLine("				(SELECT r.UID1 AS OBJUID, r.DOMAINUID1 AS OBJDOMAIN FROM DATAREL r")
                    sqlCommand.AppendLine("					WHERE r.UID2 IN " & mstrParticipantList & " AND r.DEFUID IN " & strRelList & " AND r.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("			) R02 ON R02.OBJUID = o2.OBJUID AND R02.OBJDOMAIN = o2.DOMAINUID")
                    sqlCommand.AppendLine("		) o ON i.OBJOBID = o.OBID")
                    sqlCommand.AppendLine("	WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE   = '9999/12/31-23:59:59:999'")
                    ' Second half of the union: every object whose public access is not
                    ' restricted.
                    sqlCommand.AppendLine("  UNION ALL")
                    sqlCommand.AppendLine("	SELECT i.OBJOBID FROM DATAOBJIF i")
                    sqlCommand.AppendLine("	INNER JOIN")
                    sqlCommand.AppendLine("		(")
                    sqlCommand.AppendLine("		SELECT INTERFACEOBID FROM DATAOBJPR WHERE PROPERTYDEFUID = 'MMSPublicAccessRestricted' AND UPPER(STRVALUE) = 'FALSE' AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("		) pi70 ON i.OBID = pi70.INTERFACEOBID WHERE i.INTERFACEDEFUID = 'IMMSAccessControl' AND i.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
                    sqlCommand.AppendLine("	) i7 ON o.OBID = i7.OBJOBID ")

                Case Else
                    ' No need to apply the access restriction
            End Select

            ' The WHERE clause is assembled piecewise. blnAppendAND puts " AND " after each
            ' optional clause, and the fixed class condition always closes it. For example, date
            ' plus name gives WHERE o.CREATIONDATE >= 'd' AND UPPER(o.OBJNAME) = 'N' AND
            ' o.OBJDEFUID = ...
            sqlCommand.AppendLine("WHERE ")
            blnAppendAND = False

            ' Optional lower bound on creation date. It is an inclusive string comparison on the
            ' escaped request text.
            If Not String.IsNullOrEmpty(mstrCreatedFromDate) Then
                sqlCommand.Append(" o.CREATIONDATE >= '" & EscapeSQLValue(mstrCreatedFromDate) & "'")
                blnAppendAND = True
            End If

            If blnAppendAND Then
                sqlCommand.Append(" AND ")
                blnAppendAND = False
            End If

            If Not String.IsNullOrEmpty(mstrProductName) Then
                ' The name is also registered on the shared QueryRequest in addition to filtering
                ' in SQL. That request object is used again by QueryFilteredProducts to load the
                ' objects.
                SPFRequestContext.Instance.QueryRequest.AddQueryProperty("IObject", "Name", mstrProductName)
                ' Case-insensitive name match. The "*" wildcard is mapped to "%" before escaping
                ' and upper-casing, so my*part becomes LIKE 'MY%PART'.
                If mstrProductName.Contains("*") OrElse mstrProductName.Contains("%") Then
                    Dim strProductNameTemp As String = mstrProductName.Replace("*", "%")
                    sqlCommand.AppendLine(" UPPER(o.OBJNAME) LIKE '" & EscapeSQLValue(strProductNameTemp.ToUpper()) & "'")
                Else
                    sqlCommand.AppendLine(" UPPER(o.OBJNAME) = '" & EscapeSQLValue(mstrProductName.ToUpper()) & "'")
                End If
                blnAppendAND = True
            End If

            If blnAppendAND Then
                sqlCommand.Append(" AND ")
                blnAppendAND = False
            End If


            ' The creator clause carries its own trailing " AND " because the class condition
            ' below always follows it.
            If mcolCreatedByUsers IsNot Nothing AndAlso mcolCreatedByUsers.Count > 0 Then
                mstrCreatedByUsers = GetCreatedByUsers()
                If Not String.IsNullOrEmpty(mstrCreatedByUsers) Then
                    sqlCommand.AppendLine(" o.CREATIONUSER IN " & mstrCreatedByUsers & " AND ")
                End If
            End If

            ' Always present, so the WHERE never ends with a dangling AND. It limits results to
            ' live SPFDesignDocMaster objects.
            sqlCommand.AppendLine(" o.OBJDEFUID       = 'SPFDesignDocMaster'")
            sqlCommand.AppendLine("AND o.TERMINATIONDATE = '9999/12/31-23:59:59:999'")

            Return sqlCommand
        End Function

        ''' <summary>
        ''' Runs the generated SQL through MMSDBQueryUtilities and returns the raw table. It is
        ''' overridable, and QueryFilteredProducts reads only column 0 of whatever table comes back.
        ''' </summary>
        Protected Overridable Function QueryFilteredProductLists() As DataTable
            Dim sql As SPFSQL
            Dim dbQueryUtility As MMSDBQueryUtilities
            Dim dtbProductList As DataTable

            sql = GetFilteredProductSQL()
            dbQueryUtility = New MMSDBQueryUtilities()
            dtbProductList = dbQueryUtility.MMSExecuteQuery(sql)
            Return dtbProductList
        End Function

        ''' <summary>
        ''' Turns the UID column into live objects. Each non-null UID becomes a SortedList key with
        ''' SPFAUTHORING as its domain, and the objects are then fetched from that single domain.
        ''' SortedList.Add throws on a repeated key, so this depends on the DISTINCT in the SQL.
        ''' </summary>
        Protected Function QueryFilteredProducts() As IObjectDictionary
            Dim colProductList As New SortedList
            Dim dtbProductList As DataTable
            Dim dom As SortedList

            dtbProductList = QueryFilteredProductLists()
            If dtbProductList IsNot Nothing And dtbProductList.Rows.Count > 0 Then
                For Each dtrProduct As DataRow In dtbProductList.Rows()
                    ' DBNull cells are skipped, so a row without a UID contributes nothing.
                    If Not TypeOf (dtrProduct(0)) Is DBNull Then
                        Dim strProdUID As String = dtrProduct(0).ToString()
                        colProductList.Add(strProdUID, "SPFAUTHORING")

                    End If

                Next
            End If


            ' With no UIDs collected, an empty ObjectDictionary is returned instead of calling the
            ' fetch. OnSerialize then takes its empty Container branch.
            If colProductList IsNot Nothing AndAlso colProductList.Count > 0 Then
                dom = New SortedList
                dom.Add("SPFAUTHORING", "SPFAUTHORING")
                Return SPFRequestContext.Instance.QueryRequest.GetObjectsByUIDsAndDomain(colProductList, dom)
            Else
                Return New ObjectDictionary
            End If

        End Function

        ''' <summary>
        ''' Expands a part list in place, breadth-first, through MMSAssemblyAssemblyChild
        ''' relationships. Each round queries the children of the previous round's results only and
        ''' appends them to the caller's list. For example, [A] with children B and C, and C with
        ''' child D, ends as [A,B,C,D].
        ''' </summary>
        Protected Sub InflateProductListWithParts(ByVal pcolPartList As List(Of String))
            Dim colResult As List(Of String) = Nothing
            Dim colSearchList As List(Of String) = pcolPartList

            Dim blnInflationCompleted As Boolean = False

            While blnInflationCompleted = False
                colResult = OnInflateProductListWithParts(colSearchList)
                ' A round that returns Nothing or an empty list ends the loop. colSearchList is
                ' replaced by only the new UIDs so that earlier levels are not queried again.
                If colResult IsNot Nothing AndAlso colResult.Count > 0 Then
                    pcolPartList.AddRange(colResult)
                    colSearchList = colResult
                Else
                    blnInflationCompleted = True
                End If
            End While
        End Sub

        ''' <summary>
        ''' Returns the live child UIDs (UID2) of every MMSAssemblyAssemblyChild relationship whose
        ''' parent is in the given list. It returns Nothing for a Nothing or empty input, and an
        ''' empty list when the query finds nothing.
        ''' </summary>
        Protected Function OnInflateProductListWithParts(ByVal pcolPartList As List(Of String)) As List(Of String)
            Dim strProductList As String
            Dim sql As SPFSQL
            Dim colResult As List(Of String)
            Dim dbQueryUtility As MMSDBQueryUtilities
            Dim dtbProductList As DataTable

            If pcolPartList IsNot Nothing AndAlso pcolPartList.Count > 0 Then
                strProductList = MMSCommonUtilities.ConvertListToSQLString(pcolPartList)

                sql = New SPFSQL()
                sql.AppendLine("SELECT UID2 FROM DATAREL WHERE UID1 IN ")
                sql.AppendLine(strProductList)
                sql.AppendLine(" AND DEFUID = 'MMSAssemblyAssemblyChild'")
                sql.AppendLine(" AND TERMINATIONDATE = '9999/12/31-23:59:59:999'")

                colResult = New List(Of String)
                dbQueryUtility = New MMSDBQueryUtilities()
                dtbProductList = dbQueryUtility.MMSExecuteQuery(sql)
                If dtbProductList IsNot Nothing And dtbProductList.Rows.Count > 0 Then
                    For Each dtrProduct As DataRow In dtbProductList.Rows()
                        ' DBNull child UIDs are dropped, so the result can be shorter than the
                        ' number of rows.
                        If TypeOf (dtrProduct(0)) IsNot DBNull Then
                            colResult.Add(dtrProduct(0).ToString())
                        End If
                    Next
                End If

                Return colResult
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' For each part (master) UID, finds its SPFDocumentRevisions relationships and the
        ''' ProductRevisionRevision value of each revision. It then adds one Revision element per
        ''' row under the part's Part element. The same pnodParts node is returned after being
        ''' modified in place.
        ''' </summary>
        Protected Function InflatePartListWithRevisions(ByVal pcolPartList As List(Of String),
                                            ByVal pnodParts As XmlNode) As XmlNode
            Dim strProductList As String
            Dim sql As SPFSQL
            Dim dbQueryUtility As MMSDBQueryUtilities
            Dim dtbResult As DataTable

            strProductList = MMSCommonUtilities.ConvertListToSQLString(pcolPartList)

            sql = New SPFSQL()
            sql.AppendLine("SELECT O.OBJNAME, R.UID1, R.UID2, P.STRVALUE FROM DATAOBJ O, DATAREL R, DATAOBJPR P ")
            sql.AppendLine(" WHERE R.UID1 IN " & strProductList)
            sql.AppendLine(" AND O.OBJUID = R.UID1 AND R.DEFUID= 'SPFDocumentRevisions' AND P.PROPERTYDEFUID = 'ProductRevisionRevision' ")
            ' Ties the property row to the revision object of the relationship (R.UID2), not to
            ' the master, so STRVALUE is that revision's number.
            sql.AppendLine(" AND P.OBJOBID IN (SELECT O2.OBID FROM DATAOBJ O2 WHERE O2.OBJUID = R.UID2)")
            sql.AppendLine(" AND O.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            sql.Append(" AND R.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            sql.Append(" AND P.TERMINATIONDATE = '9999/12/31-23:59:59:999'")

            dbQueryUtility = New MMSDBQueryUtilities()
            dtbResult = dbQueryUtility.MMSExecuteQuery(sql)
            If dtbResult IsNot Nothing And dtbResult.Rows.Count > 0 Then
                For Each dtrProduct As DataRow In dtbResult.Rows()
                    Dim strPartName As String = String.Empty
                    Dim strPartUID As String = String.Empty
                    Dim strPartRevisionUID As String = String.Empty
                    Dim strPartRev As String = String.Empty

                    ' Null columns become empty strings, so a Part or Revision element may be
                    ' written with empty attributes.
                    If TypeOf (dtrProduct(0)) IsNot DBNull Then
                        strPartName = dtrProduct(0).ToString()
                    End If

                    If TypeOf (dtrProduct(1)) IsNot DBNull Then
                        strPartUID = dtrProduct(1).ToString()
                    End If

                    If TypeOf (dtrProduct(2)) IsNot DBNull Then
                        strPartRevisionUID = dtrProduct(2).ToString()
                    End If

                    If TypeOf (dtrProduct(3)) IsNot DBNull Then
                        strPartRev = dtrProduct(3).ToString()
                    End If

                    InsertPartRevisionNode(pnodParts, strPartName, strPartUID, strPartRevisionUID, strPartRev)


                Next
            End If
            Return pnodParts
        End Function

        ''' <summary>
        ''' Finds the Part element with the given UID anywhere under pnodParts, or creates it with
        ''' Name and UID attributes. It then always appends a new Revision element with UID and
        ''' Number, so several rows for the same part accumulate several revisions under one Part.
        ''' </summary>
        Protected Sub InsertPartRevisionNode(ByVal pnodParts As XmlNode,
                                             ByVal pstrPartName As String,
                                             ByVal pstrPartUID As String,
                                             ByVal pstrPartRevisionUID As String,
                                             ByVal pstrPartRev As String)
            Dim nodPart As XmlNode
            Dim nodRevision As XmlNode, attUID, attNumber As XmlAttribute

            ' The UID is placed between single quotes in the XPath, which only matches UIDs that
            ' contain no single quote.
            nodPart = pnodParts.SelectSingleNode(".//Part[@UID = '" & pstrPartUID & "']")
            If nodPart Is Nothing Then
                nodPart = pnodParts.OwnerDocument.CreateElement("Part")
                pnodParts.AppendChild(nodPart)
                Dim attPartName As XmlAttribute = pnodParts.OwnerDocument.CreateAttribute("Name")
                attPartName.InnerText = pstrPartName
                nodPart.Attributes.SetNamedItem(attPartName)
                Dim attPartUID As XmlAttribute = pnodParts.OwnerDocument.CreateAttribute("UID")
                attPartUID.InnerText = pstrPartUID
                nodPart.Attributes.SetNamedItem(attPartUID)
            End If

            nodRevision = nodPart.OwnerDocument.CreateElement("Revision")
            nodPart.AppendChild(nodRevision)

            attUID = pnodParts.OwnerDocument.CreateAttribute("UID")
            attUID.InnerText = pstrPartRevisionUID
            nodRevision.Attributes.SetNamedItem(attUID)

            attNumber = pnodParts.OwnerDocument.CreateAttribute("Number")
            attNumber.InnerText = pstrPartRev
            nodRevision.Attributes.SetNamedItem(attNumber)

        End Sub

        ''' <summary>
        ''' Works in the opposite direction to InflatePartListWithRevisions. It starts from revision
        ''' UIDs, restricted to live SPFDesignDocRevision objects, and reads each one's master UID
        ''' (R.UID1) and revision number. Each row then goes to InsertPartRevisionNodeWithProduct,
        ''' and the modified node is returned.
        ''' </summary>
        Protected Function InflateRevisionList(ByVal pcolRevisionList As List(Of String),
                            ByVal pnodParts As XmlNode) As XmlNode
            Dim strRevList As String
            Dim sql As SPFSQL
            Dim dbQueryUtility As MMSDBQueryUtilities
            Dim dtbResult As DataTable

            strRevList = MMSCommonUtilities.ConvertListToSQLString(pcolRevisionList)

            ' Writes the generated IN list to the debug trace before the query runs.
            Tracing.Info(TracingTypes.DebugCOM, "Revision list: " & strRevList)

            sql = New SPFSQL()
            sql.AppendLine("SELECT O.OBJNAME, R.UID1, R.UID2, P.STRVALUE FROM DATAOBJ O, DATAREL R, DATAOBJPR P ")
            sql.AppendLine(" WHERE R.UID2 IN " & strRevList)
            sql.AppendLine(" AND O.OBJDEFUID = 'SPFDesignDocRevision'")
            sql.AppendLine(" AND O.OBJUID = R.UID2 AND R.DEFUID= 'SPFDocumentRevisions' AND P.PROPERTYDEFUID = 'ProductRevisionRevision' ")
            sql.AppendLine(" AND P.OBJOBID = O.OBID")
            sql.AppendLine(" AND O.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            sql.Append(" AND R.TERMINATIONDATE = '9999/12/31-23:59:59:999'")
            sql.Append(" AND P.TERMINATIONDATE = '9999/12/31-23:59:59:999'")

            dbQueryUtility = New MMSDBQueryUtilities()
            dtbResult = dbQueryUtility.MMSExecuteQuery(sql)
            If dtbResult IsNot Nothing And dtbResult.Rows.Count > 0 Then
                For Each dtrProduct As DataRow In dtbResult.Rows()
                    Dim strPartName As String = String.Empty
                    Dim strPartUID As String = String.Empty
                    Dim strPartRevisionUID As String = String.Empty
                    Dim strPartRev As String = String.Empty

                    If TypeOf (dtrProduct(0)) IsNot DBNull Then
                        strPartName = dtrProduct(0).ToString()
                    End If

                    If TypeOf (dtrProduct(1)) IsNot DBNull Then
                        strPartUID = dtrProduct(1).ToString()
                    End If

                    If TypeOf (dtrProduct(2)) IsNot DBNull Then
                        strPartRevisionUID = dtrProduct(2).ToString()
                    End If

                    If TypeOf (dtrProduct(3)) IsNot DBNull Then
                        strPartRev = dtrProduct(3).ToString()
                    End If

                    InsertPartRevisionNodeWithProduct(pnodParts, strPartName, strPartUID, strPartRevisionUID, strPartRev)


                Next
            End If
            Return pnodParts
        End Function

        ''' <summary>
        ''' Unlike InsertPartRevisionNode, this acts only when no Part with this UID exists yet. The
        ''' first row for a part creates the Part, its single Revision and its product tree, and
        ''' later rows for the same part are ignored.
        ''' </summary>
        Protected Sub InsertPartRevisionNodeWithProduct(ByVal pnodParts As XmlNode,
                                             ByVal pstrPartName As String,
                                             ByVal pstrPartUID As String,
                                             ByVal pstrPartRevisionUID As String,
                                             ByVal pstrPartRev As String)
            Dim nodPart As XmlNode
            Dim nodRevision As XmlNode, attUID, attNumber As XmlAttribute

            nodPart = pnodParts.SelectSingleNode(".//Part[@UID = '" & pstrPartUID & "']")
            If nodPart Is Nothing Then
                nodPart = pnodParts.OwnerDocument.CreateElement("Part")
                pnodParts.AppendChild(nodPart)
                Dim attPartName As XmlAttribute = pnodParts.OwnerDocument.CreateAttribute("Name")
                attPartName.InnerText = pstrPartName
                nodPart.Attributes.SetNamedItem(attPartName)
                Dim attPartUID As XmlAttribute = pnodParts.OwnerDocument.CreateAttribute("UID")
                attPartUID.InnerText = pstrPartUID
                nodPart.Attributes.SetNamedItem(attPartUID)

                nodRevision = nodPart.OwnerDocument.CreateElement("Revision")
                nodPart.AppendChild(nodRevision)

                attUID = pnodParts.OwnerDocument.CreateAttribute("UID")
                attUID.InnerText = pstrPartRevisionUID
                nodRevision.Attributes.SetNamedItem(attUID)

                attNumber = pnodParts.OwnerDocument.CreateAttribute("Number")
                attNumber.InnerText = pstrPartRev
                nodRevision.Attributes.SetNamedItem(attNumber)

                ' Runs only for newly created Part elements, so each Part receives exactly one
                ' product tree.
                OnInsertProductTreeNode(pstrPartName, pstrPartUID, nodPart)
            End If
        End Sub

        ''' <summary>
        ''' Appends one Product child with the UID and SPFDesignDocMaster name of the top-line
        ''' product that MMSDBQueryUtilities resolves for the part.
        ''' </summary>
        Private Sub OnInsertProductNode(ByVal pstrPartUID As String, ByVal pnodPart As XmlNode)
            Dim dbQueryHelper As MMSDBQueryUtilities
            Dim strProductUID, strProductName As String
            dbQueryHelper = New MMSDBQueryUtilities()

            strProductUID = dbQueryHelper.GetToplineProductUID(pstrPartUID)
            strProductName = dbQueryHelper.GetObjectNameByUID(strProductUID, "SPFDesignDocMaster")
            Dim nodProduct As XmlNode = pnodPart.OwnerDocument.CreateElement("Product")
            pnodPart.AppendChild(nodProduct)
            Dim attProductUID As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("UID")
            attProductUID.InnerText = strProductUID
            nodProduct.Attributes.SetNamedItem(attProductUID)
            Dim attProductName As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("Name")
            attProductName.InnerText = strProductName
            nodProduct.Attributes.SetNamedItem(attProductName)
        End Sub

        ''' <summary>
        ''' Asks MMSProductUtilities where the part sits in its product. The returned CADPart is
        ''' treated as the root, and the method follows only the first child at each level, nesting
        ''' one Product element inside the previous one. For example, root R, child S and grandchild
        ''' T give Part/Product R/Product S/Product T.
        ''' </summary>
        Private Sub OnInsertProductTreeNode(ByVal pstrPartName As String, ByVal pstrPartUID As String,
                                            ByVal pnodPart As XmlNode)
            Dim objCADPart As New CADPart
            objCADPart.Name = pstrPartName
            objCADPart.UID = pstrPartUID
            Dim objMMSProductUtility As New MMSProductUtilities
            Dim objResult As CADPart = objMMSProductUtility.GetPartLocationInProduct(objCADPart)

            Dim nodProduct As XmlNode = pnodPart.OwnerDocument.CreateElement("Product")
            pnodPart.AppendChild(nodProduct)
            Dim attProductUID As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("UID")
            attProductUID.InnerText = objResult.UID
            nodProduct.Attributes.SetNamedItem(attProductUID)
            Dim attProductName As XmlAttribute = pnodPart.OwnerDocument.CreateAttribute("Name")
            attProductName.InnerText = objResult.Name
            nodProduct.Attributes.SetNamedItem(attProductName)

            Dim objParentPart As CADPart = objResult

            ' The condition is tested after each pass. When the root has no children, the If is
            ' skipped and the loop ends after one pass. Otherwise nodProduct moves down one level
            ' per pass until a part with no children is reached.
            Do
                If objParentPart.Children IsNot Nothing Then
                    objParentPart = objParentPart.Children(0)
                    Dim nodChildProduct As XmlNode = nodProduct.OwnerDocument.CreateElement("Product")
                    nodProduct.AppendChild(nodChildProduct)
                    attProductUID = nodProduct.OwnerDocument.CreateAttribute("UID")
                    attProductUID.InnerText = objParentPart.UID
                    nodChildProduct.Attributes.SetNamedItem(attProductUID)
                    attProductName = nodProduct.OwnerDocument.CreateAttribute("Name")
                    attProductName.InnerText = objParentPart.Name
                    nodChildProduct.Attributes.SetNamedItem(attProductName)
                    nodProduct = nodChildProduct
                End If

            Loop Until objParentPart.Children Is Nothing OrElse objParentPart.Children.Count = 0

        End Sub

#End Region

    End Class
End Namespace
