Namespace Components.Core.Serialization
    ''' <summary>
    ''' Leaves out objects by class definition UID: one class given to the constructor, plus any
    ''' number added through AddExcludedClass.
    ''' </summary>
    Public Class MMSReporlSerializationWriter
        Inherits EFXmlSerializationWriter

#Region "Private Variables"

        Private mstrExcludeClass As String

        Private mstrExcludeClasses As List(Of String)

#End Region

#Region "Constructor"

        Public Sub New(ByVal pstrExcludeClass As String)
            MyBase.New()
            mstrExcludeClass = pstrExcludeClass
        End Sub

        Public Sub New(ByVal pstrExcludeClass As String, ByVal pstrColumnSetName As String)
            MyBase.New(pstrColumnSetName)
            mstrExcludeClass = pstrExcludeClass
        End Sub


        Public Sub New(ByVal pstrCollectionName As String, pstrColumnSetName As String, ByVal pstrExcludeClass As String)
            MyBase.New(pstrCollectionName, pstrColumnSetName, False)
            mstrExcludeClass = pstrExcludeClass
        End Sub


#End Region

#Region "Public Methods"

        ''' <summary>
        ''' The list is created on first use. Duplicates do no harm because only Contains is used on
        ''' it.
        ''' </summary>
        Public Sub AddExcludedClass(ByVal pstrExcludedClass As String)
            If mstrExcludeClasses Is Nothing Then
                mstrExcludeClasses = New List(Of String)
            End If
            mstrExcludeClasses.Add(pstrExcludedClass)
        End Sub

#End Region

#Region "Overrides"

        'Output object info except for passed class, if passed class is not under workflow template
        'this is because if the base class is attached at the top level, the data for it should 
        'not be ignored
        Protected Overrides Sub WriteStructureLevel(pobjStructure As Schema.Model.StructuredObjectCollection)
            Dim objStructuredObject As Schema.Model.StructuredObject
            Dim objItemEnumerator As IEnumerator = pobjStructure.GetEnumerator
            While objItemEnumerator.MoveNext
                objStructuredObject = CType(objItemEnumerator.Current, Schema.Model.StructuredObject)
                Dim blnExclude As Boolean = False
                If Not String.IsNullOrEmpty(mstrExcludeClass) Then
                    If objStructuredObject.IObject.ClassDefinitionUID = mstrExcludeClass Then
                        ' The constructor's class is kept when Parent.Parent is Nothing, that is
                        ' at the top of the structure. A class attached at the root therefore
                        ' still appears.
                        If Not objStructuredObject.Parent.Parent Is Nothing Then
                            blnExclude = True
                        End If
                    End If
                End If

                'Remove any classes that are being excluded, used mainly in mms changes to avoid getting the
                'refposition relationship when getting attach to methods for changes
                If Not mstrExcludeClasses Is Nothing AndAlso mstrExcludeClasses.Count > 0 Then
                    ' Classes added through AddExcludedClass are dropped at every level, including
                    ' the top.
                    If mstrExcludeClasses.Contains(objStructuredObject.IObject.ClassDefinitionUID) Then
                        blnExclude = True
                    End If
                End If
                ' An excluded object is dropped together with all its children, because recursion
                ' only happens for objects that are written.
                If Not blnExclude Then
                    MyBase.WriteStartElement("obj")
                    MyBase.WriteAttribute("obid", objStructuredObject.IObject.OBID)
                    Dim objDictionaryEnumerator As IDictionaryEnumerator = objStructuredObject.Properties.GetEnumerator
                    While objDictionaryEnumerator.MoveNext
                        MyBase.WriteAttribute(CType(objDictionaryEnumerator.Key, String), CType(objDictionaryEnumerator.Value, String))
                    End While
                    If objStructuredObject.Children.Count > 0 Then
                        Me.WriteStructureLevel(objStructuredObject.Children)
                    End If

                    MyBase.WriteEndElement()
                End If
            End While

        End Sub

        ''' <summary>
        ''' Left empty so that no dynamic properties are written.
        ''' </summary>
        Protected Overrides Sub WriteDynProperties(ByRef pobjProperties As Schema.Model.DynamicCollection, ByVal e As EFSerializerEventArgs)
            'Do nothing, we dont want any properties on OR link
        End Sub

#End Region

    End Class

End Namespace
