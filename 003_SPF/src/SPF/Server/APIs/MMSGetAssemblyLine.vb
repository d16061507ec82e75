' Returns the assembly structure beneath one product as a Reply document. OnDeSerialize takes
' either a ProductID or, when that is empty, an embedded Object node, plus an optional
' IncludeFiles flag and ProductLevel number. OnHandlerBody relies on those fields to resolve the
' product and fill mobjAssemblies through TCIntCommonUtilities, using the variant that also
' gathers files when IncludeFiles is true. OnSerialize then writes that collection under a new
' Reply element with ProductSerializer.
Imports System.Web
Imports System.Xml
Imports SPF.Server.Components.Core.APIs
Imports SPF.Server.Context
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Serializers
Imports SPF.Server.Utilities

Namespace SPF.Server.APIs
    ''' <summary>
    ''' MMSGetAssemblyLine
    ''' </summary>
    Public Class MMSGetAssemblyLine
        Inherits ServerAPI
        Private mstrProductID As String = String.Empty
        Private mbIncludeFiles As Boolean = False
        ''' <summary>
        ''' Stays 0 unless ProductLevel parses as an integer.
        ''' </summary>
        Private mintLevel As Integer = 0
        Private mobjAssemblies As StructuredObjectCollection = Nothing

        Protected Overrides Sub OnDeSerialize()
            Dim objHelper As New XMLRequestHelper

            ' When ProductID is present, the Object node is never read.
            Me.mstrProductID = objHelper.XMLSelectSingleNodeValue("ProductID")
            'Find the Item with Object information.
            If String.IsNullOrEmpty(Me.mstrProductID) Then
                Me.DeSerializeObject(objHelper.XMLSelectSingleNode("Object"))
            End If

            Dim strValue As String = objHelper.XMLSelectSingleNodeValue("IncludeFiles")
            ' Boolean.TryParse writes False on failure, so a value such as "yes" leaves the flag
            ' False.
            If Not String.IsNullOrEmpty(strValue) Then Boolean.TryParse(strValue, mbIncludeFiles)
            Dim strLevel As String = objHelper.XMLSelectSingleNodeValue("ProductLevel")
            If Not String.IsNullOrEmpty(strLevel) Then
                Dim intLevel As Integer
                ' The parse goes through a local first, so a non-numeric value such as "two"
                ' leaves mintLevel at 0.
                If Integer.TryParse(strLevel, intLevel) Then mintLevel = intLevel
            End If
        End Sub

        Protected Overrides Sub OnHandlerBody()
            Dim objProduct As IObject = Nothing
            If String.IsNullOrEmpty(Me.mstrProductID) Then
                ' No ProductID was sent, so the product comes from the Object node deserialized
                ' earlier.
                objProduct = Me.ObjectItem.GetObject
            Else
                Dim objProducts As IObjectDictionary = Utilities.TCIntCommonUtilities.GetProducts(Me.mstrProductID, String.Empty)
                Dim objProductObj As IObjectEnumerator = objProducts.GetEnumerator
                ' Every returned object is visited. When several have class SPFDesignDocMaster,
                ' the last one enumerated wins; when none do, objProduct stays Nothing.
                While objProductObj.MoveNext
                    If objProductObj.Value.ClassDefinitionUID = "SPFDesignDocMaster" Then
                        objProduct = objProductObj.Value
                    End If
                End While
                objProductObj = Nothing
            End If

            mobjAssemblies = New StructuredObjectCollection
            Dim intAssembliesLevel As Integer = 0

            ' The traversal starts from level 0, and the request's ProductLevel goes in as the
            ' last argument.
            If mbIncludeFiles Then
                TCIntCommonUtilities.GetSubComponentsWithFiles(objProduct, mobjAssemblies, intAssembliesLevel, mintLevel)
            Else
                TCIntCommonUtilities.GetSubComponents(objProduct, mobjAssemblies, intAssembliesLevel, mintLevel)
            End If
        End Sub

        Protected Overrides Sub OnSerialize()
            Dim repNode As XmlNode = SPFRequestContext.Instance.Response.AppendChild(SPFRequestContext.Instance.Response.CreateElement("Reply"))
            Dim objSerializer As New ProductSerializer
            objSerializer.SerializeStructruedObjects(repNode, mobjAssemblies)
        End Sub
    End Class
End Namespace
