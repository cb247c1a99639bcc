Imports System.Reflection

Namespace DataManagerBase

    ''' <summary>Helpers over the types of an access-control system's objects.</summary>
    Public Module modDataManagerTypeHelper

        ''' <summary>The names of the public instance properties (bProperties) and fields (bFields) of a type: the source fields a settings dialog can map.</summary>
        Public Function GetFieldsForDataType(t As Type, bProperties As Boolean, bFields As Boolean) As List(Of String)
            Dim lst As New List(Of String)
            Const flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance
            If bProperties Then lst.AddRange(t.GetProperties(flags).Select(Function(p) p.Name))
            If bFields Then lst.AddRange(t.GetFields(flags).Select(Function(f) f.Name))
            Return lst
        End Function

    End Module

End Namespace
