Imports SPF.Server.Schema.Model.PropertyTypes
Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSProdDocument
        Inherits IObject
        ''' <summary>
        ''' Revision, version and revision UID are separate strings, so they compare as text, not
        ''' numbers.
        ''' </summary>
        Property MMSProdDocType() As String
        Property MMSProdDocRevision() As String
        Property MMSProdDocVersion() As String
        Property MMSProdDocSupersededDate() As DateTimeType
        ''' <summary>
        ''' The checkout user is a name string, not a link to IMMSUser.
        ''' </summary>
        Property MMSProdDocCheckoutUser() As String
        Property MMSProdDocCheckoutDate() As DateTimeType
        Property MMSProdDocRevisionUID() As String
        '\\Gets an object from relationship MMSProductdocument (M:N)
        Function GetProduct() As IObject
        '\\Gets an object from relationship MMSProductdocument (M:N)
        Function GetProduct(ByVal pblnCacheOnly As Boolean) As IObject
        ''' <summary>
        ''' Product is a single IObject over an M:N relation, while folders come back as a
        ''' dictionary.
        ''' </summary>
        Function GetFolder() As IObjectDictionary
        '\\Gets a dictionary for object IMMSFolder
        Function GetFolder(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSProdDocument
End Namespace
