' Extends IObject with revision string properties, a feature lookup, and three subs that each take
' the impacted item as a StructuredObject.
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Collections
Namespace SPF.Server.Schema.Interface.Generated
Public Interface IMMSExternalProductRevision
  Inherits IObject
  Property ProductRevisionSubType() As String
  Property ProductRevisionRevision() As String
  Property ProductID() As String
  ''' <summary>
  ''' The interface sets no call order among these three subs.
  ''' </summary>
  Sub HandleProductChanges(pobjImpactedItem As StructuredObject)
  Sub SendEmailNotificationForChange(pobjImpactedItem As StructuredObject)
  Sub CreateMMSNotificationForChange(pobjImpactedItem As StructuredObject)
  Function GetFeature() As IObjectDictionary
  Function GetFeature(pblnCacheOnly As Boolean) As IObjectDictionary

End Interface
End Namespace
