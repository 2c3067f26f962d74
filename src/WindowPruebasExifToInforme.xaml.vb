Imports System.Windows

Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Public Class WindowPruebasExifToInforme
    Public Sub New()

        ' La llamada a InitializeComponent es exigida por el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Wired to the button's Click in XAML; it reads one fixed sample path, so it works only where
    ''' that file exists.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

        Dim nombreFichero = NombreDeFichero2020.CreateNew

        'String inicial
        nombreFichero.NombreCompletoFicheroString = "E:\Borrar\2021-07-14-Ainsa_BORRABLE\2021-07-13_IbonDePlan\2021-07-13_114_IbonDePlan.jpg"

        Dim mex = New MetadatosExif(nombreFichero.NombreFicheroFileInfo)

        Dim met = New MetadatosExifToInforme(mex)

        ' Each click replaces the whole text box content.
        TextBoxResultados.Text = met.ToInformeDos

    End Sub


End Class
