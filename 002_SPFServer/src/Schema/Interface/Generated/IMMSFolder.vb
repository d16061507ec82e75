Imports SPF.Server.Schema.Collections
Namespace Schema.Interface.Generated
    Partial Public Interface IMMSFolder
        Inherits IObject
        Property MMSFolderIsSystem As Boolean
        ''' <summary>
        ''' This pairs with GetParentfolder over MMSFolderSubfolder (1:N), giving many children and
        ''' one parent each.
        ''' </summary>
        Function GetSubfolders() As IObjectDictionary
        '\\Gets a dictionary for object IMMSFolder
        Function GetSubfolders(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        Function GetProducts() As IObjectDictionary
        '\\Gets a dictionary for object IMMSProduct
        Function GetProducts(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        ''' <summary>
        ''' IMMSProdDocument.GetFolder returns a dictionary rather than a single folder, so this
        ''' link is not one-to-one from the document side.
        ''' </summary>
        Function GetDocuments() As IObjectDictionary
        '\\Gets a dictionary for object IMMSDocument
        Function GetDocuments(ByVal pblnCacheOnly As Boolean) As IObjectDictionary
        '\\Gets an object from relationship MMSFolderSubfolder (1:N)
        Function GetParentfolder() As IMMSFolder
        '\\Gets an object from relationship MMSFolderSubfolder (1:N)
        Function GetParentfolder(ByVal pblnCacheOnly As Boolean) As IMMSFolder
        '\\Gets an object from relationship MMSVirtualFactoryProductrevision (1:N)
        Function GetProductrevision() As IObjectDictionary
        '\\Gets an object from relationship MMSVirtualFactoryProductrevision (1:N)
        Function GetProductrevision(ByVal pblnCacheOnly As Boolean) As IObjectDictionary

    End Interface 'IMMSFolder
End Namespace
