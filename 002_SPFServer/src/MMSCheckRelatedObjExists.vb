Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Components.Core.Serialization
Imports SPF.Server.Context
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Config
Imports SPF.Server.Utilities
Imports System.Xml
Imports SPF.Diagnostics

Imports SPF.Server.Schema.Collections

''' <summary>
''' Reports whether a related object exists for OBJUID through the given DEFUIDs, with the other
''' object matched by OBJNAME and OBJDEFUIDs.
''' </summary>
Public Class MMSCheckRelatedObjExists
    Inherits ServerAPI
    ''' <summary>
    ''' Chooses the query in OnHandlerBody: only the exact, case-sensitive value "END2" runs the
    ''' End2 check, and any other value, including an empty one, runs the End1 check.
    ''' </summary>
    Dim mstrCheckEnd As String
    Dim mstrThisOBJUID As String
    ''' <summary>
    ''' Stays Nothing when the request has no DEFUID nodes, and is passed on to the query as
    ''' Nothing.
    ''' </summary>
    Dim mstrDEFUIDs As List(Of String)
    Dim mstrOtherOBJNAME As String
    ''' <summary>
    ''' Like mstrDEFUIDs, stays Nothing when no OBJDEFUID nodes are present.
    ''' </summary>
    Dim mstrOtherOBJDEFUIDs As List(Of String)
    ''' <summary>
    ''' False unless OnHandlerBody assigns it; OnSerialize writes whatever value it holds.
    ''' </summary>
    Dim mbResult As Boolean

    Protected Overrides Sub OnDeSerialize()
        Dim mobjXMLHelper As New XMLRequestHelper()

        mstrThisOBJUID = mobjXMLHelper.XMLSelectSingleNodeValue("OBJUID")
        mstrCheckEnd = mobjXMLHelper.XMLSelectSingleNodeValue("CheckEnd")
        'get this obj DEFUIDs
        If SPFRequestContext.Instance.Request.SelectNodes("/DEFUID").Count > 0 Then
            mstrDEFUIDs = New List(Of String)
            ' Adds the inner text of each matching node in document order.
            For Each objNode As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/DEFUID")
                mstrDEFUIDs.Add(objNode.InnerText)
            Next
        End If

        mstrOtherOBJNAME = mobjXMLHelper.XMLSelectSingleNodeValue("OBJNAME")
        'get other obj DEFUIDs
        If SPFRequestContext.Instance.Request.SelectNodes("/OBJDEFUID").Count > 0 Then
            mstrOtherOBJDEFUIDs = New List(Of String)
            For Each objNode As XmlNode In SPFRequestContext.Instance.Request.SelectNodes("/OBJDEFUID")
                mstrOtherOBJDEFUIDs.Add(objNode.InnerText)
            Next
        End If
    End Sub

    Protected Overrides Sub OnHandlerBody()


        Try
            ' Both checks take the same four arguments in the same order; only the end being
            ' tested differs.
            Dim objDBQueryUtil As New MMSDBQueryUtilities()


            'Now, query the database for that deferelationship based on above informations
            If mstrCheckEnd = "END2" Then
                mbResult = objDBQueryUtil.CheckEnd2ObjectExists(mstrDEFUIDs, mstrThisOBJUID, mstrOtherOBJDEFUIDs, mstrOtherOBJNAME)
            Else
                mbResult = objDBQueryUtil.CheckEnd1ObjectExists(mstrDEFUIDs, mstrThisOBJUID, mstrOtherOBJDEFUIDs, mstrOtherOBJNAME)
            End If

        Catch ex As Exception
            ' Logs the error under the MMSSERVER tracing type and then rethrows it, so the failure
            ' still reaches the caller and mbResult keeps its earlier value.
            Tracing.Error(TracingTypes.MMSSERVER, ex)
            Throw ex
        End Try

    End Sub

    Protected Overrides Sub OnSerialize()
        ' The reply root is appended to the response document, and the single Exists element goes
        ' under it.
        Dim mobjReply As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
        Dim mobjResultElement As XmlElement = SPFRequestContext.Instance.Response.CreateElement("Exists")
        ' Written as "True" or "False".
        mobjResultElement.InnerText = mbResult.ToString()
        mobjReply.AppendChild(mobjResultElement)


    End Sub
End Class
