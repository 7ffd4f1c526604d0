' Stand-in for the Microsoft.Xrm.Client extensions assembly, which no registry serves: only the
' SetAttributeValue extension on Entity that MSCRM2011 calls (the SDK's own is Protected).
Imports System.Runtime.CompilerServices
Imports Microsoft.Xrm.Sdk

Namespace Microsoft.Xrm.Client
    Public Module EntityExtensions
        <Extension()>
        Public Sub SetAttributeValue(ByVal Entity As Entity, ByVal AttributeLogicalName As String, ByVal Value As Object)
            Entity.Attributes(AttributeLogicalName) = Value
        End Sub
    End Module
End Namespace
