' Stand-in for the engineering-data server: its file vaults and the file service of this machine
' that hosts them. A vault's folder is its SPFLocalPath taken under the folder of the SPFVaultFolder
' setting (the vault's name when it records none); its host is this machine's file service, named
' for the host of the SPFFileServiceURL setting, its upload folder that of the
' SPFFileServiceUploadFolder setting (else %TEMP%\SPFFileService, where the project's code looks).
' A file moved into a vault leaves the upload folder of the session for the vault's folder,
' compressed, under the remote name its file object records (a new one when it records none), and
' the file records the vault's folder and host; the caller relates it to the vault (SPFFileVault).
' A deleted file's copy goes from the vault folder it records once the delete is committed.
' A vault of an object is that of its configuration item (SPFConfigurationItemVault), else that of
' the top configuration. The settings are the start's (handed over when it opens the server), else
' the process's appSettings.
Imports System.Collections.Specialized
Imports System.Configuration
Imports System.IO
Imports SPF.Server.Context
Imports SPF.Server.Schema
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Utilities

Namespace SPF.Server.Components.FileService

    ''' <summary>The vaults of the server and the file service of this machine that hosts them.</summary>
    Public NotInheritable Class SPFVaults

        Private Sub New()
        End Sub

        ''' <summary>The start's settings; when Nothing (or a setting is missing there) the process's appSettings.</summary>
        Public Shared Property Settings As NameValueCollection

        Private Shared Function Setting(ByVal pstrKey As String) As String
            Dim lstrValue As String = If(Settings Is Nothing, Nothing, Settings(pstrKey))
            If String.IsNullOrEmpty(lstrValue) Then lstrValue = ConfigurationManager.AppSettings(pstrKey)
            Return lstrValue
        End Function

        ''' <summary>The folder under which the vaults' folders lie (SPFVaultFolder).</summary>
        Friend Shared ReadOnly Property VaultFolder As String
            Get
                Dim lstrFolder As String = Setting("SPFVaultFolder")
                Return Path.GetFullPath(If(String.IsNullOrEmpty(lstrFolder), Path.Combine(Path.GetTempPath(), "SPFVault"), lstrFolder))
            End Get
        End Property

        ''' <summary>The address of this machine's file service (SPFFileServiceURL).</summary>
        Friend Shared ReadOnly Property FileServiceURL As String
            Get
                Return If(Setting("SPFFileServiceURL"), "http://localhost/SPFFileService/")
            End Get
        End Property

        ''' <summary>The folder the file service takes uploads into, one folder per session.</summary>
        Friend Shared ReadOnly Property UploadFolder As String
            Get
                Return If(Setting("SPFFileServiceUploadFolder"), Path.Combine(Path.GetTempPath(), "SPFFileService"))
            End Get
        End Property

        ''' <summary>The folder of a vault: the path it records, under the vaults' folder.</summary>
        Friend Shared Function FolderOf(ByVal pobjVault As IObject, ByVal pstrLocalPath As String) As String
            Return Path.Combine(VaultFolder, If(String.IsNullOrEmpty(pstrLocalPath), pobjVault.Name, pstrLocalPath))
        End Function

        ''' <summary>The host of the vaults: this machine's file service, named for the host of its address.</summary>
        Friend Shared Function GetHost() As ISPFHost
            Dim lobjHost As IObjectDefault = SchemaDefinitions.NewObject("SPFHost")
            lobjHost.Name = New Uri(FileServiceURL).Host
            lobjHost.UID = "HOST_" & lobjHost.Name
            lobjHost.Head.Interfaces("ISPFHost").Properties.Item("SPFFileServiceURL").Value = FileServiceURL
            lobjHost.Head.Interfaces("ISPFHost").Properties.Item("SPFFileServiceFolder").Value = UploadFolder
            Return DirectCast(lobjHost.Head.ToInterface("ISPFHost"), ISPFHost)
        End Function

        ''' <summary>The vault for files of the object: that of its configuration item, else that of the top configuration.</summary>
        Friend Shared Function GetNewVault(ByVal pobjAttachedObject As IObject) As ISPFVault
            For Each lstrConfig As String In {If(pobjAttachedObject Is Nothing, Nothing, pobjAttachedObject.Config), "CF_ConfigurationTop"}
                If String.IsNullOrEmpty(lstrConfig) Then Continue For
                Dim lobjConfig As IObject = SPFRequestContext.Instance.QueryRequest.GetObjectByUIDAndDomain(lstrConfig, "SPFREFERENCE")
                If lobjConfig Is Nothing Then Continue For
                Dim lobjRel As IRel = lobjConfig.GetEnd1Relationships().GetRel("SPFConfigurationItemVault")
                If lobjRel IsNot Nothing AndAlso lobjRel.GetEnd2() IsNot Nothing Then Return DirectCast(lobjRel.GetEnd2().ToInterface("ISPFVault"), ISPFVault)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Moves the file uploaded in the session into the vault's folder, compressed, under its remote
        ''' name (a new one when it has none), and records on the file its remote name and the vault's
        ''' folder and host.
        ''' </summary>
        Friend Shared Sub MoveFileToVault(ByVal pobjFile As ISPFFile, ByVal pobjVault As ISPFVault)
            Dim lstrUpload As String = Path.Combine(SPFFileService.SessionFolder, pobjFile.SPFLocalFileName)
            If Not File.Exists(lstrUpload) Then Throw New FileNotFoundException("The file service holds no upload of " & pobjFile.SPFLocalFileName & " in this session.", lstrUpload)
            Dim lstrRemote As String = pobjFile.SPFRemoteFileName
            If String.IsNullOrEmpty(lstrRemote) Then lstrRemote = Guid.NewGuid().ToString("N") & Path.GetExtension(pobjFile.SPFLocalFileName)
            Directory.CreateDirectory(pobjVault.SPFLocalPath)
            FileUtilities.CompressFile(lstrUpload, Path.Combine(pobjVault.SPFLocalPath, lstrRemote), True)

            pobjFile.BeginUpdate(False, True)
            pobjFile.SPFRemoteFileName = lstrRemote
            pobjFile.SPFFileVaultLocalPath = pobjVault.SPFLocalPath
            pobjFile.SPFVaultHostName = pobjVault.GetHost().Name
            pobjFile.FinishUpdate()
        End Sub

    End Class

End Namespace

Namespace SPF.Server.Schema.Interface.Default

    Partial Public Class ISPFFileDefault

        ''' <summary>A deleted file leaves its vault too: the copy in the vault folder it records goes when the delete is committed.</summary>
        Public Overrides Sub OnDeleted(ByVal e As SPF.Server.Schema.Model.SuppressibleEventArgs)
            MyBase.OnDeleted(e)
            If String.IsNullOrEmpty(SPFFileVaultLocalPath) OrElse String.IsNullOrEmpty(SPFRemoteFileName) Then Return
            Dim lstrVaultFile As String = Path.Combine(SPFFileVaultLocalPath, SPFRemoteFileName)
            SPFRequestContext.Instance.Transaction.AfterCommit(Sub() File.Delete(lstrVaultFile))
        End Sub

    End Class

    ''' <summary>The ISPFHost layer of a host: the file service of this machine (SPFVaults.GetHost).</summary>
    Public Class ISPFHostDefault
        Inherits SPF.Server.Schema.Model.InterfaceBase
        Implements ISPFHost

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFHost", pblnInstantiateRequiredItems)
        End Sub
    End Class

End Namespace

Namespace SPF.Server.Schema.Interface.Default

    ''' <summary>The ISPFFileType layer of a file type: the extension of its files.</summary>
    Public Class ISPFFileTypeDefault
        Inherits SPF.Server.Schema.Model.InterfaceBase
        Implements ISPFFileType

        Public Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
            MyBase.New("ISPFFileType", pblnInstantiateRequiredItems)
        End Sub

        Public ReadOnly Property SPFFileExtension As String Implements ISPFFileType.SPFFileExtension
            Get
                Return If(GetText("SPFFileExtension"), String.Empty)
            End Get
        End Property
    End Class

End Namespace
