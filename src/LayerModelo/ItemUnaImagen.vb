' Holds one image entry: the original file name, a second name for the user's modified version,
' selection and validity flags, EXIF text fields and a thumbnail bitmap. Property setters raise
' PropertyChanged through ModeloBase only when the value changes, and any PropertyChanged from
' either name object is forwarded as this item's own. Items are built from a FileInfo that both
' names start from, or copied from another item through FromClone or ToClone, which clone the name
' objects but share the thumbnail. Reset and Dispose write fields directly without notifications,
' and Dispose also disposes both name objects.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util

Namespace LayerModelo
''' <summary>
''' Almacena la imagen original y la modificada y las diferentes imagenes
''' Version que controla el tiempo que se tarda en "HacerLoque se haya de hacer"
''' </summary>
''' <remarks></remarks>

<Serializable()>
Public Class ItemUnaImagen
    Inherits ModeloBase
    Implements ICloneable


    ''' <summary>
    ''' Origen
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents ObjetoContenidoNombreFicheroORIGINAL As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020
    ''' <summary>
    ''' The setter stores the result of value.Clone() rather than the object passed in. It calls
    ''' Clone without a check, so value must not be Nothing.
    ''' </summary>
    Public Property NombreFicheroORIGINAL As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020
        Get
            Return Me.ObjetoContenidoNombreFicheroORIGINAL
        End Get
        Set(value As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020)
            Me.ObjetoContenidoNombreFicheroORIGINAL = value.Clone()
        End Set
    End Property

    ''' <summary>
    ''' Assigning a WithEvents field detaches this handler from the old object and attaches it to
    ''' the new one. The forwarded event args keep the inner object's own property name.
    ''' </summary>
    Private Sub ObjetoContenidoNombreFicheroORIGINAL_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles ObjetoContenidoNombreFicheroORIGINAL.PropertyChanged
        MyBase.OnPropertyChanged(e)
    End Sub

    ''' <summary>
    ''' Returns an empty string, not Nothing, when there is no original name.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            If Me.ObjetoContenidoNombreFicheroORIGINAL Is Nothing Then
                Return String.Empty
            End If
            Return Me.ObjetoContenidoNombreFicheroORIGINAL.Name
        End Get
    End Property

    ''' <summary>
    ''' Trabajo del usuario
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents ObjetoContenidoNombreFicheroMODIFICADO As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020
    ''' <summary>
    ''' Follows the same cloning rule as NombreFicheroORIGINAL. The FileInfo constructor starts this
    ''' name from the same file as the original.
    ''' </summary>
    Public Property NombreFicheroMODIFICADO As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020
        Get
            Return Me.ObjetoContenidoNombreFicheroMODIFICADO
        End Get
        Set(value As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020)
            Me.ObjetoContenidoNombreFicheroMODIFICADO = value.Clone()
        End Set
    End Property

    Private Sub ObjetoContenidoNombreFicheroMODIFICADO_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles ObjetoContenidoNombreFicheroMODIFICADO.PropertyChanged
        MyBase.OnPropertyChanged(e)
    End Sub

    '' EXPERIMENTAL
    Private campoEsUnNombreValido As Boolean
    ''' <summary>
    ''' Raises PropertyChanged only when the value differs. Reset, FromClone and Dispose write the
    ''' backing field directly and raise nothing.
    ''' </summary>
    Public Property IsUnNombreValido As Boolean
        Get
            Return Me.campoEsUnNombreValido
        End Get
        Set(value As Boolean)
            If Not Object.Equals(Me.campoEsUnNombreValido, value) Then
                Me.campoEsUnNombreValido = value
                Me.OnPropertyChanged("IsUnNombreValido")
            End If
        End Set
    End Property
    Private campoIsSelected As Boolean
    ''' <summary>
    ''' Uses the same change-only notification as IsUnNombreValido and is cleared the same way by
    ''' Reset and Dispose.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return Me.campoIsSelected
        End Get
        Set(value As Boolean)
            If Not Object.Equals(campoIsSelected, value) Then
                campoIsSelected = value
                Me.OnPropertyChanged("IsSelected")
            End If
        End Set
    End Property

#Region "Datos sacados automaticamente"

    ''' <summary>
    ''' Returns Nothing, not an empty string, in three cases: there is no name, there is no
    ''' FileInfo, or the file does not exist, when CreationTimeUtc reads 1601-01-01. The UTC time
    ''' is passed to the formatter as it is.
    ''' </summary>
    Public ReadOnly Property NombreFicheroORIGINALFechaCreacion As String

        Get
            If Me.ObjetoContenidoNombreFicheroORIGINAL Is Nothing Then
                Return Nothing
            End If

            If Me.ObjetoContenidoNombreFicheroORIGINAL.NombreFicheroFileInfo Is Nothing Then
                Return Nothing
            End If

            If Me.ObjetoContenidoNombreFicheroORIGINAL.NombreFicheroFileInfo.CreationTimeUtc = DateTime.FromFileTimeUtc(0) Then
                Return Nothing
            End If
            Return New Dll_Wpf_UC_Libreria_2020.Util.Fechas.Iso8601FechasMasHorasCompleta().FechaCompletaLocalFormatoExtendido(Me.ObjetoContenidoNombreFicheroORIGINAL.NombreFicheroFileInfo.CreationTimeUtc)

        End Get
    End Property

    ''' <summary>
    ''' Returns 0 for a missing name, for a missing FileInfo and for an empty file, so a 0 alone
    ''' does not tell these cases apart.
    ''' </summary>
    Public ReadOnly Property TamañoDelFicheroORIGINAL As Long
        Get
            If Me.ObjetoContenidoNombreFicheroORIGINAL Is Nothing Then
                Return 0
            End If

            If Me.ObjetoContenidoNombreFicheroORIGINAL.NombreFicheroFileInfo Is Nothing Then
                Return 0
            End If
            ' The length is read from the name object, not from NombreFicheroFileInfo directly.
            Return Me.ObjetoContenidoNombreFicheroORIGINAL.Length
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other EXIF fields, this one starts as Nothing; Reset sets it to String.Empty and
    ''' Dispose back to Nothing.
    ''' </summary>
    Private campoExifFechaTomaImagen As String
    Public Property ExifFechaTomaImagen As String
        Get
            Return Me.campoExifFechaTomaImagen
        End Get
        Set(value As String)
            ' String.Equals compares ordinally and treats Nothing and String.Empty as different,
            ' so the first time "" is set over the initial Nothing, the event fires once.
            If Not String.Equals(Me.campoExifFechaTomaImagen, value) Then
                Me.campoExifFechaTomaImagen = value
                Me.OnPropertyChanged("ExifFechaTomaImagen")
            End If
        End Set
    End Property


#Region "FUTURO SQLITE"
    ''' <summary>
    ''' The EXIF values are stored as text exactly as set. Each one starts empty and follows the
    ''' same change-only notification.
    ''' </summary>
    Private campoExifEquipoModelo As String = String.Empty

    Public Property ExifEquipoModelo As String
        Get
            Return Me.campoExifEquipoModelo
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifEquipoModelo, value) Then
                Me.campoExifEquipoModelo = value
                Me.OnPropertyChanged("ExifEquipoModelo")
            End If
        End Set
    End Property

    Private campoExifEquipoFabricante As String = String.Empty

    Public Property ExifEquipoFabricante As String
        Get
            Return Me.campoExifEquipoFabricante
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifEquipoFabricante, value) Then
                Me.campoExifEquipoFabricante = value
                Me.OnPropertyChanged("ExifEquipoFabricante")
            End If

        End Set
    End Property

    Private campoExifVelocidadISO As String = String.Empty

    Public Property ExifVelocidadISO As String
        Get
            Return Me.campoExifVelocidadISO
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifVelocidadISO, value) Then
                Me.campoExifVelocidadISO = value
                Me.OnPropertyChanged("ExifVelocidadISO")
            End If
        End Set
    End Property

    Private campoExifTiempoExposicion As String = String.Empty

    Public Property ExifTiempoExposicion As String
        Get
            Return Me.campoExifTiempoExposicion
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifTiempoExposicion, value) Then
                Me.campoExifTiempoExposicion = value
                Me.OnPropertyChanged("ExifTiempoExposicion")
            End If
        End Set
    End Property

    Private campoExifValorApertura As String = String.Empty

    Public Property ExifValorAperturaDiafragmaFNumber As String
        Get
            Return Me.campoExifValorApertura
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifValorApertura, value) Then
                Me.campoExifValorApertura = value
                Me.OnPropertyChanged("ExifValorAperturaDiafragmaFNumber")
            End If
        End Set
    End Property

    Private campoExifDistanciaFocal As String = String.Empty

    Public Property ExifDistanciaFocal As String
        Get
            Return Me.campoExifDistanciaFocal
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifDistanciaFocal, value) Then
                Me.campoExifDistanciaFocal = value
                Me.OnPropertyChanged("ExifDistanciaFocal")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Width and height are text here as well, so no numeric range is checked.
    ''' </summary>
    Private campoExifWidth As String = String.Empty

    Public Property ExifWidth As String
        Get
            Return Me.campoExifWidth
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifWidth, value) Then
                Me.campoExifWidth = value
                Me.OnPropertyChanged("ExifWidth")
            End If
        End Set
    End Property
    Private campoExifHeight As String = String.Empty

    Public Property ExifHeight As String
        Get
            Return Me.campoExifHeight
        End Get
        Set(value As String)
            If Not String.Equals(Me.campoExifHeight, value) Then
                Me.campoExifHeight = value
                Me.OnPropertyChanged("ExifHeight")
            End If
        End Set
    End Property
#End Region 'FUTURO SQLITE
#End Region 'Datos sacados automaticamente

    ''' <summary>
    ''' Excluded from serialization. Formatter-based deserialization does not run constructors or
    ''' field initializers, so this field comes back Nothing.
    ''' </summary>
    <NonSerialized>
    Private campoImagenMiniatura As BitmapImage = New BitmapImage()

    Public Property ImagenMiniatura As BitmapImage
        Get
            Return Me.campoImagenMiniatura
        End Get
        Set(value As BitmapImage)
            ' Nothing is ignored, so the property cannot clear the thumbnail; only Dispose does
            ' that, by writing the field directly.
            If value Is Nothing Then
                Exit Property
            End If
            ' Setting the same bitmap instance again raises nothing.
            If Not Object.Equals(Me.campoImagenMiniatura, value) Then
                Me.campoImagenMiniatura = value

                Me.OnPropertyChanged("ImagenMiniatura")
            End If
        End Set
    End Property

#Region "Constructores & Factory"

    ''' <summary>
    ''' Leaves both names Nothing, and so do CreateNew and Empty. Name, ToString, FromClone and
    ''' ToClone allow that, but Reset and IsEmpty read the names without checking.
    ''' </summary>
    Protected Sub New()

    End Sub 'New


    Public Shared Shadows Function CreateNew() As ItemUnaImagen
        Return New ItemUnaImagen()
    End Function  'CreateNew

    Public Sub New(paramNombreFicheroFI As System.IO.FileInfo)

        ' 1. Creamos los elementos de control del comportamiento del nombre de fichero 
        Me.NombreFicheroORIGINAL = NomFic.NombreDeFichero2020.CreateNew
        ' The FileInfo is set through the getter after the assignment, so it lands on the stored
        ' clone rather than on the CreateNew object passed to the setter.
        Me.NombreFicheroORIGINAL.NombreFicheroFileInfo = paramNombreFicheroFI

        Me.NombreFicheroMODIFICADO = NomFic.NombreDeFichero2020.CreateNew
        ' Both names receive the same FileInfo instance.
        Me.NombreFicheroMODIFICADO.NombreFicheroFileInfo = paramNombreFicheroFI

    End Sub 'New

    Public Shared Shadows Function Create(paramNombreFicheroFI As System.IO.FileInfo) As ItemUnaImagen
        Return New ItemUnaImagen(paramNombreFicheroFI)
    End Function     ' create

    ''' <summary>
    ''' Fields are written directly, so listeners get no PropertyChanged. The thumbnail becomes a
    ''' fresh empty BitmapImage, the text fields become String.Empty, and both flags become False.
    ''' </summary>
    Public Overloads Sub Reset()
        Me.ObjetoContenidoNombreFicheroORIGINAL.Reset()
        Me.ObjetoContenidoNombreFicheroMODIFICADO.Reset()

        Me.campoIsSelected = False
        Me.campoEsUnNombreValido = False
        Me.campoImagenMiniatura = New BitmapImage()
        Me.campoExifFechaTomaImagen = String.Empty

        Me.campoExifEquipoModelo = String.Empty
        Me.campoExifEquipoFabricante = String.Empty
        Me.campoExifVelocidadISO = String.Empty
        Me.campoExifTiempoExposicion = String.Empty
        Me.campoExifValorApertura = String.Empty
        Me.campoExifDistanciaFocal = String.Empty
        Me.campoExifWidth = String.Empty
        Me.campoExifHeight = String.Empty
    End Sub

    ''' <summary>
    ''' Same as CreateNew: the item has no names and default fields.
    ''' </summary>
    Public Shared Shadows Function Empty() As ItemUnaImagen
        Return CreateNew()
    End Function

    ''' <summary>
    ''' Looks only at the original name; the modified name and the other fields play no part.
    ''' </summary>
    Public Overloads Function IsEmpty() As Boolean
        Return Me.ObjetoContenidoNombreFicheroORIGINAL.IsEmpty()
    End Function

    Public Overrides Function ToString() As String
        ' A Nothing or empty original name gives String.Empty; otherwise the result is the file's
        ' Name.
        If Me.NombreFicheroORIGINAL Is Nothing Then
            Return String.Empty
        End If
        If Me.NombreFicheroORIGINAL.IsEmpty() Then
            Return String.Empty
        End If
        Return Me.NombreFicheroORIGINAL.Name

    End Function 'ToString
#End Region

#Region "Implementar clonable"
    '' https://docs.microsoft.com/es-es/dotnet/csharp/programming-guide/concepts/object-and-collection-initializers
    ' https://docs.microsoft.com/en-us/dotnet/api/system.object.memberwiseclone?redirectedfrom=MSDN&view=netframework-4.8#System_Object_MemberwiseClone

    Public Sub New(paramObjetoItemUnaImagen As ItemUnaImagen)

        ' A Nothing source leaves every field at its default, so the result matches CreateNew.
        Me.FromClone(paramObjetoItemUnaImagen)


    End Sub

    Public Shared Shadows Function Create(paramObjetoItemUnaImagen As ItemUnaImagen) As ItemUnaImagen
        ' A Nothing source gives an empty item instead of an exception.
        If paramObjetoItemUnaImagen Is Nothing Then
            Return ItemUnaImagen.CreateNew
        End If
        Return New ItemUnaImagen(paramObjetoItemUnaImagen)
    End Function 'create

    Friend Overloads Sub FromClone(paramObjetoItemUnaImagen As ItemUnaImagen)
        If paramObjetoItemUnaImagen Is Nothing Then
            Exit Sub
        End If
        ' Private fields are copied directly, so the copy raises no PropertyChanged during
        ' construction.
        Me.campoIsSelected = paramObjetoItemUnaImagen.campoIsSelected
        Me.campoEsUnNombreValido = paramObjetoItemUnaImagen.campoEsUnNombreValido
        Me.campoExifFechaTomaImagen = paramObjetoItemUnaImagen.campoExifFechaTomaImagen

        Me.campoExifEquipoModelo = paramObjetoItemUnaImagen.campoExifEquipoModelo
        Me.campoExifEquipoFabricante = paramObjetoItemUnaImagen.campoExifEquipoFabricante
        Me.campoExifVelocidadISO = paramObjetoItemUnaImagen.campoExifVelocidadISO
        Me.campoExifTiempoExposicion = paramObjetoItemUnaImagen.campoExifTiempoExposicion
        Me.campoExifValorApertura = paramObjetoItemUnaImagen.campoExifValorApertura
        Me.campoExifDistanciaFocal = paramObjetoItemUnaImagen.campoExifDistanciaFocal
        Me.campoExifWidth = paramObjetoItemUnaImagen.campoExifWidth
        Me.campoExifHeight = paramObjetoItemUnaImagen.campoExifHeight

        ' The ?. operator keeps a missing name as Nothing. Assigning the WithEvents field hooks
        ' the forwarding handler to the cloned object.
        Me.ObjetoContenidoNombreFicheroORIGINAL = paramObjetoItemUnaImagen.ObjetoContenidoNombreFicheroORIGINAL?.Clone() ' As NombreDeFichero2020
        Me.ObjetoContenidoNombreFicheroMODIFICADO = paramObjetoItemUnaImagen.ObjetoContenidoNombreFicheroMODIFICADO?.Clone()

        ' The bitmap reference is shared, not copied, so both items show the same BitmapImage.
        Me.campoImagenMiniatura = paramObjetoItemUnaImagen.campoImagenMiniatura
    End Sub   ' FromClone(paramObjetoItemUnaImagen As ItemUnaImagen) 

    ''' <summary>
    ''' Performs the same field copy as FromClone, but into a new item made by the protected
    ''' constructor, so a source with no names still yields a valid item.
    ''' </summary>
    Friend Function ToClone() As ItemUnaImagen
        ' Funcion basada en la informacion aqui publicada
        ' https://stackoverflow.com/questions/129389/how-do-you-do-a-deep-copy-of-an-object-in-net-c-specifically
        Dim objItemUnaImagen As New ItemUnaImagen
        Try


            objItemUnaImagen.campoIsSelected = Me.campoIsSelected
            objItemUnaImagen.campoEsUnNombreValido = Me.campoEsUnNombreValido
            objItemUnaImagen.campoExifFechaTomaImagen = Me.campoExifFechaTomaImagen

            objItemUnaImagen.campoExifEquipoModelo = Me.campoExifEquipoModelo
            objItemUnaImagen.campoExifEquipoFabricante = Me.campoExifEquipoFabricante
            objItemUnaImagen.campoExifVelocidadISO = Me.campoExifVelocidadISO
            objItemUnaImagen.campoExifTiempoExposicion = Me.campoExifTiempoExposicion
            objItemUnaImagen.campoExifValorApertura = Me.campoExifValorApertura
            objItemUnaImagen.campoExifDistanciaFocal = Me.campoExifDistanciaFocal
            objItemUnaImagen.campoExifWidth = Me.campoExifWidth
            objItemUnaImagen.campoExifHeight = Me.campoExifHeight

            objItemUnaImagen.ObjetoContenidoNombreFicheroORIGINAL = Me.ObjetoContenidoNombreFicheroORIGINAL?.Clone
            objItemUnaImagen.ObjetoContenidoNombreFicheroMODIFICADO = Me.ObjetoContenidoNombreFicheroMODIFICADO?.Clone

            ' Shares the thumbnail reference, as FromClone does.
            objItemUnaImagen.campoImagenMiniatura = Me.campoImagenMiniatura

        Catch ex As Exception
            Throw

        End Try
        Return objItemUnaImagen
    End Function   'As ItemUnaImagen

    ''' <summary>
    ''' Creates a shallow copy 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This object has a ICloneable...</remarks>
    Public Overloads Function MemberwiseClone() As Object
        ' A shallow copy: unlike Clone, it shares the same name objects and bitmap as this item.
        Return MyBase.MemberwiseClone()
    End Function
    Public Overloads Function Clone() As Object Implements Global.System.ICloneable.Clone
        ' Goes through ToClone, so the result is a new ItemUnaImagen with cloned names and a
        ' shared bitmap.
        Return Me.ToClone()
    End Function

#End Region

#Region "Implementacion de metodos de IDisposable"

    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        ' Runs only while ModeloBase reports the item as not disposed.
        If Not MyBase.IsDisposed Then

            If paramQuienMeLLama Then
                ' dispose managed state (managed objects).
                If Me.ObjetoContenidoNombreFicheroORIGINAL IsNot Nothing Then
                    Me.ObjetoContenidoNombreFicheroORIGINAL.Dispose()
                    Me.ObjetoContenidoNombreFicheroORIGINAL = Nothing
                End If

                If Me.ObjetoContenidoNombreFicheroMODIFICADO IsNot Nothing Then
                    Me.ObjetoContenidoNombreFicheroMODIFICADO.Dispose()
                    Me.ObjetoContenidoNombreFicheroMODIFICADO = Nothing
                End If

                If Me.campoImagenMiniatura IsNot Nothing Then
                    Me.campoImagenMiniatura = Nothing
                End If

            End If

            ' 4. Liberar los recursos propios  -----------------------------
            Me.campoIsSelected = False
            ' The text fields become Nothing here, not String.Empty as in Reset.
            Me.campoEsUnNombreValido = False
            Me.campoExifFechaTomaImagen = Nothing

            Me.campoExifEquipoModelo = Nothing
            Me.campoExifEquipoFabricante = Nothing
            Me.campoExifVelocidadISO = Nothing
            Me.campoExifTiempoExposicion = Nothing
            Me.campoExifValorApertura = Nothing
            Me.campoExifDistanciaFocal = Nothing
            Me.campoExifWidth = Nothing
            Me.campoExifHeight = Nothing

            ' Base disposal runs last, after this item's own fields are cleared.
            MyBase.Dispose(True)
        End If
    End Sub


#End Region

End Class  'ItemUnaImagen 
End Namespace
