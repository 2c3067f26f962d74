''' <summary>
''' Estructura EXIF (Exchangable image file format)CAMPOS STANDARD .
''' <para></para>
''' Representa un campo dentro de un archivo (Imagen, Foto, Fotografia).
''' </summary>
Public NotInheritable Class ExifTag
    Implements IDisposable

#Region " Properties "

    ' Id del tag en el archivo de imagen (Exif Header).
    Private _id As Int32 = 0

    ''' <summary>
    ''' Obtiene el Id del campo.
    ''' </summary>
    Public ReadOnly Property Id() As Int32
        Get
            Return _id
        End Get
    End Property

    Private _fieldName As String = String.Empty
    ''' <summary>
    ''' Obtiene el Nombre del campo.
    ''' </summary>
    Public ReadOnly Property FieldName() As String
        Get
            Return _fieldName
        End Get
    End Property

    Private _description As String = String.Empty
    ''' <summary>
    ''' Obtiene la descripcion del valor del campo.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    Private _value As String = String.Empty
    ''' <summary>
    ''' Obtiene o establece el valor del campo.
    ''' </summary>
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New(id As Int32, fieldName As String, description As String, value As String)
        _id = id
        _description = description
        _fieldName = fieldName
        _value = value
    End Sub

    ''' <summary>
    ''' Reached only through CreateNew or Empty, since the class cannot be inherited.
    ''' </summary>
    Protected Sub New()

    End Sub

#End Region

#Region " Public Methods "

    Public Shared Function CreateNew() As ExifTag
        Return New ExifTag()
    End Function

    ''' <summary>
    ''' Resetea todos los valores al estado inicial.
    ''' </summary>
    Public Sub Reset()
        _id = 0
        _fieldName = String.Empty
        _description = String.Empty
        _value = String.Empty
    End Sub

    ''' <summary>
    ''' Gets an empty Exif Tag.
    ''' </summary>
    ''' <returns>An empty <see cref="ExifTag"/>.</returns>
    Public Shared Function Empty() As ExifTag
        ' A new instance on every call, so setting Value on one empty tag never affects another.
        Return CreateNew()
    End Function

    ''' <summary>
    ''' Determina si la estructura no contiene valores.
    ''' </summary>
    ''' <returns><c>True</c> if this instance is empty; otherwise, <c>false</c>.</returns>
    Public Function IsEmpty() As Boolean
        ' Empty only when all four fields hold their defaults. VB string comparison treats Nothing
        ' as equal to String.Empty, so a disposed tag or one built with Nothing strings also
        ' counts as empty.
        If _id = 0 AndAlso _fieldName = String.Empty AndAlso _description = String.Empty AndAlso _value = String.Empty Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Convierte el actual <see cref="T:System.Object"/> a <see cref="T:System.String"/>.
    ''' </summary>
    ''' <returns>
    ''' Un <see cref="T:System.String"/> que representa al actual <see cref="T:System.Object"/>.
    ''' </returns>
    ''' <filterpriority>2</filterpriority>
    Public Overrides Function ToString() As String
        Dim outString As String = "(Sin valor)"
        If IsEmpty() Then
            ' Id is right-aligned in 5 columns, description and name are left-padded to 35 and 30,
            ' and longer text is not cut. Id 271 prints as " [  271] | ".
            outString = String.Format(" [{0,5}] | {1,-35} | {2,-30} = {3}", Id, Description, FieldName, "(Sin valor)")

        Else
            outString = String.Format(" [{0,5}] | {1,-35} | {2,-30} = {3}", Id, Description, FieldName, Value)
        End If
        Return outString
    End Function

#End Region

#Region "IDisposable"

    Private _disposedValue As Boolean ' To detect redundant calls

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then
            ' Set first so a second Dispose call does nothing.
            Me._disposedValue = True
            If disposing Then
            End If

            ' Only clears the fields. The object stays usable afterwards, and Value can still be
            ' set.
            _id = Nothing
            _fieldName = Nothing
            _description = Nothing
            _value = Nothing
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
