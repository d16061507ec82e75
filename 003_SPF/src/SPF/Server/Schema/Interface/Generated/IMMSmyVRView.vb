' Extends IObject with four String properties for a product ID, its revision, a file name and a
' remote file name, plus a feature lookup that returns an IObjectDictionary.
Option Explicit On
Option Strict On
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSmyVRView
		Inherits IObject

#Region "Property Accessors"
    Property MMSmyVRViewProductID() As String
    Property MMSmyVRViewProductRevision() As String
    Property MMSmyVRViewFileName() As String
    Property MMSmyVRViewRemoteFileName() As String
#End Region

#Region "Method Accessors"
    ''' <summary>
    ''' Uses the same two-overload pattern as the other lookups.
    ''' </summary>
    Function GetMMSmyVRViewFeature() As IObjectDictionary
    Function GetMMSmyVRViewFeature(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
#End Region
		
End Interface
End Namespace
