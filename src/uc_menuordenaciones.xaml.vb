' Declares the UC_MenuOrdenaciones class, which adds no members or behaviour of its own.
#Region "Paquetes-NameSpace-Librerías"

Imports System.Windows.Controls

#End Region

Public Class UC_MenuOrdenaciones
End Class
