Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection

Namespace EnumLocalizer

    ''' <summary>
    ''' Shows each enum member by the text of its Description attribute (LocalizedDescription for the
    ''' localized ones) and reads that text back; members without one show their name.
    ''' </summary>
    Public Class EnumTypeConverter
        Inherits EnumConverter

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        Private Function DescriptionOf(ByVal value As Object) As String
            Dim name As String = [Enum].GetName(EnumType, value)
            If name Is Nothing Then Return Convert.ToString(value)
            Dim fi As FieldInfo = EnumType.GetField(name)
            Dim attr As DescriptionAttribute = CType(Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)
            If attr IsNot Nothing AndAlso Not String.IsNullOrEmpty(attr.Description) Then Return attr.Description
            Return name
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso value IsNot Nothing AndAlso value.GetType() Is EnumType Then
                Return DescriptionOf(value)
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                For Each v As Object In [Enum].GetValues(EnumType)
                    If DescriptionOf(v) = CStr(value) Then Return v
                Next
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

    End Class

End Namespace
