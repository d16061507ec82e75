' Shows and edits MMS settings kept in the active site's shared SPFAppServer.config and in the
' MMSViewDir virtual directory. ListViewDisplay creates two parallel 1-based collections, fills
' them through BuildCollections and turns each pair into a list row tagged VDirSetting or
' AppSetting. EditProperties takes the selected rows and sets their categories from those tags in
' AddCategories. It then shows a property grid and, on OK, passes the edited values to SaveValues.
' SaveValues writes the view directory to IIS and to all sites, and writes every other key to the
' active site only. EditProperties sets both collections to Nothing when it finishes.
Option Strict Off
Option Explicit On

Imports SPFServerManager
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Xml

Friend Class clsMMSFileService

	'=====================================================================
	' Program       : clsMMSFileService
	' Description   : Contains the methods to perform tasks on the File service based
	'                 node of the treeview.
	'======================================================================

	Private mcolProperties As Collection
	''' <summary>
	''' Parallel to mcolProperties: item N here is the value of key N there. Both are created in
	''' ListViewDisplay and set to Nothing by EditProperties.
	''' </summary>
	Private mcolValues As Collection

	''' <summary>
	''' Builds the 2 collections
	''' </summary>
	Private Function BuildCollections(ByVal pstrPath As String) As Boolean
		Dim blnReturn As Boolean = True
		Dim objDocument As XmlDocument
		Dim objNode As XmlNode
		Dim objNodelist As XmlNodeList


		Try
			objDocument = New XmlDocument
			' Stops the loader from resolving external resources, such as DTDs, referenced by the
			' config.
			objDocument.XmlResolver = Nothing
			objDocument.Load(pstrPath)

			objNodelist = objDocument.SelectNodes("/configuration/appSettings/add")

			Dim blnViewDir As Boolean = False
			Dim strViewDir As String = ""
			Dim blnViewDirHostIP As Boolean = False
			Dim blnCLMLicenseURL As Boolean = False

			' Only three keys are taken. MMSViewDir and MMSViewDirHostIP match case-sensitively,
			' and CLMLicenseURL matches in any case. A node without a key attribute throws, which
			' ends the loop and makes the method return False.
			For Each objNode In objNodelist
				If objNode.Attributes.GetNamedItem("key").Value = "MMSViewDir" Then
					mcolProperties.Add(objNode.Attributes.GetNamedItem("key").Value)
					strViewDir = objNode.Attributes.GetNamedItem("value").Value
					mcolValues.Add(strViewDir)
					blnViewDir = True
				ElseIf objNode.Attributes.GetNamedItem("key").Value = "MMSViewDirHostIP" Then
					mcolProperties.Add(objNode.Attributes.GetNamedItem("key").Value)
					mcolValues.Add(objNode.Attributes.GetNamedItem("value").Value)
					blnViewDirHostIP = True
				ElseIf objNode.Attributes.GetNamedItem("key").Value.ToLower = "CLMLicenseURL".ToLower Then
					mcolProperties.Add(objNode.Attributes.GetNamedItem("key").Value)
					mcolValues.Add(objNode.Attributes.GetNamedItem("value").Value)
					blnCLMLicenseURL = True
				End If
			Next

			' A missing host IP or licence URL still gets a row with an empty value. The empty key
			' is also written to the active site's config.
			If Not blnViewDirHostIP Then
				mcolProperties.Add("MMSViewDirHostIP")
				mcolValues.Add("")
				UpdateMMSKeyValueForActiveSite("MMSViewDirHostIP", "")
			End If
			If Not blnCLMLicenseURL Then
				mcolProperties.Add("CLMLicenseURL")
				mcolValues.Add("")
				UpdateMMSKeyValueForActiveSite("CLMLicenseURL", "")
			End If


			Dim strViewDirPath As String = ""


			' The IIS virtual directory wins over the config. If its path differs from the
			' MMSViewDir value read above, that path is pushed to all sites.
			If DoesMMSViewVirDirExists("MMSViewDir") Then
				strViewDirPath = GetMMSViewDirVirDirPath("MMSViewDir")
				If strViewDirPath <> strViewDir Then
					UpdateMMSViewDirAllSites(strViewDirPath)
				End If
			Else
				' With no MMSViewDir yet, the new folder goes beside the SPFViewDir folder:
				' SPFViewDir at C:\Web\SPFViewDir gives C:\Web\MMSViewDir. Otherwise it goes under
				' DefaultFolderPath\FileService\MMSViewDir.
				If (modSvrMgrIISMethods.DoesVirWebDirExists("SPFViewDir")) Then
					strViewDirPath = System.IO.Path.Combine(System.IO.Directory.GetParent(modSvrMgrIISMethods.GetVirDirPath("SPFViewDir")).FullName, "MMSViewDir")
				Else
					strViewDirPath = System.IO.Path.Combine(DefaultFolderPath, "FileService", "MMSViewDir")
				End If


				' The directory is created on the local server and every site is pointed at it, so
				' the row set below shows the path now in use.
				CreateMMSViewDirVirtualDir("localhost", "MMSViewDir", strViewDirPath, True)

				UpdateMMSViewDirAllSites(strViewDirPath)
			End If

			' A config without MMSViewDir gets this row appended last, after any fallback rows
			' added above.
			If Not blnViewDir Then
				mcolProperties.Add("MMSViewDir")
				mcolValues.Add(strViewDirPath)
			Else
				' Rows read from the config show the path the sites were given above.
				For intIndex As Integer = 1 To mcolProperties.Count
					If mcolProperties(intIndex) = "MMSViewDir" Then
						' Collection has no setter, so the value is replaced by inserting at
						' position N and removing the old item, which is now at N+1. For example,
						' with MMSViewDir at 1, the new path goes in at 1, and the stale value
						' shifts to 2 and is removed.
						mcolValues.Add(strViewDirPath, , intIndex)
						mcolValues.Remove(intIndex + 1)
					End If
				Next
			End If

		Catch ex As Exception
			gobjDebugLog.LogError("BuildCollections_MMSFileService", ex.Message)
			blnReturn = False
		Finally
			objDocument = Nothing
			objNodelist = Nothing
			objNode = Nothing
		End Try

		Return blnReturn

	End Function

	''' <summary>
	''' Works on the rows selected in the list view. Their tags decide the categories shown in the
	''' grid.
	''' </summary>
	Public Function EditProperties(ByRef rListview As ListView, ByVal pTreeNode As TreeNode) As Boolean
		Dim objDialog As frmProperties

		Dim blnOK As Boolean = True

		Try
			Dim objProperties As SvrMgrPropertiesCollection

			objProperties = GetSelectedItems(rListview)
			AddCategories(objProperties)
			Dim objform As frmPropGrid = New frmPropGrid(objProperties)

			Dim dlgResult As DialogResult = objform.ShowDialog()

			' Saves only when the grid closes with OK. Cancelling leaves every setting as it was.
			If (dlgResult = Windows.Forms.DialogResult.OK) Then
				SaveValues(objform.PropertiesCollection)
			End If
		Catch ex As Exception
			gobjDebugLog.LogError("EditProperties_SPFFileService", ex.Message)
			blnOK = False
		Finally
			objDialog = Nothing
			' After this, the collections hold nothing until ListViewDisplay rebuilds them.
			mcolProperties = Nothing
			mcolValues = Nothing
		End Try

		Return blnOK

	End Function

	''' <summary>
	''' Returns the value corresponding to the specified key in the web.config file in the given app path.
	''' </summary>
	Private Function GetMMSKeyValue(ByVal pstrMMSKEY As String, ByVal pstrWebConfigFilePath As String) As String
		' A missing file or a missing key yields an empty string. The first add node whose key
		' matches exactly, case included, wins.
		Dim strResult As String = ""
		Dim objDocument As XmlDocument
		Dim objNode As XmlNode
		Dim objNodelist As XmlNodeList

		Try

			If Not (System.IO.File.Exists(pstrWebConfigFilePath)) Then
				Throw (New FileNotFoundException())
			End If

			objDocument = New XmlDocument
			objDocument.XmlResolver = Nothing
			objDocument.Load(pstrWebConfigFilePath)

			objNodelist = objDocument.SelectNodes("/configuration/appSettings/add")
			For Each objNode In objNodelist
				If objNode.Attributes.GetNamedItem("key").Value = pstrMMSKEY Then
					strResult = objNode.Attributes.GetNamedItem("value").Value
					Exit For
				End If

			Next

		Catch ex As FileNotFoundException
			gobjDebugLog.LogError("GetViewDirValue_SPFFileService", ex.Message)
		Catch ex As Exception
			gobjDebugLog.LogError("GetViewDirValue_SPFFileService", ex.Message)
		Finally
			objDocument = Nothing
			objNodelist = Nothing
			objNode = Nothing
		End Try

		Return strResult

	End Function

	Public Function ListViewDisplay(ByRef rListview As ListView) As Boolean

		Dim blnOk As Boolean = True
		Dim objListItem As ListViewItem

		Try
			' With no active site there is no config path to read, so the list is left unchanged.
			If ActiveSite <> "" Then
				' The shared config sits in the SPFSharedSettings folder under the folder of the
				' site's ConfigSvc virtual directory.
				Dim strConfigPath As String = System.IO.Path.Combine(GetVirDirPath(ActiveSite & "ConfigSvc"), "SPFSharedSettings", "SPFAppServer.config")
				If File.Exists(strConfigPath) Then
					mcolProperties = New Collection
					mcolValues = New Collection
					BuildCollections(strConfigPath)

					' Rows are appended to whatever the list already holds. The tag marks
					' MMSViewDir as a virtual-directory setting and every other key as an app
					' setting, and AddCategories later maps these tags to categories.
					For lstIndex As Integer = 1 To mcolProperties.Count
						objListItem = rListview.Items.Add(mcolProperties(lstIndex))
						rListview.Items(objListItem.Index).SubItems.Add(mcolValues(lstIndex))
						If mcolProperties(lstIndex) = "MMSViewDir" Then
							objListItem.Tag = "VDirSetting"
						Else
							objListItem.Tag = "AppSetting"
						End If
					Next
				End If
			End If
		Catch ex As Exception
            gobjDebugLog.LogError("ListViewDisplay_SPFFileService", ex.Message)
            SPFMsgBox(SvrMgrErrorEnums.NoRecentHistory, MsgBoxStyle.Information)
            blnOk = False
        Finally
            objListItem = Nothing
        End Try

        Return blnOk

    End Function

    Private Function SaveValues(ByVal pobjSvrMgrPropCol As SvrMgrPropertiesCollection) As Boolean

        Dim blnReturn As Boolean = True
        Dim objDictionaryEntry As System.Collections.DictionaryEntry
        Dim objProperty As SvrMgrProperty
        Dim strProperty As String = ""

        Try
            For Each objDictionaryEntry In pobjSvrMgrPropCol
                'Get the SvrMgrProperty object from the DictionaryEntry
                objProperty = DirectCast(objDictionaryEntry.Value, SvrMgrProperty)

                'Save the value
                strProperty = objProperty.Name
                ' The view directory lives in IIS. It is created if missing or repointed if its
                ' path differs, and all sites are updated either way.
                If strProperty = "MMSViewDir" Then
                    Dim blnViewDirCreated As Boolean = False

                    'Check whether path is MMSViewDir Set the value for MMSViewDir
                    If Not DoesMMSViewVirDirExists("MMSViewDir") Then
                        CreateMMSViewDirVirtualDir("localhost", "MMSViewDir", objProperty.Value, True)
                        blnViewDirCreated = True
                    Else
                        If objProperty.Value <> GetMMSViewDirVirDirPath("MMSViewDir") Then
                            SetMMSViewDirVirDirPath("MMSViewDir", objProperty.Value)
                            blnViewDirCreated = True
                        End If
                    End If
                    UpdateMMSViewDirAllSites(objProperty.Value)
                Else
                    ' Other keys go to the active site's config only.
                    UpdateMMSKeyValueForActiveSite(strProperty, objProperty.Value)
                End If
            Next

        Catch ex As Exception
            ' Names the property being saved when the error occurred. Properties earlier in the
            ' loop are already written, and the rest are skipped.
            SPFMsgBox(SvrMgrResources.GetStringWithParameters(SvrMgrStringEnums.ErrorSaveProperty, strProperty))
            gobjDebugLog.LogError("SaveValues_SPFRemoteServices", ex.Message)
            blnReturn = False
        End Try

        Return blnReturn

    End Function

    Private Sub AddCategories(ByRef pobjSvrMgrPropCol As SvrMgrPropertiesCollection)

        Dim objDictionaryEntry As System.Collections.DictionaryEntry
        Dim objProperty As SvrMgrProperty

        For Each objDictionaryEntry In pobjSvrMgrPropCol
            objProperty = DirectCast(objDictionaryEntry.Value, SvrMgrProperty)
            ' Tags are compared case-insensitively. Any other tag leaves the category as it was.
            Select Case objProperty.TagString.ToUpper
                Case "APPSETTING"
                    objProperty.Catergory = GetString(SvrMgrStringEnums.AppSetting)
                Case "VDIRSETTING"
                    objProperty.Catergory = GetString(SvrMgrStringEnums.VirDirSetting)
            End Select
        Next

    End Sub

End Class
