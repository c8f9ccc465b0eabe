Imports System.ComponentModel
Imports System.Globalization

''' <summary>
''' Shows a PointF in the property grid as the text of its X and Y, joined by the culture's list
''' separator, e.g. "-500, -5". Reads such text back into a PointF, and lets X and Y expand.
''' </summary>
Public Class PointFConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If Not TypeOf value Is String Then Return MyBase.ConvertFrom(context, culture, value)
        If culture Is Nothing Then culture = CultureInfo.CurrentCulture
        Dim Parts As String() = CStr(value).Split(culture.TextInfo.ListSeparator.ToCharArray)
        Return New PointF(Single.Parse(Parts(0), culture), Single.Parse(Parts(1), culture))
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is PointF Then
            If culture Is Nothing Then culture = CultureInfo.CurrentCulture
            Dim pt As PointF = CType(value, PointF)
            Return pt.X.ToString(culture) & culture.TextInfo.ListSeparator & " " & pt.Y.ToString(culture)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
