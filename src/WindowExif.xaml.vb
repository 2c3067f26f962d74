Imports System.Windows


''' <summary>
''' Must match x:Class in WindowExif.xaml, whose generated partial declares the TextBoxes.
''' </summary>
Public Class WindowExif
End Class
