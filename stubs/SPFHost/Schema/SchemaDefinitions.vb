' Stand-in for the engineering-data server: the schema the server runs on, read from plain XML
' schema files (the server's core file ships beside SPFHost.dll; each plug-in ships its own). A
' file holds
'   <Domain UID=".." TablePrefix="DATA|SCHEMA"/>
'   <InterfaceDef UID=".." Class="layer class" Assembly="its assembly">
'       <PropertyDef UID=".." Type="String|Integer|Double|Boolean|DateTime"/>
'       <Implies UID="other interface def"/>
'   </InterfaceDef>
'   <ClassDef UID=".." Domain="default domain" [UniqueKey="prop def+prop def.."]> <Realizes UID="interface def" [Optional="True"]/> </ClassDef>
'   <RelDef UID=".." End1="interface def" End2="interface def"/>
'   <GraphDef UID=".."> <Path>+RelDef-RelDef</Path> </GraphDef>  (+ End1 to End2, - End2 to End1)
' An object has a layer for each interface its class def realizes (and those they imply) from the
' start; an optional one joins when it is added (Interfaces("X", True); attaching a workflow adds
' ISPFWorkflowItem) or set from XML, and a new object, not yet stored, takes it when first asked for.
' A later file may name an item again: a class def gains the interfaces it lists, an interface def
' gains its properties and, when it names a class, takes that class for its layer.
Imports System.Globalization
Imports System.Reflection
Imports System.Xml
Imports SPF.Server.Schema.Interface.Default
Imports SPF.Server.Schema.Model
Imports SPF.Server.Schema.Model.PropertyTypes

Namespace SPF.Server.Schema

    ''' <summary>How a property's value is held in memory (the store holds every value as text).</summary>
    Friend Enum PropertyKind
        Text
        [Integer]
        [Double]
        [Boolean]
        DateTime
    End Enum

    Friend Class PropertyDefInfo
        Public UID As String
        Public Kind As PropertyKind
        Public InterfaceDefUID As String
    End Class

    Friend Class InterfaceDefInfo
        Public UID As String
        Public ClassName As String
        Public AssemblyName As String
        Public ReadOnly Properties As New List(Of String)
        Public ReadOnly Implies As New List(Of String)
    End Class

    Friend Class ClassDefInfo
        Public UID As String
        Public DomainUID As String
        ''' <summary>The unique key definition (SPFUniqueKeyDef): the property defs whose values make an object's key.</summary>
        Public UniqueKeyDef As String
        Public ReadOnly Interfaces As New List(Of String)
        Public ReadOnly OptionalInterfaces As New List(Of String)
    End Class

    Friend Class RelDefInfo
        Public UID As String
        Public End1 As String
        Public End2 As String
    End Class

    Friend Class GraphDefInfo
        Public UID As String
        Public ReadOnly Paths As New List(Of String)
    End Class

    Friend NotInheritable Class SchemaDefinitions

        Private Shared ReadOnly mcolDomains As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly mcolInterfaceDefs As New Dictionary(Of String, InterfaceDefInfo)(StringComparer.Ordinal)
        Private Shared ReadOnly mcolClassDefs As New Dictionary(Of String, ClassDefInfo)(StringComparer.Ordinal)
        Private Shared ReadOnly mcolPropertyDefs As New Dictionary(Of String, PropertyDefInfo)(StringComparer.Ordinal)
        Private Shared ReadOnly mcolRelDefs As New Dictionary(Of String, RelDefInfo)(StringComparer.Ordinal)
        Private Shared ReadOnly mcolGraphDefs As New Dictionary(Of String, GraphDefInfo)(StringComparer.Ordinal)
        Private Shared ReadOnly mcolAssemblies As New Dictionary(Of String, Assembly)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The name of the server's core schema file, beside SPFHost.dll.</summary>
        Friend Const CoreSchemaFile As String = "SPFCoreSchema.xml"

        Private Sub New()
        End Sub

#Region "Loading"

        ''' <summary>Forgets every schema item and plug-in (before a store is opened anew).</summary>
        Friend Shared Sub Clear()
            mcolDomains.Clear()
            mcolInterfaceDefs.Clear()
            mcolClassDefs.Clear()
            mcolPropertyDefs.Clear()
            mcolRelDefs.Clear()
            mcolGraphDefs.Clear()
            mcolAssemblies.Clear()
        End Sub

        ''' <summary>Loads a plug-in assembly, whose classes the schema files may name as layers.</summary>
        Friend Shared Sub LoadPlugIn(ByVal pstrAssemblyFile As String)
            Dim lobjAssembly As Assembly = Assembly.LoadFrom(pstrAssemblyFile)
            mcolAssemblies(lobjAssembly.GetName().Name) = lobjAssembly
        End Sub

        ''' <summary>Reads a schema file and adds its items to those already read.</summary>
        Friend Shared Sub LoadFile(ByVal pstrFile As String)
            Dim lobjDocument As New XmlDocument()
            lobjDocument.Load(pstrFile)
            For Each lobjNode As XmlNode In lobjDocument.DocumentElement.ChildNodes
                Dim lobjElement As XmlElement = TryCast(lobjNode, XmlElement)
                If lobjElement Is Nothing Then Continue For
                Dim lstrUID As String = lobjElement.GetAttribute("UID")
                Select Case lobjElement.Name
                    Case "Domain"
                        mcolDomains(lstrUID) = lobjElement.GetAttribute("TablePrefix")
                    Case "InterfaceDef"
                        ReadInterfaceDef(lobjElement, lstrUID)
                    Case "ClassDef"
                        Dim lobjClassDef As ClassDefInfo = Nothing
                        If Not mcolClassDefs.TryGetValue(lstrUID, lobjClassDef) Then
                            lobjClassDef = New ClassDefInfo With {.UID = lstrUID}
                            mcolClassDefs.Add(lstrUID, lobjClassDef)
                        End If
                        If lobjElement.HasAttribute("Domain") Then lobjClassDef.DomainUID = lobjElement.GetAttribute("Domain")
                        If lobjElement.HasAttribute("UniqueKey") Then lobjClassDef.UniqueKeyDef = lobjElement.GetAttribute("UniqueKey")
                        For Each lobjRealizes As XmlElement In lobjElement.SelectNodes("Realizes")
                            Dim lcolInterfaces As List(Of String) = If(lobjRealizes.GetAttribute("Optional") = "True", lobjClassDef.OptionalInterfaces, lobjClassDef.Interfaces)
                            If Not lcolInterfaces.Contains(lobjRealizes.GetAttribute("UID")) Then lcolInterfaces.Add(lobjRealizes.GetAttribute("UID"))
                        Next
                    Case "RelDef"
                        mcolRelDefs(lstrUID) = New RelDefInfo With {.UID = lstrUID, .End1 = lobjElement.GetAttribute("End1"), .End2 = lobjElement.GetAttribute("End2")}
                    Case "GraphDef"
                        Dim lobjGraphDef As New GraphDefInfo With {.UID = lstrUID}
                        For Each lobjPath As XmlElement In lobjElement.SelectNodes("Path")
                            lobjGraphDef.Paths.Add(lobjPath.InnerText.Trim())
                        Next
                        mcolGraphDefs(lstrUID) = lobjGraphDef
                    Case Else
                        Throw New XmlException("Unknown schema item <" & lobjElement.Name & "> in " & pstrFile)
                End Select
            Next
        End Sub

        Private Shared Sub ReadInterfaceDef(ByVal pobjElement As XmlElement, ByVal pstrUID As String)
            Dim lobjInterfaceDef As InterfaceDefInfo = Nothing
            If Not mcolInterfaceDefs.TryGetValue(pstrUID, lobjInterfaceDef) Then
                lobjInterfaceDef = New InterfaceDefInfo With {.UID = pstrUID}
                mcolInterfaceDefs.Add(pstrUID, lobjInterfaceDef)
            End If
            If pobjElement.HasAttribute("Class") Then
                lobjInterfaceDef.ClassName = pobjElement.GetAttribute("Class")
                lobjInterfaceDef.AssemblyName = pobjElement.GetAttribute("Assembly")
            End If
            For Each lobjProperty As XmlElement In pobjElement.SelectNodes("PropertyDef")
                Dim lstrPropertyUID As String = lobjProperty.GetAttribute("UID")
                Dim lenuKind As PropertyKind = PropertyKind.Text
                Select Case lobjProperty.GetAttribute("Type")
                    Case "", "String"
                    Case "Integer" : lenuKind = PropertyKind.Integer
                    Case "Double" : lenuKind = PropertyKind.Double
                    Case "Boolean" : lenuKind = PropertyKind.Boolean
                    Case "DateTime" : lenuKind = PropertyKind.DateTime
                    Case Else
                        Throw New XmlException("Unknown property type " & lobjProperty.GetAttribute("Type") & " of " & lstrPropertyUID)
                End Select
                mcolPropertyDefs(lstrPropertyUID) = New PropertyDefInfo With {.UID = lstrPropertyUID, .Kind = lenuKind, .InterfaceDefUID = pstrUID}
                If Not lobjInterfaceDef.Properties.Contains(lstrPropertyUID) Then lobjInterfaceDef.Properties.Add(lstrPropertyUID)
            Next
            For Each lobjImplies As XmlElement In pobjElement.SelectNodes("Implies")
                If Not lobjInterfaceDef.Implies.Contains(lobjImplies.GetAttribute("UID")) Then lobjInterfaceDef.Implies.Add(lobjImplies.GetAttribute("UID"))
            Next
        End Sub

#End Region

#Region "Lookups"

        Friend Shared ReadOnly Property ClassDefs As ICollection(Of ClassDefInfo)
            Get
                Return mcolClassDefs.Values
            End Get
        End Property

        Friend Shared ReadOnly Property InterfaceDefs As ICollection(Of InterfaceDefInfo)
            Get
                Return mcolInterfaceDefs.Values
            End Get
        End Property

        Friend Shared ReadOnly Property PropertyDefs As ICollection(Of PropertyDefInfo)
            Get
                Return mcolPropertyDefs.Values
            End Get
        End Property

        Friend Shared ReadOnly Property RelDefs As ICollection(Of RelDefInfo)
            Get
                Return mcolRelDefs.Values
            End Get
        End Property

        Friend Shared ReadOnly Property GraphDefs As ICollection(Of GraphDefInfo)
            Get
                Return mcolGraphDefs.Values
            End Get
        End Property

        Friend Shared ReadOnly Property Domains As ICollection(Of String)
            Get
                Return mcolDomains.Keys
            End Get
        End Property

        Friend Shared Function ClassDef(ByVal pstrClassDefUID As String) As ClassDefInfo
            Dim lobjClassDef As ClassDefInfo = Nothing
            If pstrClassDefUID IsNot Nothing Then mcolClassDefs.TryGetValue(pstrClassDefUID, lobjClassDef)
            Return lobjClassDef
        End Function

        Friend Shared Function InterfaceDef(ByVal pstrInterfaceDefUID As String) As InterfaceDefInfo
            Dim lobjInterfaceDef As InterfaceDefInfo = Nothing
            If pstrInterfaceDefUID IsNot Nothing Then mcolInterfaceDefs.TryGetValue(pstrInterfaceDefUID, lobjInterfaceDef)
            Return lobjInterfaceDef
        End Function

        Friend Shared Function PropertyDef(ByVal pstrPropertyDefUID As String) As PropertyDefInfo
            Dim lobjPropertyDef As PropertyDefInfo = Nothing
            If pstrPropertyDefUID IsNot Nothing Then mcolPropertyDefs.TryGetValue(pstrPropertyDefUID, lobjPropertyDef)
            Return lobjPropertyDef
        End Function

        Friend Shared Function RelDef(ByVal pstrRelDefUID As String) As RelDefInfo
            Dim lobjRelDef As RelDefInfo = Nothing
            If pstrRelDefUID IsNot Nothing Then mcolRelDefs.TryGetValue(pstrRelDefUID, lobjRelDef)
            Return lobjRelDef
        End Function

        Friend Shared Function GraphDef(ByVal pstrGraphDefUID As String) As GraphDefInfo
            Dim lobjGraphDef As GraphDefInfo = Nothing
            If pstrGraphDefUID IsNot Nothing Then mcolGraphDefs.TryGetValue(pstrGraphDefUID, lobjGraphDef)
            Return lobjGraphDef
        End Function

        ''' <summary>The table prefix (DATA or SCHEMA) of the domain; a domain the schema does not name is DATA.</summary>
        Friend Shared Function TablePrefixOf(ByVal pstrDomainUID As String) As String
            Dim lstrPrefix As String = Nothing
            If pstrDomainUID IsNot Nothing AndAlso mcolDomains.TryGetValue(pstrDomainUID, lstrPrefix) AndAlso Not String.IsNullOrEmpty(lstrPrefix) Then Return lstrPrefix
            Return "DATA"
        End Function

        ''' <summary>Whether the class def realizes the interface as one its objects take when first asked for.</summary>
        Friend Shared Function IsOptionalInterface(ByVal pstrClassDefUID As String, ByVal pstrInterfaceDefUID As String) As Boolean
            Dim lobjClassDef As ClassDefInfo = ClassDef(pstrClassDefUID)
            Return lobjClassDef IsNot Nothing AndAlso lobjClassDef.OptionalInterfaces.Contains(pstrInterfaceDefUID)
        End Function

        ''' <summary>The interfaces of the class def's objects from the start: those it realizes (not optional), then those they imply, each once.</summary>
        Friend Shared Function InterfacesOf(ByVal pstrClassDefUID As String) As List(Of String)
            Dim lcolInterfaces As New List(Of String)
            Dim lobjClassDef As ClassDefInfo = ClassDef(pstrClassDefUID)
            If lobjClassDef Is Nothing Then Return lcolInterfaces
            Dim lintIndex As Integer = 0
            lcolInterfaces.AddRange(lobjClassDef.Interfaces)
            While lintIndex < lcolInterfaces.Count
                Dim lobjInterfaceDef As InterfaceDefInfo = InterfaceDef(lcolInterfaces(lintIndex))
                If lobjInterfaceDef IsNot Nothing Then
                    For Each lstrImplied As String In lobjInterfaceDef.Implies
                        If Not lcolInterfaces.Contains(lstrImplied) Then lcolInterfaces.Add(lstrImplied)
                    Next
                End If
                lintIndex += 1
            End While
            lcolInterfaces.Remove("IObject")
            Return lcolInterfaces
        End Function

#End Region

#Region "Objects"

        ''' <summary>
        ''' A new object of the class def: a layer per interface (the class the schema names, or a
        ''' plain layer), then the IObject core. The extra interfaces (an object's optional ones, as the store
        ''' read them) go before the class def's, each before the one before it, as each was added to the object
        ''' (a scheduler task's layer must come before the server's task layer its events go on to).
        ''' </summary>
        Friend Shared Function NewObject(ByVal pstrClassDefUID As String, Optional ByVal pcolExtraInterfaces As IEnumerable(Of String) = Nothing) As IObjectDefault
            Dim lcolInterfaces As List(Of String) = InterfacesOf(pstrClassDefUID)
            If pcolExtraInterfaces IsNot Nothing Then
                For Each lstrInterface As String In pcolExtraInterfaces
                    If lstrInterface <> "IObject" AndAlso Not lcolInterfaces.Contains(lstrInterface) Then lcolInterfaces.Insert(0, lstrInterface)
                Next
            End If
            Dim lcolLayers As New List(Of InterfaceBase)
            For Each lstrInterface As String In lcolInterfaces
                lcolLayers.Add(NewLayer(lstrInterface))
            Next
            Dim lobjCore As New IObjectDefault(pstrClassDefUID)
            lcolLayers.Add(lobjCore)
            InterfaceBase.Link(lcolLayers)
            Return lobjCore
        End Function

        ''' <summary>The layer of the interface def: an instance of the class its schema names, else a plain layer.</summary>
        Friend Shared Function NewLayer(ByVal pstrInterfaceDefUID As String) As InterfaceBase
            Dim lobjInterfaceDef As InterfaceDefInfo = InterfaceDef(pstrInterfaceDefUID)
            If lobjInterfaceDef Is Nothing OrElse String.IsNullOrEmpty(lobjInterfaceDef.ClassName) Then Return New PlainInterface(pstrInterfaceDefUID)
            Dim lobjType As Type = FindType(lobjInterfaceDef.ClassName, lobjInterfaceDef.AssemblyName)
            If lobjType Is Nothing Then
                Throw New TypeLoadException("The layer class " & lobjInterfaceDef.ClassName & " of " & pstrInterfaceDefUID & " is not in assembly " & lobjInterfaceDef.AssemblyName & " (is the plug-in loaded?)")
            End If
            Return DirectCast(Activator.CreateInstance(lobjType, New Object() {False}), InterfaceBase)
        End Function

        Private Shared Function FindType(ByVal pstrClassName As String, ByVal pstrAssemblyName As String) As Type
            Dim lobjAssembly As Assembly = Nothing
            If String.IsNullOrEmpty(pstrAssemblyName) OrElse pstrAssemblyName = GetType(SchemaDefinitions).Assembly.GetName().Name Then
                lobjAssembly = GetType(SchemaDefinitions).Assembly
            ElseIf Not mcolAssemblies.TryGetValue(pstrAssemblyName, lobjAssembly) Then
                lobjAssembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = pstrAssemblyName)
            End If
            If lobjAssembly Is Nothing Then Return Nothing
            Return lobjAssembly.GetType(pstrClassName, False)
        End Function

#End Region

#Region "Property values"

        ''' <summary>How the property's values are held; a property the schema does not name keeps what it is given.</summary>
        Friend Shared Function KindOf(ByVal pstrPropertyDefUID As String) As PropertyKind?
            Dim lobjPropertyDef As PropertyDefInfo = PropertyDef(pstrPropertyDefUID)
            If lobjPropertyDef Is Nothing Then Return Nothing
            Return lobjPropertyDef.Kind
        End Function

        ''' <summary>The value as the property holds it: text and other values are turned into the property's type.</summary>
        Friend Shared Function Coerce(ByVal pstrPropertyDefUID As String, ByVal pobjValue As Object) As Object
            Dim lenuKind As PropertyKind? = KindOf(pstrPropertyDefUID)
            If Not lenuKind.HasValue OrElse pobjValue Is Nothing Then Return pobjValue
            If TypeOf pobjValue Is String Then Return FromText(DirectCast(pobjValue, String), lenuKind.Value)
            Select Case lenuKind.Value
                Case PropertyKind.Text
                    Return ToText(pobjValue)
                Case PropertyKind.DateTime
                    If TypeOf pobjValue Is Date Then Return New DateTimeType(CDate(pobjValue))
                    If TypeOf pobjValue Is SPFDate Then Return New DateTimeType(DirectCast(pobjValue, SPFDate).ServerDate)
                Case PropertyKind.Double
                    If TypeOf pobjValue Is IConvertible AndAlso Not TypeOf pobjValue Is Boolean Then Return Convert.ToDouble(pobjValue, CultureInfo.InvariantCulture)
                Case PropertyKind.Integer
                    If TypeOf pobjValue Is IConvertible AndAlso Not TypeOf pobjValue Is Boolean Then Return Convert.ToInt32(pobjValue, CultureInfo.InvariantCulture)
            End Select
            Return pobjValue
        End Function

        ''' <summary>The value in the store's text form (dates as yyyy/MM/dd-HH:mm:ss:fff, numbers invariant).</summary>
        Friend Shared Function ToText(ByVal pobjValue As Object) As String
            If pobjValue Is Nothing Then Return Nothing
            If TypeOf pobjValue Is Date Then Return SPFDate.CreateServer(pobjValue).ToServerString()
            If TypeOf pobjValue Is Double Then Return DirectCast(pobjValue, Double).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf pobjValue Is IFormattable Then Return DirectCast(pobjValue, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return pobjValue.ToString()
        End Function

        ''' <summary>The stored text as a value of the property's type; empty text is no date and no number.</summary>
        Friend Shared Function FromText(ByVal pstrText As String, ByVal penuKind As PropertyKind) As Object
            If pstrText Is Nothing Then Return Nothing
            Select Case penuKind
                Case PropertyKind.DateTime
                    If pstrText.Trim().Length = 0 Then Return Nothing
                    Return New DateTimeType(pstrText)
                Case PropertyKind.Integer
                    Dim lintValue As Integer
                    If Integer.TryParse(pstrText, NumberStyles.Integer, CultureInfo.InvariantCulture, lintValue) Then Return lintValue
                    If pstrText.Trim().Length = 0 Then Return Nothing
                Case PropertyKind.Double
                    Dim ldblValue As Double
                    If Double.TryParse(pstrText, NumberStyles.Float, CultureInfo.InvariantCulture, ldblValue) Then Return ldblValue
                    If pstrText.Trim().Length = 0 Then Return Nothing
                Case PropertyKind.Boolean
                    Select Case pstrText.Trim().ToUpperInvariant()
                        Case "TRUE", "1" : Return True
                        Case "FALSE", "0" : Return False
                        Case "" : Return Nothing
                    End Select
            End Select
            Return pstrText
        End Function

#End Region

    End Class

End Namespace
