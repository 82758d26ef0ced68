' Turns enum values into display text and back. The text comes from a value's
' DescriptionAttribute, or from its name when the attribute is absent. EnumDescriptor works the
' text out once, in its constructor, and returns it from ToString so that bound lists show it. The
' module functions and EnumDescriptorCollection build one descriptor for each value, in the order
' Enum.GetValues returns them.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

''' <summary>
''' Utility class used in razor-enhanced list combobox to populate/sort using a description for the underlying enum.
''' </summary>
''' <remarks>
''' In case of ugly deployment errors (not getting descriptions at runtime in a combobox), compile an empty demo program with these enumDescriptors in VS.
''' </remarks>
Public Module EnumDescriptorUtilities
    Function GetEnumDescriptions(Of TEnum As {Structure})() As String()
        Dim ReturnValue = New List(Of String)
        For Each enumVal As TEnum In [Enum].GetValues(GetType(TEnum))
            ReturnValue.Add(GetEnumDescription(Of TEnum)(enumVal))
        Next
        Return ReturnValue.ToArray
    End Function

    Function GetEnumDescription(Of TEnum As {Structure})(enumVal As TEnum) As String
        Return New EnumDescriptor(Of TEnum)(enumVal).Description
    End Function

    ''' <summary>
    ''' Matching ignores case, and the first value whose description matches wins, so duplicate
    ''' descriptions resolve to the earliest value from GetValues. With no match it returns False
    ''' and leaves returnValue as it was.
    ''' </summary>
    Function TryParseEnumDescription(Of TEnum As {Structure})(description As String, ByRef returnValue As TEnum) As Boolean
        Dim comparison As StringComparison = StringComparison.OrdinalIgnoreCase
        For Each enumVal As TEnum In [Enum].GetValues(GetType(TEnum))
            If New EnumDescriptor(Of TEnum)(enumVal).Description.Equals(description, comparison) Then
                returnValue = enumVal
                Return True
            End If
        Next
        Return False
    End Function

End Module
Public Class EnumDescriptor(Of TEnum As {Structure})
    Private _description As String
    Private _value As TEnum

    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property Value As TEnum
        Get
            Return _value
        End Get
    End Property

    Public Sub New(value As TEnum)
        _value = value
        _description = GetEnumDescription(value)
    End Sub

    ''' <summary>
    ''' Looks up the enum field named by the value's ToString and reads its DescriptionAttribute
    ''' without searching inherited attributes; only the first attribute found is used.
    ''' </summary>
    Private Shared Function GetEnumDescription(enumValue As TEnum) As String
        Dim attribute As DescriptionAttribute() = CType(enumValue.GetType().GetField(enumValue.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If attribute.Length = 0 Then
            Return enumValue.ToString()
        End If
        Return attribute(0).Description
    End Function

    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class
Public Class EnumDescriptorCollection(Of T As {Structure})
    Inherits System.Collections.ObjectModel.Collection(Of EnumDescriptor(Of T))

    ''' <summary>
    ''' Fills the collection once, at construction, with one descriptor for each enum value, so
    ''' later changes to the enum type are not reflected in an existing instance.
    ''' </summary>
    Public Sub New()
        For Each enumVal As T In [Enum].GetValues(GetType(T))
            Items.Add(New EnumDescriptor(Of T)(enumVal))
        Next
    End Sub
End Class
