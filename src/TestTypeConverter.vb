Option Strict On
Imports System
Imports System.ComponentModel

Public Class TestTypeConverter
    Inherits TypeConverter

    ' Overrides the CanConvertFrom method of TypeConverter.
    ' The ITypeDescriptorContext interface provides the context for the
    ' conversion. Typically, this interface is used at design time to 
    ' provide information about the design-time container.
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        ' Only string input is accepted, matched by full type name; any other source type is
        ' refused.
        If sourceType.FullName = "System.String" Then
            Return True
        End If
        Return False
    End Function 'CanConvertFrom

    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        If destinationType.FullName = "System.String" Then
            Return True
        End If
        Return False
    End Function 'CanConvertTo
 
    ' Overrides the ConvertFrom method of TypeConverter.
    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            ' Only the exact "keep" text gives True; any other string, including an empty one or
            ' different spacing, converts to False.
            If CStr(value) = "維持する" Then
                Return True
            Else
                Return False
            End If
        Else
            Return MyBase.ConvertFrom(context, culture, value)
        End If

    End Function 'ConvertFrom
 
    ' Overrides the ConvertTo method of TypeConverter.
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(System.String) Then
            ' The two texts here must match those in GetStandardValues and ConvertFrom, or a value
            ' would not survive the round trip. A standard value is already one of those texts.
            If TypeOf value Is String Then Return value
            If CBool(value) Then
                Return "維持する"
            Else
                Return "維持しない"
            End If
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function 'ConvertTo

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        ' These become the property grid dropdown entries. Standard values are not marked
        ' exclusive, so typed text is allowed and read by ConvertFrom.
        Return New StandardValuesCollection(New String() {"維持する", "維持しない"})
    End Function

    Public Overloads Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function 'GetStandardValuesSupported

End Class
