' Implements the IMMSLoaderInstruction interface on a schema object entirely by delegation, with
' no state of its own. Each property keeps its value on a sibling interface (IInstruction,
' IRefObject or IRefRel) of the same object, found by name through the inherited Interfaces
' lookup, and reads or writes it there. The Transaction and Transform getters search the
' relationships where this object is end 2 and return the object at end 1. Execute and the
' object-level lifecycle, copy, validation and relationship methods fetch the next implementation
' with MyNext and call the same member on it, so a derived class changes one step by overriding
' that one method.
Imports SPF.Server.Schema.Model

Namespace Schema.Interface.Generated
Partial Public MustInherit Class IMMSLoaderInstructionBase
    Inherits SPF.Server.Schema.Model.InterfaceBase
    Implements IMMSLoaderInstruction

#Region " Construction "
    ''' <summary>
    ''' Hands the interface name "IMMSLoaderInstruction" and the caller's flag to InterfaceBase,
    ''' which decides what the flag does. Being Protected on a MustInherit class, it can only be
    ''' reached from a derived class's constructor.
    ''' </summary>
    Protected Sub New(ByVal pblnInstantiateRequiredItems As Boolean)
        MyBase.New("IMMSLoaderInstruction", pblnInstantiateRequiredItems)
    End Sub
#End Region

#Region " IInstruction.TransformRequired - Member Implementation "

    ''' <summary>
    ''' The value lives on the object's IInstruction interface. When that interface is missing, the
    ''' getter's Return Nothing yields False, the Boolean default, so a caller cannot tell a missing
    ''' IInstruction from a stored False.
    ''' </summary>
    Public Property TransformRequired() As Boolean Implements IMMSLoaderInstruction.TransformRequired
        Get
            Dim objIInstruction As IInstruction
            objIInstruction = Me.Interfaces("IInstruction")
            If objIInstruction IsNot Nothing Then
                Return objIInstruction.TransformRequired
            End If
            Return Nothing
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the getter, the setter does not check for Nothing, so writing
            ' TransformRequired requires the object to carry IInstruction.
            Dim objIInstruction As IInstruction
            objIInstruction = Me.Interfaces("IInstruction")
            objIInstruction.TransformRequired = Value
        End Set
    End Property
#End Region

#Region " IRefObject.RefClass - Member Implementation "

    ''' <summary>
    ''' The value is kept on the IRefObject interface. If IRefObject is absent, the getter returns
    ''' Nothing rather than raising an error.
    ''' </summary>
    Public Property RefClass() As String Implements IMMSLoaderInstruction.RefClass
        Get
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            If objIRefObject IsNot Nothing Then
                Return objIRefObject.RefClass
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' The setter does not guard against a missing IRefObject, so assigning RefClass
            ' requires that interface to be present.
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            objIRefObject.RefClass = Value
        End Set
    End Property
#End Region

#Region " IRefObject.RefUID - Member Implementation "

    ''' <summary>
    ''' Same pattern as RefClass: the getter reads from IRefObject and gives Nothing when the
    ''' interface is missing.
    ''' </summary>
    Public Property RefUID() As String Implements IMMSLoaderInstruction.RefUID
        Get
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            If objIRefObject IsNot Nothing Then
                Return objIRefObject.RefUID
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' The setter requires IRefObject, because it dereferences the lookup result without a
            ' check.
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            objIRefObject.RefUID = Value
        End Set
    End Property
#End Region

#Region " IRefObject.RefName - Member Implementation "

    ''' <summary>
    ''' RefName is also stored on IRefObject. RefClass, RefUID, RefName and ContainerName all read
    ''' and write the one interface instance that Interfaces returns for that name.
    ''' </summary>
    Public Property RefName() As String Implements IMMSLoaderInstruction.RefName
        Get
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            If objIRefObject IsNot Nothing Then
                Return objIRefObject.RefName
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' A write requires IRefObject. Only the getter tolerates its absence.
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            objIRefObject.RefName = Value
        End Set
    End Property
#End Region

#Region " IRefObject.ContainerName - Member Implementation "

    ''' <summary>
    ''' The getter returns ContainerName from IRefObject, or Nothing when the object lacks that
    ''' interface.
    ''' </summary>
    Public Property ContainerName() As String Implements IMMSLoaderInstruction.ContainerName
        Get
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            If objIRefObject IsNot Nothing Then
                Return objIRefObject.ContainerName
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' The setter does not check for Nothing, so IRefObject must exist before ContainerName
            ' is assigned.
            Dim objIRefObject As IRefObject
            objIRefObject = Me.Interfaces("IRefObject")
            objIRefObject.ContainerName = Value
        End Set
    End Property
#End Region

#Region " IRefRel.RefDefUID - Member Implementation "

    ''' <summary>
    ''' The relationship-reference properties (RefDefUID, RefUID1, RefUID2) are kept on the IRefRel
    ''' interface. Each getter returns Nothing when IRefRel is missing.
    ''' </summary>
    Public Property RefDefUID() As String Implements IMMSLoaderInstruction.RefDefUID
        Get
            Dim objIRefRel As IRefRel
            objIRefRel = Me.Interfaces("IRefRel")
            If objIRefRel IsNot Nothing Then
                Return objIRefRel.RefDefUID
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' The setter requires IRefRel, because it writes through the lookup result directly.
            Dim objIRefRel As IRefRel
            objIRefRel = Me.Interfaces("IRefRel")
            objIRefRel.RefDefUID = Value
        End Set
    End Property
#End Region

#Region " IRefRel.RefUID1 - Member Implementation "

    ''' <summary>
    ''' RefUID1 is read from IRefRel, with Nothing returned when that interface is absent.
    ''' </summary>
    Public Property RefUID1() As String Implements IMMSLoaderInstruction.RefUID1
        Get
            Dim objIRefRel As IRefRel
            objIRefRel = Me.Interfaces("IRefRel")
            If objIRefRel IsNot Nothing Then
                Return objIRefRel.RefUID1
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' Writing RefUID1 requires IRefRel to be present.
            Dim objIRefRel As IRefRel
            objIRefRel = Me.Interfaces("IRefRel")
            objIRefRel.RefUID1 = Value
        End Set
    End Property
#End Region

#Region " IRefRel.RefUID2 - Member Implementation "

    ''' <summary>
    ''' RefUID2 follows the same rule as RefUID1: it is read from IRefRel, or Nothing when IRefRel
    ''' is missing.
    ''' </summary>
    Public Property RefUID2() As String Implements IMMSLoaderInstruction.RefUID2
        Get
            Dim objIRefRel As IRefRel
            objIRefRel = Me.Interfaces("IRefRel")
            If objIRefRel IsNot Nothing Then
                Return objIRefRel.RefUID2
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' Writing RefUID2 requires IRefRel, because the setter does not check for Nothing.
            Dim objIRefRel As IRefRel
            objIRefRel = Me.Interfaces("IRefRel")
            objIRefRel.RefUID2 = Value
        End Set
    End Property
#End Region

#Region " TransactionInstructions.Transaction - Member Implementation "

    ''' <summary>
    ''' Parameterless overload that passes False as pblnCacheOnly to the overload below.
    ''' </summary>
    Public Function GetTransaction() As SPF.Server.Schema.Interface.Generated.IObject Implements SPF.Server.Schema.Interface.Generated.IMMSLoaderInstruction.GetTransaction
        Return GetTransaction(False)
    End Function

    Public Function GetTransaction(ByVal pblnCacheOnly As Boolean) As SPF.Server.Schema.Interface.Generated.IObject Implements SPF.Server.Schema.Interface.Generated.IMMSLoaderInstruction.GetTransaction
        Dim objRel As IRel

        ' Searches only relationships where this instruction is end 2, asking GetRel for the
        ' TransactionInstructions definition and passing the cache-only flag straight through.
        objRel = Me.GetEnd2Relationships.GetRel("TransactionInstructions", pblnCacheOnly)
        If objRel IsNot Nothing Then
            ' The transaction is the end-1 object of that relationship, converted to its IObject
            ' interface before it is returned.
            Return objRel.GetEnd1.ToInterface("IObject")
        End If

        ' Nothing here means GetRel found no TransactionInstructions relationship for this object.
        Return Nothing
    End Function
#End Region

#Region " InstructionsForTransform.Transform - Member Implementation "

    ''' <summary>
    ''' Parameterless overload that passes False as pblnCacheOnly to the overload below.
    ''' </summary>
    Public Function GetTransform() As SPF.Server.Schema.Interface.Generated.ITransform Implements SPF.Server.Schema.Interface.Generated.IMMSLoaderInstruction.GetTransform
        Return GetTransform(False)
    End Function

    Public Function GetTransform(ByVal pblnCacheOnly As Boolean) As SPF.Server.Schema.Interface.Generated.ITransform Implements SPF.Server.Schema.Interface.Generated.IMMSLoaderInstruction.GetTransform
        Dim objRel As IRel

        ' Same end-2 search as GetTransaction, but for the InstructionsForTransform relationship
        ' definition.
        objRel = Me.GetEnd2Relationships.GetRel("InstructionsForTransform", pblnCacheOnly)
        If objRel IsNot Nothing Then
            ' The transform is the end-1 object, returned through its ITransform interface. If no
            ' such relationship exists, the function falls through to Nothing.
            Return objRel.GetEnd1.ToInterface("ITransform")
        End If

        Return Nothing
    End Function
#End Region

#Region " IRefObject.GetClassForReferenceObject - Member Implementation "

    ''' <summary>
    ''' Unlike the property getters, this lookup does not check for Nothing, so calling it requires
    ''' IRefObject. The result is whatever IRefObject's own method returns.
    ''' </summary>
    Public Function GetClassForReferenceObject() As IClassDef Implements Schema.Interface.Generated.IMMSLoaderInstruction.GetClassForReferenceObject
        Dim objIRefObject As IRefObject
        objIRefObject = Me.Interfaces("IRefObject")
        Return objIRefObject.GetClassForReferenceObject()
    End Function
#End Region

#Region " IRefObject.GetReferenceObject - Member Implementation "

    ''' <summary>
    ''' Requires IRefObject, like GetClassForReferenceObject. The returned object comes unchanged
    ''' from IRefObject.GetReferenceObject.
    ''' </summary>
    Public Function GetReferenceObject() As IObject Implements Schema.Interface.Generated.IMMSLoaderInstruction.GetReferenceObject
        Dim objIRefObject As IRefObject
        objIRefObject = Me.Interfaces("IRefObject")
        Return objIRefObject.GetReferenceObject()
    End Function
#End Region

#Region " IRefRel.GetReferenceRelationshipDefinition - Member Implementation "

    ''' <summary>
    ''' Requires IRefRel, because the result of the Interfaces lookup is used without a check. The
    ''' relationship definition is produced by IRefRel itself.
    ''' </summary>
    Public Function GetReferenceRelationshipDefinition() As IRelDef Implements Schema.Interface.Generated.IMMSLoaderInstruction.GetReferenceRelationshipDefinition
        Dim objIRefRel As IRefRel
        objIRefRel = Me.Interfaces("IRefRel")
        Return objIRefRel.GetReferenceRelationshipDefinition()
    End Function
#End Region

#Region " IRefRel.GetReferenceEnd1Object - Member Implementation "

    ''' <summary>
    ''' Forwards to IRefRel and requires that interface to be present.
    ''' </summary>
    Public Function GetReferenceEnd1Object() As IObject Implements Schema.Interface.Generated.IMMSLoaderInstruction.GetReferenceEnd1Object
        Dim objIRefRel As IRefRel
        objIRefRel = Me.Interfaces("IRefRel")
        Return objIRefRel.GetReferenceEnd1Object()
    End Function
#End Region

#Region " IRefRel.GetReferenceEnd2Object - Member Implementation "

    ''' <summary>
    ''' Forwards to IRefRel and requires that interface to be present. It mirrors
    ''' GetReferenceEnd1Object for the other end.
    ''' </summary>
    Public Function GetReferenceEnd2Object() As IObject Implements Schema.Interface.Generated.IMMSLoaderInstruction.GetReferenceEnd2Object
        Dim objIRefRel As IRefRel
        objIRefRel = Me.Interfaces("IRefRel")
        Return objIRefRel.GetReferenceEnd2Object()
    End Function
#End Region

#Region " Instruction Delegate Methods "

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this forwarder, so stepping into Execute
    ''' continues in the next implementation. The single Overridable method serves both
    ''' IMMSLoaderInstruction.Execute and IInstruction.Execute, so one override in a derived class
    ''' covers calls through either interface.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overridable Sub Execute() Implements Schema.Interface.Generated.IMMSLoaderInstruction.Execute, Schema.Interface.Generated.IInstruction.Execute
        Dim objNext As SPF.Server.Schema.Interface.Generated.IInstruction
        ' MyNext("IInstruction") supplies the next implementation of the instruction behaviour.
        ' Calling Execute on it, rather than on Me, keeps this method from recursing into itself.
        objNext = Me.MyNext("IInstruction")

        ' No check for Nothing: Execute requires that a next IInstruction implementation exists.
        objNext.Execute()
    End Sub

#End Region

#Region " Object Level Delegate Methods "

    ''' <summary>
    ''' Every method in this region fetches the next IObject implementation with MyNext("IObject")
    ''' and calls the same member with the same arguments, returning its result unchanged. None of
    ''' them adds behaviour, and all carry DebuggerStepThrough so the debugger passes through to the
    ''' real implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub Commit()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.Commit()
    End Sub

    ''' <summary>
    ''' The Boolean from the next implementation's Validate is returned as is. No validation happens
    ''' at this level.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Validate() As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.Validate()
    End Function

    ''' <summary>
    ''' The event arguments are handed on unchanged, so whatever the next implementation records in
    ''' e is what the caller sees.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnValidate(e As SPF.Server.Schema.Model.ValidateEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnValidate(e)
    End Sub

    ''' <summary>
    ''' Delete() and Delete(pblnSuppressEvents) each forward to the matching overload on the next
    ''' implementation, not to each other. Overriding one overload here therefore does not change
    ''' calls made through the other.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub Delete()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.Delete()
    End Sub

    ''' <summary>
    ''' The deletion hooks OnDeleting, OnDelete and OnDeleted are forwarded independently. This
    ''' class imposes no order among them and leaves that to the code that raises them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnDeleting(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnDeleting(e)
    End Sub

    ''' <summary>
    ''' Forwards the post-delete notification with its suppressible event arguments unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnDeleted(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnDeleted(e)
    End Sub

    ''' <summary>
    ''' Forwards the delete notification. Like its siblings, it depends on MyNext returning an
    ''' object.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnDelete(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnDelete(e)
    End Sub

    ''' <summary>
    ''' The suppress-events overload goes straight to the same overload on the next implementation,
    ''' with the flag passed unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub Delete(pblnSuppressEvents As Boolean)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.Delete(pblnSuppressEvents)
    End Sub

    ''' <summary>
    ''' Terminate() and Terminate(pblnSuppressEvents) are forwarded separately, in the same way as
    ''' the two Delete overloads.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub Terminate()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.Terminate()
    End Sub

    ''' <summary>
    ''' Forwards the post-terminate notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnTerminated(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnTerminated(e)
    End Sub

    ''' <summary>
    ''' Forwards the terminate notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnTerminate(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnTerminate(e)
    End Sub

    ''' <summary>
    ''' Forwards the pre-terminate notification with its cancel arguments. Any decision recorded in
    ''' e is made downstream, not here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnTerminating(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnTerminating(e)
    End Sub

    ''' <summary>
    ''' The flag reaches the next implementation's Terminate overload untouched.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub Terminate(pblnSuppressEvents As Boolean)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.Terminate(pblnSuppressEvents)
    End Sub

    ''' <summary>
    ''' DoDelete is forwarded on its own, independently of Delete. This class does not call it as
    ''' part of Delete.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub DoDelete()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.DoDelete()
    End Sub

    ''' <summary>
    ''' The three BeginUpdate overloads (no arguments, claim validation, and claim validation plus
    ''' event suppression) each forward to their own counterpart. None of them supplies defaults for
    ''' the others.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.BeginUpdate()
    End Sub

    ''' <summary>
    ''' Forwards the post-update notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnUpdated(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnUpdated(e)
    End Sub

    ''' <summary>
    ''' Forwards the pre-update notification with its cancel arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnUpdating(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnUpdating(e)
    End Sub

    ''' <summary>
    ''' The update-validation hook is forwarded separately from OnUpdating. Overriding one leaves
    ''' the other delegating.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnUpdatingValidation(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnUpdatingValidation(e)
    End Sub

    ''' <summary>
    ''' Forwards the update notification with its UpdateEventArgs unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnUpdate(e As SPF.Server.Schema.Model.UpdateEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnUpdate(e)
    End Sub

    ''' <summary>
    ''' Forwards the post-create notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCreated(e As SPF.Server.Schema.Model.SuppressibleEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCreated(e)
    End Sub

    ''' <summary>
    ''' The method dictionary returned by the next implementation is passed back unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetMethodsForConfig(e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetMethodsForConfig(e)
    End Function

    ''' <summary>
    ''' The hook paired with GetMethodsForConfig is forwarded on its own, with the same
    ''' GetMethodsArgs type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnGetMethodsForConfig(e As SPF.Server.Schema.Model.GetMethodsArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnGetMethodsForConfig(e)
    End Sub

    ''' <summary>
    ''' RollBack does no work at this level. Undoing changes is left entirely to the next
    ''' implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub RollBack()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.RollBack()
    End Sub

    ''' <summary>
    ''' The GetEdgeDefsForRealizedInterfaces variants (role-specific, no arguments, and flag plus
    ''' configuration) each reach the matching member on the next implementation, not one another.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfacesForRole(pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetEdgeDefsForRealizedInterfacesForRole(pobjConfig)
    End Function

    ''' <summary>
    ''' The parameterless variant is forwarded as is. It does not supply default role or
    ''' configuration arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfaces() As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetEdgeDefsForRealizedInterfaces()
    End Function

    ''' <summary>
    ''' Both the role flag and the configuration item are passed on unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetEdgeDefsForRealizedInterfaces(pblnForRole As Boolean, pobjConfig As ISPFConfigurationItem) As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetEdgeDefsForRealizedInterfaces(pblnForRole, pobjConfig)
    End Function

    ''' <summary>
    ''' The create-validation hook is forwarded separately from OnCreating.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCreatingValidation(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCreatingValidation(e)
    End Sub

    ''' <summary>
    ''' Forwards the pre-create notification with its cancel arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCreating(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCreating(e)
    End Sub

    ''' <summary>
    ''' The four Copy overloads (object graph; none; container; graph, container and suppress flag)
    ''' each go to their own counterpart. A derived class overriding one must consider the other
    ''' three.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Copy(pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.Copy(pobjObjectGraph)
    End Function

    ''' <summary>
    ''' FinishUpdate is forwarded independently of BeginUpdate. This class tracks no update state
    ''' between the two calls.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub FinishUpdate()
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.FinishUpdate()
    End Sub

    ''' <summary>
    ''' The parameterless Copy returns whatever object the next implementation creates.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Copy() As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.Copy()
    End Function

    ''' <summary>
    ''' Forwards the pre-copy notification with its cancel arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCopying(e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCopying(e)
    End Sub

    ''' <summary>
    ''' Forwards the post-copy notification with its CopyEventArgs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCopied(e As SPF.Server.Schema.Model.CopyEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCopied(e)
    End Sub

    ''' <summary>
    ''' Forwards the copy notification with its CopyEventArgs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCopy(e As SPF.Server.Schema.Model.CopyEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCopy(e)
    End Sub

    ''' <summary>
    ''' The claim-validation flag is passed on unchanged to the one-argument overload.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.BeginUpdate(pblnValidateClaim)
    End Sub

    ''' <summary>
    ''' Both flags reach the two-argument overload in the same order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub BeginUpdate(pblnValidateClaim As Boolean, pblnSuppressEvents As Boolean)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.BeginUpdate(pblnValidateClaim, pblnSuppressEvents)
    End Sub

    ''' <summary>
    ''' The decision on whether an interface is copied comes entirely from the next implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsInterfaceToBeCopied(pstrInterfaceDefUID As String) As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsInterfaceToBeCopied(pstrInterfaceDefUID)
    End Function

    ''' <summary>
    ''' Forwards the create notification with its CreateEventArgs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnCreate(e As SPF.Server.Schema.Model.CreateEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnCreate(e)
    End Sub

    ''' <summary>
    ''' The relationship dictionary for the given edge definition UID comes straight from the next
    ''' implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetRels(pstrEdgeDefUID As String) As SPF.Server.Schema.Collections.IRelDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetRels(pstrEdgeDefUID)
    End Function

    ''' <summary>
    ''' Like IsInterfaceToBeCopied, this makes no decision of its own and returns the next
    ''' implementation's answer.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsPropertyToBeCopied(pstrPropertyDefUID As String) As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsPropertyToBeCopied(pstrPropertyDefUID)
    End Function


    ''' <summary>
    ''' The argument order is kept: the new property comes first and the source property second.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub SetValueOnCopy(pobjNewProperty As SPF.Server.Schema.Model.IProperty, pobjProperty As SPF.Server.Schema.Model.IProperty)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.SetValueOnCopy(pobjNewProperty, pobjProperty)
    End Sub

    ''' <summary>
    ''' The argument order is kept: the new object comes first and the source object second.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub SetUIDOnCopy(pobjNewObject As SPF.Server.Schema.Interface.Generated.IObject, pobjObject As SPF.Server.Schema.Interface.Generated.IObject)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.SetUIDOnCopy(pobjNewObject, pobjObject)
    End Sub

    ''' <summary>
    ''' pobjGRDDArgs is declared ByRef and passed on as ByRef, so if the next implementation assigns
    ''' a different object to it, the caller receives that object.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetRelDefsForDragDrop(pobjSourceObject As SPF.Server.Schema.Interface.Generated.IObject, pobjUserAccessGroups As SPF.Server.Schema.Collections.IObjectDictionary, ByRef pobjGRDDArgs As SPF.Server.Schema.Model.GetRelDefsForDragDropArgs) As SPF.Server.Schema.Model.StructuredObjectCollection
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetRelDefsForDragDrop(pobjSourceObject, pobjUserAccessGroups, pobjGRDDArgs)
    End Function

    ''' <summary>
    ''' Forwards the relationship-removed notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipRemoved(e As SPF.Server.Schema.Model.RelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnRelationshipRemoved(e)
    End Sub

    ''' <summary>
    ''' Forwards the relationship-removing notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipRemoving(e As SPF.Server.Schema.Model.RelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnRelationshipRemoving(e)
    End Sub

    ''' <summary>
    ''' Forwards the relationship-added notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdded(e As SPF.Server.Schema.Model.RelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnRelationshipAdded(e)
    End Sub

    ''' <summary>
    ''' Both the valid-roles dictionary and the arguments are passed on, and the resulting
    ''' dictionary is returned unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetMethodsForRHMConsideration(pobjValidRoles As SPF.Server.Schema.Collections.IObjectDictionary, e As SPF.Server.Schema.Model.GetMethodsArgs) As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetMethodsForRHMConsideration(pobjValidRoles, e)
    End Function


    ''' <summary>
    ''' The deletion status is reported by the next implementation, not tracked here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsDeletedObj() As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsDeletedObj()
    End Function

    ''' <summary>
    ''' The termination status is reported by the next implementation, not tracked here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsTerminated() As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsTerminated()
    End Function

    ''' <summary>
    ''' Forwards the relationship-add notification, separately from OnRelationshipAdded and
    ''' OnRelationshipAdding.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdd(e As SPF.Server.Schema.Model.RelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnRelationshipAdd(e)
    End Sub

    ''' <summary>
    ''' Forwards the relationship-adding notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipAdding(e As SPF.Server.Schema.Model.RelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnRelationshipAdding(e)
    End Sub

    ''' <summary>
    ''' The edge count for the definition UID is returned from the next implementation unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetEdgeCount(pstrDefUID As String) As Integer
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetEdgeCount(pstrDefUID)
    End Function


    ''' <summary>
    ''' Copy into a container is forwarded to the container overload on the next implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Copy(pobjContainer As SPF.Server.Schema.Collections.IContainer) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.Copy(pobjContainer)
    End Function

    ''' <summary>
    ''' All three arguments are forwarded in order to the matching Copy overload.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Copy(pobjObjectGraph As SPF.Server.Schema.Collections.IObjectDictionary, pobjContainer As SPF.Server.Schema.Collections.IContainer, pblnSuppressEvents As Boolean) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.Copy(pobjObjectGraph, pobjContainer, pblnSuppressEvents)
    End Function

    ''' <summary>
    ''' Forwards the relationship-updating notification.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub OnRelationshipUpdating(e As SPF.Server.Schema.Model.RelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.OnRelationshipUpdating(e)
    End Sub

    ''' <summary>
    ''' The icon name comes from the next implementation. The prefix and suffix hooks below are
    ''' forwarded separately and are not combined here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetIconName() As String
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetIconName()
    End Function

    ''' <summary>
    ''' Forwards the icon-name prefix request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function OnGetIconNamePrefix() As String
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.OnGetIconNamePrefix()
    End Function

    ''' <summary>
    ''' Forwards the icon-name suffix request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function OnGetIconNameSuffix() As String
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.OnGetIconNameSuffix()
    End Function

    ''' <summary>
    ''' The object produced by conflict resolution is returned as received from the next
    ''' implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function ResolveConflicts(pobjChanges As SPF.Server.Schema.Model.CompareObjectsResult) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.ResolveConflicts(pobjChanges)
    End Function

    ''' <summary>
    ''' The configuration item comes from the next implementation, not from state held here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetConfig() As ISPFConfigurationItem
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetConfig()
    End Function


    ''' <summary>
    ''' The domain comes from the next implementation, not from state held here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetDomain() As ISPFDomain
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetDomain()
    End Function

    ''' <summary>
    ''' The call is written GetEquivalentUIDInParentConfig with a capital I. Visual Basic names are
    ''' case-insensitive, so it binds to the same member this method overrides.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetEquivalentUIDinParentConfig() As String
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetEquivalentUIDInParentConfig()
    End Function

    ''' <summary>
    ''' phshprocessedObjects and pobjResult are ByRef and are passed on as ByRef, so any replacement
    ''' the next implementation assigns to them is visible to the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub CompareObjectToParentConfig(pobjRefObj As SPF.Server.Schema.Interface.Generated.IObject, pobjHighObj As SPF.Server.Schema.Interface.Generated.IObject, ByRef phshprocessedObjects As System.Collections.Hashtable, ByRef pobjResult As SPF.Server.Schema.Model.CompareObjectsResult, pobjMode As Server.APIs.ConfigManagement.CompareObjsToHigherConfig.Mode)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.CompareObjectToParentConfig(pobjRefObj, pobjHighObj, phshprocessedObjects, pobjResult, pobjMode)
    End Sub

    ''' <summary>
    ''' Forwards the request for the most specialized view definitions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetMostSpecializedViewDefs() As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetMostSpecializedViewDefs()
    End Function


    ''' <summary>
    ''' Forwards the request for the included objects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function GetIncludesObjects() As SPF.Server.Schema.Collections.IObjectDictionary
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.GetIncludesObjects()
    End Function

    ''' <summary>
    ''' e is ByRef and is passed on by reference, so if the next implementation assigns a new
    ''' arguments object, it replaces the caller's.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Sub UniqueKeyValidation(ByRef e As SPF.Server.Schema.Model.CancelEventArgs)
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        objNext.UniqueKeyValidation(e)
    End Sub

    ''' <summary>
    ''' Forwards the configuration-scoped uniqueness check.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsUniqueKeyUniqueInConfig() As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsUniqueKeyUniqueInConfig()
    End Function

    ''' <summary>
    ''' Forwards the general uniqueness check, separately from the configuration-scoped one above.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsUniqueKeyUnique() As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsUniqueKeyUnique()
    End Function

    ''' <summary>
    ''' The call is spelled IsUniqueChecksOnOBIDAndUpdateState. Visual Basic ignores the case
    ''' difference, so it is the same member, and the OBID list is passed on unchanged.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsUniqueChecksOnOBIDandUpdateState(parrOBIDs As System.Collections.ArrayList) As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsUniqueChecksOnOBIDAndUpdateState(parrOBIDs)
    End Function

    ''' <summary>
    ''' e is ByRef and is forwarded by reference, so both the Boolean result and any replacement of
    ''' e come from the next implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function IsObjectBeingClaimedOrPreviouslyClaimed(ByRef e As SPF.Server.Schema.Model.ValidateForClaimEventArgs) As Boolean
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.IsObjectBeingClaimedOrPreviouslyClaimed(e)
    End Function

    ''' <summary>
    ''' The five-argument ChangeClassDefinition, which includes the removed interface and property
    ''' UIDs, goes to its own counterpart, and the object it returns is passed back.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pstrRemovedInterfaceUIDs As System.Collections.Generic.IEnumerable(Of String), pstrRemovedPropertyUIDs As System.Collections.Generic.IEnumerable(Of String), pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pstrRemovedInterfaceUIDs, pstrRemovedPropertyUIDs, pcolRelUidsToExclude)
    End Function

    ''' <summary>
    ''' The three-argument overload does not fill in the removed-UID lists and call the
    ''' five-argument one. It forwards directly to the matching overload on the next implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function ChangeClassDefinition(pstrTargetClassDefName As String, pstrDomainUID As String, pcolRelUidsToExclude As System.Collections.Generic.IEnumerable(Of String)) As SPF.Server.Schema.Interface.Generated.IObject
        Dim objNext As SPF.Server.Schema.Interface.Generated.IObject
        objNext = Me.MyNext("IObject")

        Return objNext.ChangeClassDefinition(pstrTargetClassDefName, pstrDomainUID, pcolRelUidsToExclude)
    End Function
#End Region

End Class
End Namespace
