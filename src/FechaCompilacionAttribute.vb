''' <summary>
''' Assembly-level attribute that stores a build date, supplied as text and parsed into a DateTime.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Public Property FechaDeCompilacion As DateTime

    Public Sub New(paramFechaCompilacion As String)
        ' Parsing follows the current culture, and text that cannot be parsed throws
        ' FormatException.
        Me.FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)
    End Sub

End Class
