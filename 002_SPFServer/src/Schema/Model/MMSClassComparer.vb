' Orders schema objects by the value of one property on one interface, for sorting collections
' whose items are either IObject instances or DictionaryEntry pairs holding them. The constructor
' fixes the interface UID, the property UID and the direction. Compare unwraps both arguments and
' reads the two property values. It compares dates through their Date parts and other values
' through Comparer.Default, then flips the sign for descending order. The typed overload forwards
' to the Object one.
Imports SPF.Diagnostics
Imports SPF.Server.Schema.Interface.Generated
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace Schema.Model
Public Class MMSClassComparer
    Implements IComparer

    Private mstrInterfaceDefUID As String
    Private mstrPropertyDefUID As String
    ''' <summary>
    ''' Applied only after the comparison; a value other than Ascending or Descending makes every
    ''' pair compare equal.
    ''' </summary>
    Private meSortOrder As MMSSortOrder

    Public Sub New(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String)
        Me.mstrInterfaceDefUID = pstrInterfaceDefUID
        Me.mstrPropertyDefUID = pstrPropertyDefUID
        Me.meSortOrder = MMSSortOrder.Ascending
    End Sub
    Public Sub New(ByVal pstrInterfaceDefUID As String, ByVal pstrPropertyDefUID As String, ByVal peSortOrder As MMSSortOrder)
        Me.mstrInterfaceDefUID = pstrInterfaceDefUID
        Me.mstrPropertyDefUID = pstrPropertyDefUID
        Me.meSortOrder = peSortOrder
    End Sub


    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim iResult As Integer = 0
        Dim first As DateTime = Nothing
        Dim second As DateTime = Nothing

        Try
            Dim xObj As IObject = Nothing
            Dim yObj As IObject = Nothing
            'Objects are comming from the class store as DictionaryEntry
            If TypeOf (x) Is DictionaryEntry And TypeOf (y) Is DictionaryEntry Then
                ' A DictionaryEntry whose Value is not an IObject leaves both objects Nothing,
                ' which is rejected below.
                If TypeOf (CType(x, DictionaryEntry).Value) Is IObject And TypeOf (CType(y, DictionaryEntry).Value) Is IObject Then
                    xObj = CType(CType(x, DictionaryEntry).Value, IObject)
                    yObj = CType(CType(y, DictionaryEntry).Value, IObject)
                End If
            ElseIf TypeOf (x) Is IObject And TypeOf (y) Is IObject Then
                xObj = CType(x, IObject)
                yObj = CType(y, IObject)
            End If

            ' Mixed arguments, such as one DictionaryEntry and one IObject, also end here; this
            ' exception is caught below and rethrown wrapped under code 1467.
            If xObj Is Nothing Or yObj Is Nothing Then
                Throw New SPFException(1339L, "ClassComparer Exception")
            End If
            Dim xValue As Object = Nothing
            ' A missing interface or property counts as a Nothing value rather than an error.
            If xObj.Interfaces(mstrInterfaceDefUID) IsNot Nothing AndAlso xObj.Interfaces(mstrInterfaceDefUID).Properties(mstrPropertyDefUID) IsNot Nothing Then
                xValue = xObj.Interfaces(mstrInterfaceDefUID).Properties(mstrPropertyDefUID).Value
            End If
            Dim yValue As Object = Nothing
            If yObj.Interfaces(mstrInterfaceDefUID) IsNot Nothing AndAlso yObj.Interfaces(mstrInterfaceDefUID).Properties(mstrPropertyDefUID) IsNot Nothing Then
                yValue = yObj.Interfaces(mstrInterfaceDefUID).Properties(mstrPropertyDefUID).Value
            End If
            ' Nothing sorts after any value: x Nothing with y set gives 1, the reverse gives -1,
            ' and both Nothing gives 0, so in descending order Nothing values come first.
            If xValue Is Nothing Then
                If yValue IsNot Nothing Then
                    iResult = 1
                End If
            Else
                If yValue Is Nothing Then
                    iResult = -1
                Else
                    Dim compareDate As Boolean = False
                    ' The type of x decides the path, so y must hold the same date type or the
                    ' cast fails and is reported as a comparison failure.
                    If TypeOf (xValue) Is DateTimeType Then
                        first = CType(xValue, DateTimeType).Date
                        second = CType(yValue, DateTimeType).Date
                        compareDate = True
                    ElseIf TypeOf (xValue) Is YMDType Then
                        first = CType(xValue, YMDType).Date
                        second = CType(yValue, YMDType).Date
                        compareDate = True
                    End If

                    If compareDate Then
                        iResult = first.CompareTo(second)
                    Else
                        ' The two values must be comparable with each other, for example two
                        ' strings or two numbers; otherwise Comparer.Default throws and the
                        ' failure is wrapped below.
                        iResult = Comparer.Default.Compare(xValue, yValue)
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New SPFException(1467L, "Could not compare the objects", ex)
        End Try

        If meSortOrder = MMSSortOrder.Ascending Then
            Return iResult
        ElseIf meSortOrder = MMSSortOrder.Descending Then
            ' Negating reverses the order: values 3 and 5 give a negative result ascending but a
            ' positive one descending, so 5 sorts first.
            Return -iResult
        Else
            Return 0
        End If

    End Function

    Public Function Compare(x As IObject, y As IObject) As Integer
        Dim iResult As Integer = Compare(CType(x, Object), CType(y, Object))

        Return iResult

    End Function
End Class

End Namespace
