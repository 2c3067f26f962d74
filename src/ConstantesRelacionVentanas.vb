''' <summary>
''' Key that ties a window or control to its description; the XAML sets it as a control's Tag.
''' </summary>
Public Class ConstantesRelacionVentanas

    Public Const UC_CopiadeSeguridadDescripcion As String = "UC_CopiadeSeguridadDescripcion"

    Public Property ZClave As String

End Class
