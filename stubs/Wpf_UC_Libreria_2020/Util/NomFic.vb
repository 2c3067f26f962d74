' Replacement of the author's library (Wpf_UC_Libreria_2020), written from the calls in src/: file-name value object.
Imports System.ComponentModel
Imports System.IO

Namespace Util.NomFic

    ''' <summary>
    ''' A file name held as its full path, with its parts derived from it. Two instances are equal
    ''' when their full paths are (ignoring case, as Windows does).
    ''' </summary>
    <Serializable>
    Public Class NombreDeFichero2020
        Implements INotifyPropertyChanged, IDisposable

        <NonSerialized>
        Private campoFileInfo As FileInfo

        <NonSerialized>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
        End Sub

        Public Sub New(nombreCompletoFichero As String)
            NombreCompletoFicheroString = nombreCompletoFichero
        End Sub

        Public Shared Function CreateNew() As NombreDeFichero2020
            Return New NombreDeFichero2020()
        End Function

        ''' <summary>Full path; setting it throws on an invalid path.</summary>
        Public Property NombreCompletoFicheroString As String
            Get
                Return FullName
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) AndAlso Path.GetFileName(value).IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                    Throw New ArgumentException($"Nombre de fichero no válido [{value}]", NameOf(value))
                End If
                NombreFicheroFileInfo = If(String.IsNullOrEmpty(value), Nothing, New FileInfo(value))
            End Set
        End Property

        Public Property NombreFicheroFileInfo As FileInfo
            Get
                Return campoFileInfo
            End Get
            Set(value As FileInfo)
                campoFileInfo = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Empty))
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(campoFileInfo Is Nothing, String.Empty, campoFileInfo.Name)
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(campoFileInfo Is Nothing, String.Empty, campoFileInfo.FullName)
            End Get
        End Property

        ''' <summary>Extension with its dot, as ".jpg".</summary>
        Public ReadOnly Property Extension As String
            Get
                Return If(campoFileInfo Is Nothing, String.Empty, campoFileInfo.Extension)
            End Get
        End Property

        ''' <summary>Folder, ending in a separator.</summary>
        Public ReadOnly Property Ruta As String
            Get
                If campoFileInfo Is Nothing Then Return String.Empty
                Return Path.TrimEndingDirectorySeparator(campoFileInfo.DirectoryName) & Path.DirectorySeparatorChar
            End Get
        End Property

        ''' <summary>Size in bytes on disk; 0 when the file is not there.</summary>
        Public ReadOnly Property Length As Long
            Get
                If campoFileInfo Is Nothing Then Return 0
                campoFileInfo.Refresh()
                Return If(campoFileInfo.Exists, campoFileInfo.Length, 0)
            End Get
        End Property

        Public ReadOnly Property GetSoloNombreMasExtension As String
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property GetFileNameWithoutExtension As String
            Get
                Return Path.GetFileNameWithoutExtension(Name)
            End Get
        End Property

        Public Function IsEmpty() As Boolean
            Return campoFileInfo Is Nothing
        End Function

        Public Sub Reset()
            NombreFicheroFileInfo = Nothing
        End Sub

        Public Function Clone() As NombreDeFichero2020
            Return New NombreDeFichero2020() With {.campoFileInfo = If(campoFileInfo Is Nothing, Nothing, New FileInfo(campoFileInfo.FullName))}
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim otro = TryCast(obj, NombreDeFichero2020)
            Return otro IsNot Nothing AndAlso String.Equals(FullName, otro.FullName, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return StringComparer.OrdinalIgnoreCase.GetHashCode(FullName)
        End Function

        Public Overrides Function ToString() As String
            Return FullName
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            campoFileInfo = Nothing
        End Sub
    End Class

End Namespace
